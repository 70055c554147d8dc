// Stand-in for the host API's Mesh: a face's triangles.
using System.Collections.Generic;
using System.Linq;
namespace Autodesk.Revit.DB
{
    public class Mesh : GeometryObject
    {
        readonly List<MeshTriangle> triangles;
        internal Mesh(IEnumerable<MeshTriangle> triangles) { this.triangles = triangles.ToList(); }
        public int NumTriangles => triangles.Count;
        public MeshTriangle get_Triangle(int index) => triangles[index];
        /// <summary>Lets VB write mesh.Triangle(i), as with the host's indexed property.</summary>
        public TriangleIndexer Triangle => new TriangleIndexer(this);
        public class TriangleIndexer
        {
            readonly Mesh m;
            internal TriangleIndexer(Mesh m) { this.m = m; }
            public MeshTriangle this[int index] => m.get_Triangle(index);
        }
    }
}
