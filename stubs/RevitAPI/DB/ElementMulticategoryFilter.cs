// Stand-in for the host API's ElementMulticategoryFilter: passes elements of any of the given categories.
using System.Collections.Generic;
using System.Linq;
namespace Autodesk.Revit.DB
{
    public class ElementMulticategoryFilter : ElementFilter
    {
        readonly List<ElementId> ids;
        public ElementMulticategoryFilter(ICollection<ElementId> categoryIds) { ids = categoryIds.ToList(); }
        internal override bool Passes(Element e) => (e.Bic != BuiltInCategory.INVALID && ids.Contains(new ElementId(e.Bic))) != Inverted;
    }
}
