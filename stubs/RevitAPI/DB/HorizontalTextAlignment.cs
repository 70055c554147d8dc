// Stand-in for the host API's HorizontalTextAlignment.
namespace Autodesk.Revit.DB { public enum HorizontalTextAlignment { Left, Center, Right } }
