// Stand-in for the host API's ZoomFitType.
namespace Autodesk.Revit.DB { public enum ZoomFitType { FitToPage, Zoom } }
