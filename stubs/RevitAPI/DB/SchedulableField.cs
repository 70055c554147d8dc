// Stand-in for the host API's SchedulableField: the parameter a schedule column shows; its ParameterId is the
// document's parameter element of that name (a SharedParameterElement), or an id that names no element when the
// document has none.
using System.Linq;
namespace Autodesk.Revit.DB
{
    public class SchedulableField
    {
        readonly string name; readonly Document doc;
        internal SchedulableField(string name, Document doc) { this.name = name; this.doc = doc; }
        public ElementId ParameterId => doc?.Elements.Values.OfType<SharedParameterElement>().FirstOrDefault(s => s.Name == name)?.Id ?? ElementId.InvalidElementId;
        public string GetName(Document document) => name;
    }
}
