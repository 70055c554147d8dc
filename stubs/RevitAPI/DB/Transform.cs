// Stand-in for the host API's Transform: the identity or a translation (no geometry kernel).
namespace Autodesk.Revit.DB
{
    public class Transform
    {
        public static Transform Identity => new Transform();
        public XYZ Origin { get; set; } = XYZ.Zero;
        public static Transform CreateTranslation(XYZ vector) => new Transform { Origin = vector };
        /// <summary>A turn about the vertical axis (the only rotation the code makes), then the origin.</summary>
        internal double Angle;
        public XYZ BasisX => new XYZ(System.Math.Cos(Angle), System.Math.Sin(Angle), 0);
        public XYZ BasisY => new XYZ(-System.Math.Sin(Angle), System.Math.Cos(Angle), 0);
        public XYZ BasisZ => XYZ.BasisZ;
        public XYZ OfVector(XYZ v) => new XYZ(v.X * System.Math.Cos(Angle) - v.Y * System.Math.Sin(Angle), v.X * System.Math.Sin(Angle) + v.Y * System.Math.Cos(Angle), v.Z);
        public XYZ OfPoint(XYZ p) => OfVector(p) + Origin;
        public static Transform CreateRotationAtPoint(XYZ axis, double angle, XYZ origin)
        {
            var t = new Transform { Angle = axis.Z < 0 ? -angle : angle };
            t.Origin = origin - t.OfVector(origin);
            return t;
        }
        /// <summary>This transform after the other (both turn about the vertical axis).</summary>
        public Transform Multiply(Transform right) => new Transform { Angle = Angle + right.Angle, Origin = OfVector(right.Origin) + Origin };
        public Transform Inverse { get { var t = new Transform { Angle = -Angle }; t.Origin = -t.OfVector(Origin); return t; } }
    }
}
