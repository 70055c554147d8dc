// Stand-in for the host API's WiringType.
namespace Autodesk.Revit.DB.Electrical { public enum WiringType { Arcs } }
