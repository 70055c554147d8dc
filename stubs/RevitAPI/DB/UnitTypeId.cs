// Stand-in for the host API's UnitTypeId: display units the code names, as ForgeTypeIds.
namespace Autodesk.Revit.DB
{
    public static class UnitTypeId
    {
        static ForgeTypeId U(string n) => new ForgeTypeId("autodesk.unit.unit:" + n + "-1.0.0");
        public static readonly ForgeTypeId General = U("general"), Feet = U("feet"), Inches = U("inches"), FractionalInches = U("fractionalInches"),
            FeetFractionalInches = U("feetFractionalInches"), Millimeters = U("millimeters"), Centimeters = U("centimeters"), Decimeters = U("decimeters"),
            Meters = U("meters"), MetersCentimeters = U("metersCentimeters"), CubicFeetPerMinute = U("cubicFeetPerMinute");
    }
}
