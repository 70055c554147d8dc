// Stand-in for the host API's MeshTriangle: one triangle of a mesh.
namespace Autodesk.Revit.DB
{
    public class MeshTriangle
    {
        readonly XYZ[] vertices;
        internal MeshTriangle(params XYZ[] vertices) { this.vertices = vertices; }
        public XYZ get_Vertex(int index) => vertices[index];
        /// <summary>Lets VB write triangle.Vertex(i), as with the host's indexed property.</summary>
        public VertexIndexer Vertex => new VertexIndexer(this);
        public class VertexIndexer
        {
            readonly MeshTriangle t;
            internal VertexIndexer(MeshTriangle t) { this.t = t; }
            public XYZ this[int index] => t.get_Vertex(index);
        }
    }
}
