// Stand-in for the host API's Categories: every category a document knows (each BuiltInCategory of this stand-in).
using System;
using System.Collections.Generic;
using System.Linq;
namespace Autodesk.Revit.DB
{
    public class Categories : IEnumerable<Category>
    {
        readonly Document doc;
        internal Categories(Document document) { doc = document; }
        static IEnumerable<Category> All => Enum.GetValues(typeof(BuiltInCategory)).Cast<BuiltInCategory>().Where(b => b != BuiltInCategory.INVALID).Distinct().Select(b => new Category(b));
        public Category get_Item(BuiltInCategory category) => new Category(category) { Doc = doc };
        /// <summary>Lets VB write Categories.Item(x) and Categories(x), for a BuiltInCategory or a name.</summary>
        public Category this[object category] => category is string name ? get_Item(name) : get_Item((BuiltInCategory)category);
        /// <summary>A subcategory: a GraphicsStyle of the model in the parent's category (a line style of Lines).</summary>
        public Category NewSubcategory(Category parentCategory, string name)
        {
            var style = doc.AddElement(new GraphicsStyle(), parentCategory.BuiltInCategory, name);
            return new Category(parentCategory.BuiltInCategory) { Doc = doc, Style = style };
        }
        public Category get_Item(string name) => All.FirstOrDefault(c => c.Name == name);
        public int Size => All.Count();
        public IEnumerator<Category> GetEnumerator() => All.GetEnumerator();
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() => GetEnumerator();
    }
}
