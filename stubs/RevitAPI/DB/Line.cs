// Stand-in for the host API's Line: a bound straight curve.
namespace Autodesk.Revit.DB
{
    public class Line : Curve
    {
        public static Line CreateBound(XYZ endpoint1, XYZ endpoint2) => new Line { P0 = endpoint1, P1 = endpoint2 };
        public XYZ Direction => (P1 - P0).Normalize();
    }
}
