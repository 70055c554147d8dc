// Stand-in for the host API's ParameterSetIterator: walks a ParameterSet.
using System.Collections.Generic;
namespace Autodesk.Revit.DB
{
    public class ParameterSetIterator : IEnumerator<Parameter>
    {
        readonly List<Parameter> items; int i = -1;
        internal ParameterSetIterator(List<Parameter> items) { this.items = items; }
        public Parameter Current => items[i];
        object System.Collections.IEnumerator.Current => Current;
        public bool MoveNext() => ++i < items.Count;
        public void Reset() => i = -1;
        public void Dispose() { }
    }
}
