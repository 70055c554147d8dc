// Stand-in for the host API's ChangePriority.
namespace Autodesk.Revit.DB { public enum ChangePriority { FloorsRoofsStructuralWalls = 3 } }
