// Stand-in for the host API's Units: the project's display units; the length unit is the model file's
// <extra lengthUnit="millimeters"/> (feet when not given).
namespace Autodesk.Revit.DB
{
    public class Units
    {
        internal string LengthUnit;
        public FormatOptions GetFormatOptions(ForgeTypeId specTypeId) =>
            new FormatOptions(specTypeId == SpecTypeId.Length && LengthUnit != null ? new ForgeTypeId("autodesk.unit.unit:" + LengthUnit + "-1.0.0") : UnitTypeId.Feet);
    }
}
