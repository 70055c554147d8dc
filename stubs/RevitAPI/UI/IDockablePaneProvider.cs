// Stand-in for the host API's IDockablePaneProvider.
namespace Autodesk.Revit.UI { public interface IDockablePaneProvider { void SetupDockablePane(DockablePaneProviderData data); } }
