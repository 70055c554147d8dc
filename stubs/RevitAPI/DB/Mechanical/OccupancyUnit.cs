// Stand-in for the host API's OccupancyUnit.
namespace Autodesk.Revit.DB.Mechanical { public enum OccupancyUnit { AreaPerPerson, Person } }
