// Stand-in for the host API's RevisionCloud: a cloud drawn in a view for a revision ("revision": its id).
namespace Autodesk.Revit.DB
{
    public class RevisionCloud : Element
    {
        public ElementId RevisionId { get => new ElementId((long)GetDouble("revision")); set => Set("revision", value); }
    }
}
