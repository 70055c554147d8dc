// Stand-in for the host API's PlanViewRange: a plan's view range: every plane on the view's level, at offsets the model file may give ("rangeTop", "rangeCut", "rangeBottom"; 7.5, 4 and 0 feet).
namespace Autodesk.Revit.DB
{
    public class PlanViewRange
    {
        readonly View view;
        internal PlanViewRange(View view) { this.view = view; }
        public ElementId GetLevelId(PlanViewPlane plane) => view.LevelId;
        public double GetOffset(PlanViewPlane plane) => plane == PlanViewPlane.TopClipPlane ? (view.Get("rangeTop") == null ? 7.5 : view.GetDouble("rangeTop"))
            : plane == PlanViewPlane.CutPlane ? (view.Get("rangeCut") == null ? 4 : view.GetDouble("rangeCut")) : view.GetDouble("rangeBottom");
    }
}
