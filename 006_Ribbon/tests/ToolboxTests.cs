using System.IO;
using Revit.GARRILOR;
using Xunit;

namespace Ribbon.Tests
{
    public class ToolboxTests
    {
        [Fact]
        public void MEPSystemTypeDrawsAHiddenDuctOfTheTypeAndStartsDuctDrawing()
        {
            var model = Host.Model("<element id=\"30\" class=\"Mechanical.MechanicalSystemType\" category=\"OST_DuctSystem\" name=\"Return Air\" />" +
                "<element id=\"31\" class=\"Mechanical.MechanicalSystemType\" category=\"OST_DuctSystem\" name=\"Supply Air\" classification=\"SupplyAir\" />" +
                "<element id=\"32\" class=\"ElementType\" category=\"OST_DuctCurves\" name=\"Radius Elbows\" familyName=\"Rectangular Duct\" />");
            var output = Host.Click(model, new ButtonDefinition { EventType = "MEPSystemType", Path = "[System]Duct", SystemFamilyName = "Rectangular Duct",
                FamilyTypeName = "radius elbows", SystemType = "Return Air", SystemOffset = "9", SystemWidth = "24", SystemHeight = "12", SystemDiameter = "" });
            Assert.Contains("added 33 Mechanical.Duct 'Radius Elbows'", output);
            Assert.Contains("Posted command: ID_ActivateDuctLock", output);
            var saved = File.ReadAllText(model);
            Assert.Contains("hidden=\"33\"", saved);
            Assert.Contains("<param name=\"RBS_DUCT_SYSTEM_TYPE_PARAM\" storage=\"ElementId\" bip=\"RBS_DUCT_SYSTEM_TYPE_PARAM\">30</param>", saved);
            Assert.Contains("<curve start=\"-1000,-1000,19\"", saved);
        }
    }
}
