// Stand-in for the host API's PanelScheduleView: a panel schedule view.
namespace Autodesk.Revit.DB.Electrical
{
    public class PanelScheduleView : View
    {
        protected internal PanelScheduleView() { }
        /// <summary>The schedule's panel and whether it is a template are model-file values ("panel", "template").</summary>
        public ElementId GetPanel() => new ElementId((long)(Get("panel") == null ? -1 : GetDouble("panel")));
        public bool IsPanelScheduleTemplate() => IsTemplate;
    }
}
