// Stand-in for the host API's LogicalOrFilter.
using System.Collections.Generic;
using System.Linq;
namespace Autodesk.Revit.DB
{
    public class LogicalOrFilter : ElementFilter
    {
        readonly List<ElementFilter> filters;
        public LogicalOrFilter(IList<ElementFilter> filters) { this.filters = filters.ToList(); }
        public LogicalOrFilter(ElementFilter a, ElementFilter b) { filters = new List<ElementFilter> { a, b }; }
        internal override bool Passes(Element e) => filters.Any(f => f.Passes(e));
    }
}
