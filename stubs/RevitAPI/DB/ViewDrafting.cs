// Stand-in for the host API's ViewDrafting: a drafting view.
namespace Autodesk.Revit.DB
{
    public class ViewDrafting : View
    {
        public static ViewDrafting Create(Document document, ElementId viewFamilyTypeId) => View.Make(new ViewDrafting(), document, viewFamilyTypeId, null, "Drafting 1", ViewType.DraftingView);
    }
}
