// Stand-in for the host API's LocationCurve: a line location (walls, pipes, ducts).
namespace Autodesk.Revit.DB
{
    public class LocationCurve : Location
    {
        internal LocationCurve(Curve curve) { curve_ = curve; }
        Curve curve_;
        public Curve Curve { get => curve_; set { Owner?.Document?.CheckModifiable(); curve_ = value; } }
        public override bool Move(XYZ translation)
        {
            Curve = Line.CreateBound(Curve.GetEndPoint(0) + translation, Curve.GetEndPoint(1) + translation);
            return true;
        }
    }
}
