// Stand-in for the host API's Curve: here always straight between two end points.
namespace Autodesk.Revit.DB
{
    public abstract class Curve
    {
        internal XYZ P0, P1;
        public XYZ GetEndPoint(int index) => index == 0 ? P0 : P1;
        public double Length => P0.DistanceTo(P1);
        public XYZ Evaluate(double parameter, bool normalized) => P0 + (P1 - P0) * parameter;
    }
}
