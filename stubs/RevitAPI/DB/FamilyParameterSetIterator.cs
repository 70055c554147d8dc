// Stand-in for the host API's FamilyParameterSetIterator: walks a FamilyParameterSet.
using System.Collections.Generic;
namespace Autodesk.Revit.DB
{
    public class FamilyParameterSetIterator : System.Collections.IEnumerator
    {
        readonly List<FamilyParameter> items; int i = -1;
        internal FamilyParameterSetIterator(List<FamilyParameter> items) { this.items = items; }
        public object Current => items[i];
        public bool MoveNext() => ++i < items.Count;
        public void Reset() => i = -1;
    }
}
