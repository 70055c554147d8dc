// Stand-in for the host API's IndependentTag: a tag in a view, of the tag category of what it tags ("tagged": the
// element's id, or "link:element" for an element of a link), with its type, leader and orientation; its box is
// around its head: 3/32" text on the sheet, at the view's scale.
using System.Collections.Generic;
using System.Linq;
namespace Autodesk.Revit.DB
{
    public class IndependentTag : Element
    {
        public static IndependentTag Create(Document document, ElementId ownerDBViewId, Reference referenceToTag, bool addLeader, TagMode tagMode, TagOrientation tagOrientation, XYZ pnt)
        {
            var target = document.GetElement(referenceToTag.LinkedElementId.Value == -1 ? referenceToTag.ElementId : referenceToTag.LinkedElementId)
                ?? (document.GetElement(referenceToTag.ElementId) as RevitLinkInstance)?.GetLinkDocument()?.GetElement(referenceToTag.LinkedElementId);
            if (target == null || target is IndependentTag) throw new Exceptions.ArgumentException("The reference can't be tagged.");
            var category = tagMode == TagMode.TM_ADDBY_MULTICATEGORY ? BuiltInCategory.OST_MultiCategoryTags : TagCategoryOf(target?.Bic ?? BuiltInCategory.INVALID);
            var type = document.Elements.Values.OfType<FamilySymbol>().FirstOrDefault(s => s.Bic == category);
            var tag = document.AddElement(new IndependentTag(), category, type?.Name ?? "Tag");
            tag.TypeIdValue = type?.Id ?? ElementId.InvalidElementId;
            tag.OwnerViewId = ownerDBViewId;
            tag.location = new LocationPoint(pnt) { Owner = tag };
            var half = new XYZ(1, 1, 0) * (((document.GetElement(ownerDBViewId) as View)?.Scale ?? 1) / 256.0);
            tag.Box = new BoundingBoxXYZ { Min = pnt - half, Max = pnt + half };
            tag.Data["tagged"] = referenceToTag.LinkedElementId.Value == -1 ? referenceToTag.ElementId.ToString() : referenceToTag.ElementId + ":" + referenceToTag.LinkedElementId;
            tag.Data["orientation"] = tagOrientation.ToString();
            tag.HasLeader = addLeader;
            return tag;
        }
        /// <summary>"OST_Doors" is tagged by "OST_DoorTags"; a category without its own tags by multi-category tags.</summary>
        static BuiltInCategory TagCategoryOf(BuiltInCategory bic) =>
            System.Enum.TryParse(bic.ToString().TrimEnd('s') + "Tags", out BuiltInCategory t) ? t : BuiltInCategory.OST_MultiCategoryTags;
        /// <summary>A type fits a tag whose category is its own (any tag type fits a multi-category tag).</summary>
        public bool IsValidType(ElementId typeId) => Document.GetElement(typeId) is ElementType t && (t.Bic == Bic || (Bic == BuiltInCategory.OST_MultiCategoryTags && t.Category?.IsTagCategory == true));
        /// <summary>A tag stands by its head, not at a point location: its Location is neither a LocationPoint nor a LocationCurve.</summary>
        public override Location Location => new Location { Owner = this };
        public bool HasLeader { get => Get("leader") == "true"; set => Set("leader", value ? "true" : "false"); }
        public LeaderEndCondition LeaderEndCondition { get => Get("leaderEnd") == "Free" ? LeaderEndCondition.Free : LeaderEndCondition.Attached; set => Set("leaderEnd", value); }
        string[] Tagged => (Get("tagged") ?? "-1").Split(':');
        /// <summary>The tagged element of this model (the invalid id for an element of a link).</summary>
        public HashSet<ElementId> GetTaggedLocalElementIds() => new HashSet<ElementId> { Tagged.Length == 1 ? new ElementId(long.Parse(Tagged[0])) : ElementId.InvalidElementId };
        public HashSet<LinkElementId> GetTaggedElementIds() => new HashSet<LinkElementId> { Tagged.Length == 1 ? new LinkElementId(new ElementId(long.Parse(Tagged[0]))) : new LinkElementId(new ElementId(long.Parse(Tagged[0])), new ElementId(long.Parse(Tagged[1]))) };
    }
}
