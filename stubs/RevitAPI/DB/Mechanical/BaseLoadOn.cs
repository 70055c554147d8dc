// Stand-in for the host API's BaseLoadOn.
namespace Autodesk.Revit.DB.Mechanical { public enum BaseLoadOn { Space, Category, SpaceType } }
