// Stand-in for the host API's LogicalAndFilter.
using System.Collections.Generic;
using System.Linq;
namespace Autodesk.Revit.DB
{
    public class LogicalAndFilter : ElementFilter
    {
        readonly List<ElementFilter> filters;
        public LogicalAndFilter(IList<ElementFilter> filters) { this.filters = filters.ToList(); }
        public LogicalAndFilter(ElementFilter a, ElementFilter b) { filters = new List<ElementFilter> { a, b }; }
        internal override bool Passes(Element e) => filters.All(f => f.Passes(e));
    }
}
