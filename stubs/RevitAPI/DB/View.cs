// Stand-in for the host API's View: a view of the model (its scale and whether it is a template are file values).
using System.Linq;
namespace Autodesk.Revit.DB
{
    public class View : Element
    {
        public int Scale { get => (int)GetDouble("scale"); set => Set("scale", value); }
        public bool IsTemplate => Get("template") == "true";
        /// <summary>The host's read-only "Sheet Number" of a view (Parameter.AsString works out its value).</summary>
        internal override Parameter HostParameter(BuiltInParameter parameterId) => parameterId == BuiltInParameter.VIEWPORT_SHEET_NUMBER && !(this is ViewSheet) ? new Parameter(this, "Sheet Number", StorageType.String, parameterId) { IsReadOnly = true } : null;
        /// <summary>The number of the sheet a viewport places this view on, "---" when it is on none.</summary>
        internal string SheetNumberPlacedOn => (Document?.GetElement(Document.Elements.Values.OfType<Viewport>().FirstOrDefault(v => v.ViewId == Id)?.SheetId) as ViewSheet)?.SheetNumber ?? "---";
        /// <summary>The view keeps an element's overrides as text ("override-ID").</summary>
        public void SetElementOverrides(ElementId elementId, OverrideGraphicSettings overrideGraphicSettings) => Set("override-" + elementId, overrideGraphicSettings.Describe());
        public string ViewName => Name;
        public ViewType ViewType => this is ViewSheet ? ViewType.DrawingSheet : this is ViewSchedule ? ViewType.Schedule : (ViewType)System.Enum.Parse(typeof(ViewType), Get("viewType") ?? "FloorPlan");
        public bool CanBePrinted => !IsTemplate && Get("printable") != "false";
        public Level GenLevel => Document?.GetElement(LevelId) as Level;
        /// <summary>Hidden elements are a model-file value ("hidden": ids).</summary>
        public bool IsHidden(Element element) => (Get("hidden") ?? "").Split(',').Contains(element.Id.ToString());
        public void HideElements(System.Collections.Generic.ICollection<ElementId> elementIdSet) => Set("hidden", string.Join(",", new[] { Get("hidden") }.Concat(elementIdSet.Select(i => i.ToString())).Where(x => !string.IsNullOrEmpty(x))));
        /// <summary>Directions are model-file values ("viewDirection", "upDirection"); a plan looks down with north up.</summary>
        public XYZ ViewDirection => XYZ.Parse(Get("viewDirection")) ?? XYZ.BasisZ;
        public XYZ UpDirection => XYZ.Parse(Get("upDirection")) ?? XYZ.BasisY;
        public XYZ RightDirection => UpDirection.CrossProduct(ViewDirection);
        /// <summary>Whether the crop box bounds the view: a model-file value ("cropActive").</summary>
        public bool CropBoxActive { get => Get("cropActive") == "true"; set => Set("cropActive", value ? "true" : "false"); }
        /// <summary>A dependent view's primary view is a model-file value ("primary").</summary>
        public ElementId GetPrimaryViewId() => new ElementId((long)(Get("primary") == null ? -1 : GetDouble("primary")));
        public bool CanUseTemporaryVisibilityModes() => !IsTemplate && !(this is ViewSheet) && !(this is ViewSchedule);
        /// <summary>The template of the temporary view properties is a model-file value ("tempTemplate").</summary>
        public bool IsInTemporaryViewMode(TemporaryViewMode mode) => Get("tempTemplate") != null;
        public void EnableTemporaryViewPropertiesMode(ElementId viewTemplateId) => Set("tempTemplate", viewTemplateId);
        public bool DisableTemporaryViewMode(TemporaryViewMode mode) { Document?.CheckModifiable(); return Data.Remove("tempTemplate"); }
        /// <summary>Makes a new view of the type on the level, named after the level (or the given name) made unique as the host does ("Level 1(1)"), with the empty "Title on Sheet" every view but a sheet has.</summary>
        internal static T Make<T>(T view, Document doc, ElementId typeId, Level level, string name, ViewType viewType) where T : View
        {
            name = level?.Name ?? name;
            var taken = new System.Collections.Generic.HashSet<string>(doc.Elements.Values.OfType<View>().Select(v => v.Name));
            var unique = name; for (int i = 1; taken.Contains(unique); i++) unique = name + "(" + i + ")";
            doc.AddElement(view, BuiltInCategory.OST_Views, unique);
            view.TypeIdValue = typeId ?? ElementId.InvalidElementId;
            view.LevelId = level?.Id ?? ElementId.InvalidElementId;
            view.Data["viewType"] = viewType.ToString(); view.Data["scale"] = "96";
            if (!(view is ViewSheet)) view.AddParameter("Title on Sheet", StorageType.String, "", BuiltInParameter.VIEW_DESCRIPTION);
            return view;
        }
        /// <summary>A copy of the view (with its own detailing for WithDetailing); a dependent copy names this view as its primary view.</summary>
        public ElementId Duplicate(ViewDuplicateOption duplicateOption)
        {
            var n = 1; var dep = duplicateOption == ViewDuplicateOption.AsDependent;
            while (Document.Elements.Values.OfType<View>().Any(v => v.Name == Name + (dep ? " - Dependent " : " Copy ") + n)) n++;
            var copy = Document.AddElement((View)System.Activator.CreateInstance(GetType(), true), Bic, Name + (dep ? " - Dependent " : " Copy ") + n);
            copy.Data = new System.Collections.Generic.Dictionary<string, string>(Data); copy.Data.Remove("primary");
            copy.LevelId = LevelId; copy.TypeIdValue = TypeIdValue; copy.Box = Box;
            foreach (var p in Params) copy.AddParameter(p.Definition.Name, p.StorageType, p.RawValue, p.BuiltIn);
            if (dep) copy.Data["primary"] = Id.ToString();
            if (duplicateOption == ViewDuplicateOption.WithDetailing)
                foreach (var e in Document.Elements.Values.Where(e => e.OwnerViewId == Id && !(e is Viewport)).ToList())
                    ElementTransformUtils.CopyElements(this, new[] { e.Id }, copy, null, null);
            return copy.Id;
        }
        public System.Collections.Generic.ICollection<ElementId> GetDependentViewIds() => Document.Elements.Values.OfType<View>().Where(v => v.GetPrimaryViewId() == Id).Select(v => v.Id).ToList();
        /// <summary>The crop box is the element's box.</summary>
        public BoundingBoxXYZ CropBox { get => Box ?? new BoundingBoxXYZ { Min = new XYZ(-50, -50, 0), Max = new XYZ(50, 50, 0) }; set { Document?.CheckModifiable(); Box = value; } }
        public ViewCropRegionShapeManager GetCropRegionShapeManager() => new ViewCropRegionShapeManager(this);
        public ViewDetailLevel DetailLevel { get => (ViewDetailLevel)System.Enum.Parse(typeof(ViewDetailLevel), Get("detailLevel") ?? "Coarse"); set => Set("detailLevel", value); }
        public ViewDiscipline Discipline { get => (ViewDiscipline)System.Enum.Parse(typeof(ViewDiscipline), Get("discipline") ?? "Coordination"); set => Set("discipline", value); }
        public DisplayStyle DisplayStyle { get => (DisplayStyle)System.Enum.Parse(typeof(DisplayStyle), Get("displayStyle") ?? "ShadingWithEdges"); set => Set("displayStyle", value); }
        /// <summary>Hidden categories, the work plane and workset visibility are kept as view values.</summary>
        public void SetCategoryHidden(ElementId categoryId, bool hide) => SetIds("hiddenCategories", GetIds("hiddenCategories").Where(i => i != categoryId).Concat(hide ? new[] { categoryId } : new ElementId[0]));
        public SketchPlane SketchPlane { get => Document?.GetElement(GetIds("sketchPlane").FirstOrDefault()) as SketchPlane; set => SetIds("sketchPlane", new[] { value.Id }); }
        public void ShowActiveWorkPlane() => Set("showWorkPlane", "true");
        public void SetWorksetVisibility(WorksetId worksetId, WorksetVisibility visible) => Set("workset-" + worksetId, visible);
        public ElementId ViewTemplateId { get => new ElementId((long)(Get("viewTemplate") == null ? -1 : GetDouble("viewTemplate"))); set => Set("viewTemplate", value); }
        /// <summary>Takes the template's scale.</summary>
        public void ApplyViewTemplateParameters(View viewTemplate) { if (viewTemplate.Get("scale") != null) Scale = viewTemplate.Scale; }
    }
}
