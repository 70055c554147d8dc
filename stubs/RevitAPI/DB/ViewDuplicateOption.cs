// Stand-in for the host API's ViewDuplicateOption.
namespace Autodesk.Revit.DB { public enum ViewDuplicateOption { Duplicate, AsDependent, WithDetailing } }
