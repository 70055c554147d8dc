// Stand-in for the host API's PageOrientationType.
namespace Autodesk.Revit.DB { public enum PageOrientationType { Auto } }
