// Stand-in for the host API's FilledRegion: a filled area in a view, kept as the box of its boundary loops.
using System.Collections.Generic;
using System.Linq;
namespace Autodesk.Revit.DB
{
    public class FilledRegion : Element
    {
        public static FilledRegion Create(Document document, ElementId typeId, ElementId viewId, IList<CurveLoop> boundaries)
        {
            var type = document.GetElement(typeId);
            var r = document.AddElement(new FilledRegion(), BuiltInCategory.OST_DetailComponents, type?.Name ?? "Filled region");
            r.TypeIdValue = typeId; r.OwnerViewId = viewId;
            var pts = boundaries.SelectMany(l => l).SelectMany(c => new[] { c.GetEndPoint(0), c.GetEndPoint(1) }).ToList();
            r.Box = new BoundingBoxXYZ { Min = new XYZ(pts.Min(p => p.X), pts.Min(p => p.Y), 0), Max = new XYZ(pts.Max(p => p.X), pts.Max(p => p.Y), 0) };
            return r;
        }
        public void SetLineStyleId(ElementId lineStyleId) => Set("lineStyle", lineStyleId.Value);
    }
}
