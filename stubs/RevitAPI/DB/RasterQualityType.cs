// Stand-in for the host API's RasterQualityType.
namespace Autodesk.Revit.DB { public enum RasterQualityType { Low, Medium, High, Presentation } }
