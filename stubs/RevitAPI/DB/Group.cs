// Stand-in for the host API's Group: a placed group.
namespace Autodesk.Revit.DB
{
    public class Group : Element
    {
        public GroupType GroupType => Document?.GetElement(GetTypeId()) as GroupType;
        public void ShowAllAttachedDetailGroups(View view) => Set("detailsShownIn", view.Id);
    }
}
