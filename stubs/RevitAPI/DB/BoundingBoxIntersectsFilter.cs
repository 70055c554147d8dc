// Stand-in for the host API's BoundingBoxIntersectsFilter: passes elements whose box meets the outline.
namespace Autodesk.Revit.DB
{
    public class BoundingBoxIntersectsFilter : ElementFilter
    {
        readonly Outline outline;
        public BoundingBoxIntersectsFilter(Outline outline) { this.outline = outline; }
        internal override bool Passes(Element e) => (e.Box != null && Outline.Overlap(e.Box.Min, e.Box.Max, outline.MinimumPoint, outline.MaximumPoint, 1e-9)) != Inverted;
    }
}
