// Stand-in for the host API's WallType.
namespace Autodesk.Revit.DB { public class WallType : HostObjAttributes { } }
