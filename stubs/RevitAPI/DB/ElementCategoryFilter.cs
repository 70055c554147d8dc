// Stand-in for the host API's ElementCategoryFilter.
namespace Autodesk.Revit.DB
{
    public class ElementCategoryFilter : ElementFilter
    {
        readonly BuiltInCategory bic;
        public ElementCategoryFilter(BuiltInCategory category) { bic = category; }
        public ElementCategoryFilter(BuiltInCategory category, bool inverted) { bic = category; Inverted = inverted; }
        public ElementCategoryFilter(ElementId categoryId) { bic = (BuiltInCategory)categoryId.Value; }
        internal override bool Passes(Element e) => (e.Bic == bic) != Inverted;
    }
}
