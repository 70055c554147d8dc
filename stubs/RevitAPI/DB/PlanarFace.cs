// Stand-in for the host API's PlanarFace: a flat rectangle, given by a corner and its two edges (the normal points out).
namespace Autodesk.Revit.DB
{
    public class PlanarFace : Face
    {
        internal PlanarFace(Element owner, XYZ origin, XYZ xEdge, XYZ yEdge) { Owner = owner; Origin = origin; XEdge = xEdge; YEdge = yEdge; }
        readonly XYZ XEdge, YEdge;
        public XYZ Origin { get; }
        public XYZ FaceNormal => XEdge.CrossProduct(YEdge).Normalize();
        internal XYZ[] Corners => new[] { Origin, Origin + XEdge, Origin + YEdge, Origin + XEdge + YEdge };
        internal PlanarFace Transformed(Transform t) => new PlanarFace(Owner, t.OfPoint(Origin), t.OfVector(XEdge), t.OfVector(YEdge));
        /// <summary>The rectangle as two triangles.</summary>
        public Mesh Triangulate() => new Mesh(new[] { new MeshTriangle(Origin, Origin + XEdge, Origin + YEdge), new MeshTriangle(Origin + XEdge, Origin + XEdge + YEdge, Origin + YEdge) });
    }
}
