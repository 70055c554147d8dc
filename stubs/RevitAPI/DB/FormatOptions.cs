// Stand-in for the host API's FormatOptions: the display unit of one kind of value.
namespace Autodesk.Revit.DB
{
    public class FormatOptions
    {
        readonly ForgeTypeId unit;
        public FormatOptions(ForgeTypeId unitTypeId) { unit = unitTypeId; }
        public ForgeTypeId GetUnitTypeId() => unit;
    }
}
