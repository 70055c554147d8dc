// Stand-in for the host API's UpdaterId: an add-in's id and the updater's own guid.
namespace Autodesk.Revit.DB
{
    public class UpdaterId
    {
        public UpdaterId(AddInId addInId, System.Guid guid) { AddInId = addInId; Guid = guid; }
        public AddInId AddInId { get; }
        public System.Guid Guid { get; }
        public System.Guid GetGUID() => Guid;
        public override bool Equals(object obj) => obj is UpdaterId u && u.Guid == Guid && u.AddInId?.Guid == AddInId?.Guid;
        public override int GetHashCode() => Guid.GetHashCode();
    }
}
