// Stand-in for the host API's ViewSheet: a sheet (number, current revision and sheet collection are model-file values).
namespace Autodesk.Revit.DB
{
    public class ViewSheet : View
    {
        public string SheetNumber { get => Get("number") ?? ""; set => Set("number", value); }
        public ElementId SheetCollectionId => new ElementId((long)(Get("collection") == null ? -1 : GetDouble("collection")));
        public ElementId GetCurrentRevision() => new ElementId((long)(Get("revision") == null ? -1 : GetDouble("revision")));
    }
}
