// Stand-in for the host API's ReferenceIntersector: casts rays against the boxes of the elements of a 3D view's model (no geometry kernel: an element is its model-file box).
using System;
using System.Collections.Generic;
using System.Linq;
namespace Autodesk.Revit.DB
{
    public class ReferenceIntersector
    {
        readonly ElementFilter filter;
        readonly View3D view;
        public ReferenceIntersector(View3D view3d) { view = view3d; }
        public ReferenceIntersector(ElementFilter filter, FindReferenceTarget targetType, View3D view3d) { this.filter = filter; view = view3d; }
        /// <summary>Every element box the ray meets, at the point where it meets it (where it leaves, for a ray that starts inside).</summary>
        public IList<ReferenceWithContext> Find(XYZ origin, XYZ direction)
        {
            var hits = new List<ReferenceWithContext>();
            foreach (var e in view.Document.Elements.Values.Where(e => e.Box != null && !(e is ElementType) && !(e is View) && (filter == null || filter.Passes(e))))
            {
                double near = double.NegativeInfinity, far = double.PositiveInfinity;
                double[] o = { origin.X, origin.Y, origin.Z }, d = { direction.X, direction.Y, direction.Z };
                double[] lo = { e.Box.Min.X, e.Box.Min.Y, e.Box.Min.Z }, hi = { e.Box.Max.X, e.Box.Max.Y, e.Box.Max.Z };
                for (int i = 0; i < 3; i++)
                {
                    if (Math.Abs(d[i]) < 1e-12) { if (o[i] < lo[i] || o[i] > hi[i]) far = -1; continue; }
                    double t1 = (lo[i] - o[i]) / d[i], t2 = (hi[i] - o[i]) / d[i];
                    near = Math.Max(near, Math.Min(t1, t2)); far = Math.Min(far, Math.Max(t1, t2));
                }
                if (far < 0 || near > far) continue;
                var t = near >= 0 ? near : far;
                hits.Add(new ReferenceWithContext(new Reference(e.Id, origin + direction * t), t * direction.GetLength()));
            }
            return hits.OrderBy(h => h.Proximity).ToList();
        }
        public ReferenceWithContext FindNearest(XYZ origin, XYZ direction) => Find(origin, direction).FirstOrDefault();
    }
}
