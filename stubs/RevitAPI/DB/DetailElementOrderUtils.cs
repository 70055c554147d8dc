// Stand-in for the host API's DetailElementOrderUtils: the drawing order of detail elements ("order": back).
namespace Autodesk.Revit.DB
{
    public static class DetailElementOrderUtils
    {
        public static void SendToBack(Document document, View view, ElementId detailElementId) => document.GetElement(detailElementId)?.Set("order", "back");
    }
}
