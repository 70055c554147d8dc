// Stand-in for the host API's ElementSet: a set of elements.
using System.Collections.Generic;
namespace Autodesk.Revit.DB
{
    public class ElementSet : IEnumerable<Element>
    {
        readonly List<Element> items = new List<Element>();
        public bool Insert(Element e) { if (e == null || items.Contains(e)) return false; items.Add(e); return true; }
        public bool Erase(Element e) => items.Remove(e);
        public bool Contains(Element e) => items.Contains(e);
        public void Clear() => items.Clear();
        public int Size => items.Count;
        public bool IsEmpty => items.Count == 0;
        /// <summary>As in the host, a change to the set while it is walked ends the walk with an InvalidOperationException.</summary>
        public IEnumerator<Element> GetEnumerator() => items.GetEnumerator();
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() => GetEnumerator();
    }
}
