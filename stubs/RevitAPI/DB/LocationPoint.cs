// Stand-in for the host API's LocationPoint: a point location.
namespace Autodesk.Revit.DB
{
    public class LocationPoint : Location
    {
        internal LocationPoint(XYZ point) { point_ = point; }
        XYZ point_;
        public XYZ Point { get => point_; set { Owner?.Document?.CheckModifiable(); point_ = value; } }
        public double Rotation { get; internal set; }
        public override bool Move(XYZ translation) { Point = Point + translation; return true; }
    }
}
