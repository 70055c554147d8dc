// Stand-in for the host API's FitDirectionType.
namespace Autodesk.Revit.DB { public enum FitDirectionType { Horizontal, Vertical } }
