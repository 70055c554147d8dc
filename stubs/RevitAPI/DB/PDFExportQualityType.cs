// Stand-in for the host API's PDFExportQualityType.
namespace Autodesk.Revit.DB { public enum PDFExportQualityType { DPI600 } }
