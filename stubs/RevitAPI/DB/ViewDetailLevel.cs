// Stand-in for the host API's ViewDetailLevel.
namespace Autodesk.Revit.DB { public enum ViewDetailLevel { Undefined, Coarse, Medium, Fine } }
