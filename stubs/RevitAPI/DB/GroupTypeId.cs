// Stand-in for the host API's GroupTypeId: the groups a parameter is shown under in the properties.
namespace Autodesk.Revit.DB
{
    public static class GroupTypeId
    {
        static ForgeTypeId G(string n) => new ForgeTypeId("autodesk.parameter.group:" + n + "-1.0.0");
        public static readonly ForgeTypeId Constraints = G("constraints"), Construction = G("construction"), Data = G("data"), Dimensions = G("dimensions"),
            Electrical = G("electrical"), ElectricalEngineering = G("electricalEngineering"), ElectricalLoads = G("electricalLoads"), General = G("general"),
            Graphics = G("graphics"), IdentityData = G("identityData"), Materials = G("materials"), Mechanical = G("mechanical"),
            MechanicalAirflow = G("mechanicalAirflow"), Phasing = G("phasing"), Plumbing = G("plumbing"), Text = G("text");
    }
}
