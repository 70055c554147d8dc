// Stand-in for the host API's ElementClassFilter.
namespace Autodesk.Revit.DB
{
    public class ElementClassFilter : ElementFilter
    {
        readonly System.Type type;
        public ElementClassFilter(System.Type type) { this.type = type; }
        public ElementClassFilter(System.Type type, bool inverted) { this.type = type; Inverted = inverted; }
        internal override bool Passes(Element e) => type.IsInstanceOfType(e) != Inverted;
    }
}
