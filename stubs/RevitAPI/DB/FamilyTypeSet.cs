// Stand-in for the host API's FamilyTypeSet: the types of a family document.
using System.Collections.Generic;
namespace Autodesk.Revit.DB
{
    public class FamilyTypeSet : List<FamilyType>
    {
        internal FamilyTypeSet(IEnumerable<FamilyType> items) : base(items) { }
        public int Size => Count;
        public bool IsEmpty => Count == 0;
    }
}
