// Stand-in for the host API's FamilyParameterSet: the parameters of a family document.
using System.Collections.Generic;
namespace Autodesk.Revit.DB
{
    public class FamilyParameterSet : IEnumerable<FamilyParameter>
    {
        readonly List<FamilyParameter> items;
        internal FamilyParameterSet(IEnumerable<FamilyParameter> items) { this.items = new List<FamilyParameter>(items); }
        public int Size => items.Count;
        public bool IsEmpty => items.Count == 0;
        public FamilyParameterSetIterator GetEnumerator() => new FamilyParameterSetIterator(items);
        public FamilyParameterSetIterator ForwardIterator() => GetEnumerator();
        IEnumerator<FamilyParameter> IEnumerable<FamilyParameter>.GetEnumerator() => items.GetEnumerator();
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() => items.GetEnumerator();
    }
}
