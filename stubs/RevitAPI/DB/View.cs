// Stand-in for the host API's View: a view of the model (its scale and whether it is a template are file values).
using System.Linq;
namespace Autodesk.Revit.DB
{
    public class View : Element
    {
        public int Scale { get => (int)GetDouble("scale"); set => Set("scale", value); }
        public bool IsTemplate => Get("template") == "true";
        public string ViewName => Name;
        public ViewType ViewType => this is ViewSheet ? ViewType.DrawingSheet : this is ViewSchedule ? ViewType.Schedule : (ViewType)System.Enum.Parse(typeof(ViewType), Get("viewType") ?? "FloorPlan");
        public bool CanBePrinted => !IsTemplate && Get("printable") != "false";
        public Level GenLevel => Document?.GetElement(LevelId) as Level;
        /// <summary>Hidden elements are a model-file value ("hidden": ids).</summary>
        public void HideElements(System.Collections.Generic.ICollection<ElementId> elementIdSet) => Set("hidden", string.Join(",", new[] { Get("hidden") }.Concat(elementIdSet.Select(i => i.ToString())).Where(x => !string.IsNullOrEmpty(x))));
        public bool CanUseTemporaryVisibilityModes() => !IsTemplate && !(this is ViewSheet) && !(this is ViewSchedule);
        /// <summary>The template of the temporary view properties is a model-file value ("tempTemplate").</summary>
        public bool IsInTemporaryViewMode(TemporaryViewMode mode) => Get("tempTemplate") != null;
        public void EnableTemporaryViewPropertiesMode(ElementId viewTemplateId) => Set("tempTemplate", viewTemplateId);
        public bool DisableTemporaryViewMode(TemporaryViewMode mode) { Document?.CheckModifiable(); return Data.Remove("tempTemplate"); }
    }
}
