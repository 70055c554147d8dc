// Stand-in for the host API's ViewSheet: a sheet (number, current revision and sheet collection are model-file values).
using System.Collections.Generic;
using System.Linq;
namespace Autodesk.Revit.DB
{
    public class ViewSheet : View
    {
        /// <summary>An empty number, or one another sheet has, is refused, as the host does.</summary>
        public string SheetNumber { get => get_Parameter(BuiltInParameter.SHEET_NUMBER)?.AsString() ?? Get("number") ?? ""; set { if (string.IsNullOrEmpty(value)) throw new Exceptions.ArgumentException("The sheet number is empty."); if (Document.Elements.Values.OfType<ViewSheet>().Any(s => s != this && s.SheetNumber == value)) throw new Exceptions.ArgumentException("The sheet number " + value + " is already in use."); var p = get_Parameter(BuiltInParameter.SHEET_NUMBER); if (p != null) p.Set(value); else Set("number", value); } }
        public ElementId SheetCollectionId => new ElementId((long)(Get("collection") == null ? -1 : GetDouble("collection")));
        public System.Collections.Generic.ISet<ElementId> GetAllViewports() => new System.Collections.Generic.HashSet<ElementId>(System.Linq.Enumerable.Select(System.Linq.Enumerable.Where(Document.Elements.Values, e => e is Viewport && e.OwnerViewId == Id), e => e.Id));
        public ElementId GetCurrentRevision() => new ElementId((long)(Get("revision") == null ? -1 : GetDouble("revision")));
        /// <summary>A new sheet "Unnamed" with the next free number, holding an instance of the title block type.</summary>
        public static ViewSheet Create(Document document, ElementId titleBlockTypeId)
        {
            var s = View.Make(new ViewSheet(), document, null, null, "Unnamed", ViewType.DrawingSheet);
            s.Bic = BuiltInCategory.OST_Sheets; s.Data.Remove("scale");
            var n = 1; while (document.Elements.Values.OfType<ViewSheet>().Any(v => v.SheetNumber == n.ToString())) n++;
            s.Data["number"] = n.ToString();
            s.AddDefaults();
            s.AddTitleBlock(titleBlockTypeId);
            return s;
        }
        /// <summary>Every sheet of the host has "Appears In Sheet List" (Yes unless set), named in the model file or not.</summary>
        internal void AddDefaults() { if (get_Parameter(BuiltInParameter.SHEET_LOCKED) == null) AddParameter("Appears In Sheet List", StorageType.Integer, 1, BuiltInParameter.SHEET_LOCKED); }
        public static ViewSheet CreatePlaceholder(Document document) { var s = Create(document, ElementId.InvalidElementId); s.Data["placeholder"] = "true"; return s; }
        public bool IsPlaceholder => Get("placeholder") == "true";
        public void ConvertToRealSheet(ElementId titleBlockTypeId) { Document.CheckModifiable(); Data.Remove("placeholder"); AddTitleBlock(titleBlockTypeId); }
        void AddTitleBlock(ElementId typeId)
        {
            if (!(Document.GetElement(typeId) is FamilySymbol tb)) return;
            Document.Create.NewFamilyInstance(XYZ.Zero, tb, this);
        }
        public ISet<ElementId> GetAllPlacedViews() => new HashSet<ElementId>(Document.Elements.Values.OfType<Viewport>().Where(v => v.OwnerViewId == Id).Select(v => v.ViewId));
        /// <summary>A 36 x 24 inch sheet.</summary>
        public BoundingBoxUV Outline => new BoundingBoxUV { Min = new UV(0, 0), Max = new UV(3, 2) };
        public IList<ElementId> GetAdditionalRevisionIds() => GetIds("revisions");
        public void SetAdditionalRevisionIds(ICollection<ElementId> projectRevisionIds) => SetIds("revisions", projectRevisionIds);
        /// <summary>The additional revisions and those of the revision clouds on the sheet and its views, in sequence.</summary>
        public IList<ElementId> GetAllRevisionIds()
        {
            var views = new HashSet<ElementId>(GetAllPlacedViews()) { Id };
            var ids = GetAdditionalRevisionIds().Concat(Document.Elements.Values.OfType<RevisionCloud>().Where(c => views.Contains(c.OwnerViewId)).Select(c => c.RevisionId));
            return ids.Distinct().Select(Document.GetElement).OfType<Revision>().OrderBy(r => r.SequenceNumber).Select(r => r.Id).ToList();
        }
        public ElementId AssociatedAssemblyInstanceId => ElementId.InvalidElementId;
    }
}
