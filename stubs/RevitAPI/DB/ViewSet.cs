// Stand-in for the host API's ViewSet: a set of views.
using System.Collections.Generic;
namespace Autodesk.Revit.DB
{
    public class ViewSet : IEnumerable<View>
    {
        internal readonly List<View> Items = new List<View>();
        public bool Insert(View view) { if (Items.Contains(view)) return false; Items.Add(view); return true; }
        public int Size => Items.Count;
        public bool IsEmpty => Items.Count == 0;
        public IEnumerator<View> GetEnumerator() => Items.GetEnumerator();
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() => GetEnumerator();
    }
}
