// Stand-in for the host API's WorksetVisibility.
namespace Autodesk.Revit.DB { public enum WorksetVisibility { Visible } }
