// Stand-in for the host API's DisplayStyle.
namespace Autodesk.Revit.DB { public enum DisplayStyle { ShadingWithEdges } }
