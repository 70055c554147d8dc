// Stand-in for the host API's ExportPaperFormat.
namespace Autodesk.Revit.DB { public enum ExportPaperFormat { Default } }
