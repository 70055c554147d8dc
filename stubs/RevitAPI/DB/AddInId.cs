// Stand-in for the host API's AddInId: the id of an add-in.
namespace Autodesk.Revit.DB
{
    public class AddInId
    {
        public AddInId(System.Guid val) { Guid = val; }
        public System.Guid Guid { get; }
        public System.Guid GetGUID() => Guid;
    }
}
