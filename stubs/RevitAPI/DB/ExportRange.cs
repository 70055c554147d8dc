// Stand-in for the host API's ExportRange.
namespace Autodesk.Revit.DB { public enum ExportRange { VisibleRegionOfCurrentView, CurrentView, SetOfViews } }
