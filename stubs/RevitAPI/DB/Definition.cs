// Stand-in for the host API's Definition: a parameter's name, data type and group.
namespace Autodesk.Revit.DB
{
    public class Definition
    {
        internal Definition(string name) { Name = name; }
        public string Name { get; }
        internal ForgeTypeId Spec, Group;
        internal StorageType Storage = StorageType.String;
        public ForgeTypeId GetDataType() => Spec != null && !Spec.Empty() ? Spec : Storage == StorageType.Integer ? SpecTypeId.Int.Integer : Storage == StorageType.Double ? SpecTypeId.Number : Storage == StorageType.ElementId ? new ForgeTypeId() : SpecTypeId.String.Text;
        public ForgeTypeId GetGroupTypeId() => Group ?? new ForgeTypeId();
    }
}
