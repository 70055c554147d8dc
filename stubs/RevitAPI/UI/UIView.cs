// Stand-in for the host API's UIView: a view open in a window (zooming has nothing to show here).
namespace Autodesk.Revit.UI
{
    public class UIView
    {
        internal UIView(DB.ElementId viewId) { ViewId = viewId; }
        public DB.ElementId ViewId { get; }
        public void ZoomToFit() { }
    }
}
