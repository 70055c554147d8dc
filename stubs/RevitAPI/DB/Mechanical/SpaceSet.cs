// Stand-in for the host API's SpaceSet: a set of spaces.
using System.Collections.Generic;
namespace Autodesk.Revit.DB.Mechanical
{
    public class SpaceSet : IEnumerable<Space>
    {
        internal readonly List<Space> Items = new List<Space>();
        public bool Insert(Space space) { if (Items.Contains(space)) return false; Items.Add(space); return true; }
        public int Size => Items.Count;
        public bool IsEmpty => Items.Count == 0;
        public IEnumerator<Space> GetEnumerator() => Items.GetEnumerator();
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() => GetEnumerator();
    }
}
