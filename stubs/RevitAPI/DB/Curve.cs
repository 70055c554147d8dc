// Stand-in for the host API's Curve: here always straight between two end points.
namespace Autodesk.Revit.DB
{
    public abstract class Curve
    {
        internal XYZ P0, P1;
        public XYZ GetEndPoint(int index) => index == 0 ? P0 : P1;
        public double Length => P0.DistanceTo(P1);
        public XYZ Evaluate(double parameter, bool normalized) => P0 + (P1 - P0) * parameter;
        /// <summary>Every curve here runs between its two end points.</summary>
        public bool IsBound => true;
        /// <summary>The point of the curve (taken straight between its ends) nearest to the point.</summary>
        public IntersectionResult Project(XYZ point)
        {
            var d = P1 - P0;
            var t = d.DotProduct(d) == 0 ? 0 : System.Math.Max(0, System.Math.Min(1, (point - P0).DotProduct(d) / d.DotProduct(d)));
            var p = P0 + d * t;
            return new IntersectionResult(p);
        }
    }
}
