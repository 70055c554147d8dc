// Stand-in for the host API's ElementFilter: the base of the filters that WherePasses takes.
namespace Autodesk.Revit.DB
{
    public abstract class ElementFilter
    {
        internal abstract bool Passes(Element e);
        public bool Inverted { get; protected set; }
    }
}
