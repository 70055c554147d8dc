// Stand-in for the host API's DefinitionBindingMapIterator: walks the parameter bindings of a document.
using System.Collections.Generic;
namespace Autodesk.Revit.DB
{
    public class DefinitionBindingMapIterator : System.Collections.IEnumerator
    {
        readonly List<KeyValuePair<Definition, Binding>> items; int i = -1;
        internal DefinitionBindingMapIterator(List<KeyValuePair<Definition, Binding>> items) { this.items = items; }
        public Definition Key => items[i].Key;
        public object Current => items[i].Value;
        public bool MoveNext() => ++i < items.Count;
        public void Reset() => i = -1;
    }
}
