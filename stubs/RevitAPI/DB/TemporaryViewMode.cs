// Stand-in for the host API's TemporaryViewMode.
namespace Autodesk.Revit.DB { public enum TemporaryViewMode { TemporaryViewProperties } }
