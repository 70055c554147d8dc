// Stand-in for the host API's CategoryType.
namespace Autodesk.Revit.DB { public enum CategoryType { Invalid, Model, Annotation, Internal, AnalyticalModel } }
