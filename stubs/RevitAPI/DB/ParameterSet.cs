// Stand-in for the host API's ParameterSet: the parameters of an element.
using System.Collections.Generic;
namespace Autodesk.Revit.DB
{
    public class ParameterSet : List<Parameter>
    {
        public ParameterSet() { }
        internal ParameterSet(IEnumerable<Parameter> items) : base(items) { }
        public int Size => Count;
        public bool IsEmpty => Count == 0;
        public new ParameterSetIterator GetEnumerator() => new ParameterSetIterator(this);
        public ParameterSetIterator ForwardIterator() => GetEnumerator();
    }
}
