// Stand-in for the host API's CategorySet: a set of categories (what a parameter binding applies to).
using System.Collections.Generic;
namespace Autodesk.Revit.DB
{
    public class CategorySet : IEnumerable<Category>
    {
        internal readonly List<Category> Items = new List<Category>();
        public bool Insert(Category category) { if (category == null || Items.Contains(category)) return false; Items.Add(category); return true; }
        public bool Contains(Category category) => Items.Contains(category);
        public bool Erase(Category category) => Items.Remove(category);
        public void Clear() => Items.Clear();
        public int Size => Items.Count;
        public bool IsEmpty => Items.Count == 0;
        public IEnumerator<Category> GetEnumerator() => Items.GetEnumerator();
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() => Items.GetEnumerator();
    }
}
