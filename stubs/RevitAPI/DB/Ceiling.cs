// Stand-in for the host API's Ceiling: a ceiling.
namespace Autodesk.Revit.DB
{
    public class Ceiling : Element
    {
        protected internal Ceiling() { }
    }
}
