// Stand-in for the host API's ViewCropRegionShapeManager: a view's crop shape ("cropShape": points, a model-file value)
// and its annotation crop offsets.
using System.Collections.Generic;
using System.Linq;
namespace Autodesk.Revit.DB
{
    public class ViewCropRegionShapeManager
    {
        readonly View view;
        internal ViewCropRegionShapeManager(View view) { this.view = view; }
        public bool ShapeSet => view.Get("cropShape") != null;
        public bool CanHaveShape => true;
        public bool CanHaveAnnotationCrop => !(view is ViewSheet);
        double Offset(string k) => view.Get(k) == null ? 1.0 / 12 : view.GetDouble(k);
        public double TopAnnotationCropOffset { get => Offset("cropTop"); set => view.Set("cropTop", value); }
        public double BottomAnnotationCropOffset { get => Offset("cropBottom"); set => view.Set("cropBottom", value); }
        public double LeftAnnotationCropOffset { get => Offset("cropLeft"); set => view.Set("cropLeft", value); }
        public double RightAnnotationCropOffset { get => Offset("cropRight"); set => view.Set("cropRight", value); }
        /// <summary>The set shape, else the crop box's rectangle.</summary>
        public IList<CurveLoop> GetCropShape()
        {
            var pts = ShapeSet ? view.Get("cropShape").Split(';').Select(XYZ.Parse).ToList()
                : view.Box == null ? new List<XYZ>() : new List<XYZ> { view.Box.Min, new XYZ(view.Box.Max.X, view.Box.Min.Y, 0), view.Box.Max, new XYZ(view.Box.Min.X, view.Box.Max.Y, 0) };
            if (pts.Count < 3) return new List<CurveLoop>();
            var loop = new CurveLoop();
            for (int i = 0; i < pts.Count; i++) loop.Append(Line.CreateBound(pts[i], pts[(i + 1) % pts.Count]));
            return new List<CurveLoop> { loop };
        }
        public void SetCropShape(CurveLoop boundary) => view.Set("cropShape", string.Join(";", boundary.Select(c => c.GetEndPoint(0))));
        public void RemoveCropRegionShape() { view.Document?.CheckModifiable(); view.Data.Remove("cropShape"); }
    }
}
