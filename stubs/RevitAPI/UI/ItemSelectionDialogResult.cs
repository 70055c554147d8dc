// Stand-in for the host API's ItemSelectionDialogResult.
namespace Autodesk.Revit.UI { public enum ItemSelectionDialogResult { Canceled, Confirmed, Failed } }
