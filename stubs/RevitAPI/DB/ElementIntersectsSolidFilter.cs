// Stand-in for the host API's ElementIntersectsSolidFilter: passes elements whose box solid shares volume with the solid.
namespace Autodesk.Revit.DB
{
    public class ElementIntersectsSolidFilter : ElementFilter
    {
        readonly Solid solid;
        public ElementIntersectsSolidFilter(Solid solid) { this.solid = solid; }
        internal override bool Passes(Element e) => (e.Box != null && Outline.Overlap(e.Box.Min, e.Box.Max, solid.Box.Min, solid.Box.Max, -1e-9)) != Inverted;
    }
}
