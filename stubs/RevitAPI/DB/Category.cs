// Stand-in for the host API's Category: named from its BuiltInCategory ("OST_ElectricalFixtures" -> "Electrical Fixtures"), or as the host names it ("Ducts").
using System.Linq;
using System.Text.RegularExpressions;
namespace Autodesk.Revit.DB
{
    public class Category
    {
        internal Category(BuiltInCategory bic) { BuiltInCategory = bic; }
        internal Document Doc; internal GraphicsStyle Style;
        public BuiltInCategory BuiltInCategory { get; }
        public ElementId Id => Style?.Id ?? new ElementId(BuiltInCategory);
        internal string Named;
        public string Name => Named ?? Style?.Name ?? NameOf(BuiltInCategory);
        /// <summary>Model categories take project parameters; annotation (tag) categories don't.</summary>
        public bool AllowsBoundParameters => !Name.EndsWith("Tags");
        public bool IsTagCategory => Name.EndsWith("Tags");
        /// <summary>Tags, annotations and the project's own categories (views, sheets, levels...) aren't model categories.</summary>
        public CategoryType CategoryType => Name.EndsWith("Tags") || Name.Contains("Annotation") || System.Array.IndexOf(NotModel, BuiltInCategory) >= 0 ? CategoryType.Annotation : CategoryType.Model;
        static readonly BuiltInCategory[] NotModel = { BuiltInCategory.OST_Views, BuiltInCategory.OST_Sheets, BuiltInCategory.OST_Viewports, BuiltInCategory.OST_Schedules, BuiltInCategory.OST_ScheduleGraphics, BuiltInCategory.OST_Levels, BuiltInCategory.OST_Grids, BuiltInCategory.OST_RvtLinks, BuiltInCategory.OST_TitleBlocks, BuiltInCategory.OST_Lines };
        /// <summary>The subcategories are the model's GraphicsStyle elements of the category (the line styles of Lines).</summary>
        public System.Collections.Generic.IEnumerable<Category> SubCategories => Doc == null || Style != null ? Enumerable.Empty<Category>() :
            Doc.Elements.Values.OfType<GraphicsStyle>().Where(g => g.Bic == BuiltInCategory).Select(g => new Category(BuiltInCategory) { Doc = Doc, Style = g }).ToList();
        public GraphicsStyle GetGraphicsStyle(GraphicsStyleType type) => Style;
        /// <summary>The pen weight of a subcategory's style ("lineWeight").</summary>
        public void SetLineWeight(int lineWeight, GraphicsStyleType type) => Style?.Set("lineWeight", lineWeight);
        public static Category GetCategory(Document document, BuiltInCategory categoryId) => new Category(categoryId);
        public static Category GetCategory(Document document, ElementId categoryId) => new Category((BuiltInCategory)categoryId.Value);
        internal static string NameOf(BuiltInCategory bic)
        {
            var n = bic.ToString();
            if (n.StartsWith("OST_")) n = n.Substring(4);
            n = Regex.Replace(n, "(?<=[a-z])(?=[A-Z])", " ");
            return HostNames.TryGetValue(n, out var h) ? h : n;
        }
        /// <summary>The host's names where they differ from the enumeration's.</summary>
        static readonly System.Collections.Generic.Dictionary<string, string> HostNames = new System.Collections.Generic.Dictionary<string, string> {
            ["Generic Annotation"] = "Generic Annotations", ["Detail Components"] = "Detail Items", ["Duct Curves"] = "Ducts", ["Pipe Curves"] = "Pipes",
            ["Cable Tray"] = "Cable Trays", ["Conduit"] = "Conduits", ["Curtain Wall Panels"] = "Curtain Panels", ["Duct Accessory"] = "Duct Accessories",
            ["Duct System"] = "Duct Systems", ["Duct Terminal"] = "Air Terminals", ["Electrical Circuit"] = "Electrical Circuits", ["Generic Model"] = "Generic Models",
            ["HVAC_Zones"] = "HVAC Zones", ["MEPSpace Tags"] = "Space Tags", ["MEPSpaces"] = "Spaces", ["Piping System"] = "Piping Systems", ["Rvt Links"] = "RVT Links",
            ["Shared Base Point"] = "Survey Point", ["Volume Of Interest"] = "Scope Boxes", ["Wire"] = "Wires", ["Multi Category Tags"] = "Multi-Category Tags" };
        public override bool Equals(object obj) => obj is Category c && c.BuiltInCategory == BuiltInCategory && c.Style == Style;
        public override int GetHashCode() => (int)BuiltInCategory;
    }
}
