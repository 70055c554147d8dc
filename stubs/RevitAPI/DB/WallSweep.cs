// Stand-in for the host API's WallSweep: a sweep or reveal along a wall.
namespace Autodesk.Revit.DB { public class WallSweep : Element { } }
