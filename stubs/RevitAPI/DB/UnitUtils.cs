// Stand-in for the host API's UnitUtils: converts between internal units (feet, cubic feet per second) and display units.
using System.Collections.Generic;
namespace Autodesk.Revit.DB
{
    public static class UnitUtils
    {
        static readonly Dictionary<ForgeTypeId, double> PerInternal = new Dictionary<ForgeTypeId, double>
        {
            [UnitTypeId.Inches] = 12, [UnitTypeId.FractionalInches] = 12, [UnitTypeId.Millimeters] = 304.8, [UnitTypeId.Centimeters] = 30.48,
            [UnitTypeId.Decimeters] = 3.048, [UnitTypeId.Meters] = 0.3048, [UnitTypeId.MetersCentimeters] = 0.3048, [UnitTypeId.CubicFeetPerMinute] = 60,
        };
        static double Factor(ForgeTypeId unit) => unit != null && PerInternal.TryGetValue(unit, out var f) ? f : 1;
        public static double ConvertFromInternalUnits(double value, ForgeTypeId unitTypeId) => value * Factor(unitTypeId);
        public static double ConvertToInternalUnits(double value, ForgeTypeId unitTypeId) => value / Factor(unitTypeId);
    }
}
