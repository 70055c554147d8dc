// Stand-in for the host API's GeometryElement: an element's geometry: here the one box solid of its model-file box.
using System.Collections;
using System.Collections.Generic;
using System.Linq;
namespace Autodesk.Revit.DB
{
    public class GeometryElement : GeometryObject, IEnumerable<GeometryObject>
    {
        readonly List<GeometryObject> items;
        internal GeometryElement(IEnumerable<GeometryObject> items) { this.items = items.ToList(); }
        /// <summary>The box round the solids (or null without any).</summary>
        public BoundingBoxXYZ GetBoundingBox()
        {
            var faces = items.OfType<Solid>().SelectMany(s => s.Faces).OfType<PlanarFace>().SelectMany(f => f.Corners).ToList();
            if (faces.Count == 0) return null;
            return new BoundingBoxXYZ { Min = new XYZ(faces.Min(p => p.X), faces.Min(p => p.Y), faces.Min(p => p.Z)), Max = new XYZ(faces.Max(p => p.X), faces.Max(p => p.Y), faces.Max(p => p.Z)) };
        }
        /// <summary>The same geometry moved by the transform.</summary>
        public GeometryElement GetTransformed(Transform transform) => new GeometryElement(items.Select(g => g is Solid s ? s.Transformed(transform) : g));
        public IEnumerator<GeometryObject> GetEnumerator() => items.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }
}
