// Stand-in for the host API's ZoomType.
namespace Autodesk.Revit.DB { public enum ZoomType { FitToPage, Zoom } }
