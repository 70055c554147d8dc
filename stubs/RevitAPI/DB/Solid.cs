// Stand-in for the host API's Solid: a box-shaped solid: the six planar faces of an element's box.
using System.Linq;
namespace Autodesk.Revit.DB
{
    public class Solid : GeometryObject
    {
        internal Solid(Element owner, BoundingBoxXYZ box)
        {
            Owner = owner; Box = box;
            XYZ a = box.Min, b = box.Max, d = b - a;
            XYZ dx = new XYZ(d.X, 0, 0), dy = new XYZ(0, d.Y, 0), dz = new XYZ(0, 0, d.Z);
            Volume = d.X * d.Y * d.Z;
            Faces = new FaceArray(new[]
            {
                new PlanarFace(owner, a + dx, dy, dz), new PlanarFace(owner, a, dz, dy),
                new PlanarFace(owner, a + dy, dz, dx), new PlanarFace(owner, a, dx, dz),
                new PlanarFace(owner, a + dz, dx, dy), new PlanarFace(owner, a, dy, dx),
            });
        }
        internal Solid(FaceArray faces) { Faces = faces; }
        internal Solid Transformed(Transform t) => new Solid(new FaceArray(Faces.OfType<PlanarFace>().Select(f => f.Transformed(t))));
        public FaceArray Faces { get; }
        public double Volume { get; }
        internal readonly Element Owner;
        internal readonly BoundingBoxXYZ Box;
        public EdgeArray Edges => new EdgeArray(12);
        public ElementId GraphicsStyleId => ElementId.InvalidElementId;
        public BoundingBoxXYZ GetBoundingBox() => new BoundingBoxXYZ { Min = Box.Min, Max = Box.Max };
    }
}
