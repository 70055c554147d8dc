// Stand-in for the host API's Category: named from its BuiltInCategory ("OST_ElectricalFixtures" -> "Electrical Fixtures").
using System.Text.RegularExpressions;
namespace Autodesk.Revit.DB
{
    public class Category
    {
        internal Category(BuiltInCategory bic) { BuiltInCategory = bic; }
        public BuiltInCategory BuiltInCategory { get; }
        public ElementId Id => new ElementId(BuiltInCategory);
        public string Name => NameOf(BuiltInCategory);
        public static Category GetCategory(Document document, BuiltInCategory categoryId) => new Category(categoryId);
        public static Category GetCategory(Document document, ElementId categoryId) => new Category((BuiltInCategory)categoryId.Value);
        internal static string NameOf(BuiltInCategory bic)
        {
            var n = bic.ToString();
            if (n.StartsWith("OST_")) n = n.Substring(4);
            n = Regex.Replace(n, "(?<=[a-z])(?=[A-Z])", " ");
            return n == "Generic Annotation" ? "Generic Annotations" : n;
        }
        public override bool Equals(object obj) => obj is Category c && c.BuiltInCategory == BuiltInCategory;
        public override int GetHashCode() => (int)BuiltInCategory;
    }
}
