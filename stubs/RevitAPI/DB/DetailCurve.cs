// Stand-in for the host API's DetailCurve: a line drawn in one view.
namespace Autodesk.Revit.DB { public class DetailCurve : CurveElement { } }
