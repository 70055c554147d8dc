using System;
using System.Collections;
using System.Globalization;
using System.Resources;
using System.IO;
using System.Linq;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Mechanical;
using Autodesk.Revit.UI;
using Revit.GARRILOR;
using Xunit;

namespace Ribbon.Tests
{
    /// <summary>A library that the toolbox's executedll action loads (this assembly).</summary>
    public class SampleTool
    {
        public void Greet(string text, UIApplication app) => Console.WriteLine(text + " from " + app.ActiveUIDocument.Document.Title);
    }

    /// <summary>The user draws a duct after the toolbox started duct drawing.</summary>
    class UserDrawsADuct : IExternalEventHandler
    {
        public void Execute(UIApplication app)
        {
            var doc = app.ActiveUIDocument.Document;
            using (var t = new Transaction(doc, "Duct")) { t.Start(); Duct.Create(doc, new ElementId(31), new ElementId(32), new ElementId(10), XYZ.Zero, new XYZ(10, 0, 0)); t.Commit(); }
        }
        public string GetName() => "User";
    }

    public class ToolboxTests
    {
        const string Systems = "<element id=\"30\" class=\"Mechanical.MechanicalSystemType\" category=\"OST_DuctSystem\" name=\"Return Air\" />" +
            "<element id=\"31\" class=\"Mechanical.MechanicalSystemType\" category=\"OST_DuctSystem\" name=\"Supply Air\" classification=\"SupplyAir\" />" +
            "<element id=\"32\" class=\"ElementType\" category=\"OST_DuctCurves\" name=\"Radius Elbows\" familyName=\"Rectangular Duct\" />" +
            "<element id=\"33\" class=\"Plumbing.PipingSystemType\" category=\"OST_PipingSystem\" name=\"Domestic Cold Water\" />" +
            "<element id=\"34\" class=\"ElementType\" category=\"OST_PipeCurves\" name=\"Standard\" familyName=\"Pipe Types\" />" +
            "<element id=\"35\" class=\"ElementType\" category=\"OST_Conduit\" name=\"EMT\" familyName=\"Conduit with Fittings\" />" +
            "<element id=\"36\" class=\"ElementType\" category=\"OST_CableTray\" name=\"Ladder\" familyName=\"Cable Tray with Fittings\" />";

        static ButtonDefinition System(string category, string family, string type) => new ButtonDefinition { EventType = "MEPSystemType", Path = "[System]" + category,
            SystemFamilyName = family, FamilyTypeName = type, SystemType = "return air", SystemOffset = "9", SystemWidth = "24", SystemHeight = "12", SystemDiameter = "6" };

        [Theory]
        [InlineData("Duct", "Rectangular Duct", "radius elbows", "Mechanical.Duct", "RBS_CURVE_WIDTH_PARAM\">2<")]
        [InlineData("Pipe", "Pipe Types", "Standard", "Plumbing.Pipe", "RBS_PIPE_DIAMETER_PARAM\">0.5<")]
        [InlineData("Conduit", "Conduit with Fittings", "EMT", "Electrical.Conduit", "RBS_CONDUIT_DIAMETER_PARAM\">0.5<")]
        [InlineData("Cable Tray", "Cable Tray with Fittings", "Ladder", "Electrical.CableTray", "RBS_CABLETRAY_HEIGHT_PARAM\">1<")]
        public void MEPSystemTypeDrawsAHiddenRunOfTheTypeAndStartsDrawing(string category, string family, string type, string cls, string size)
        {
            var model = Host.Model(Systems);
            var output = Host.Click(model, System(category, family, type));
            Assert.Contains($"added 37 {cls} '{type.Replace("radius", "Radius").Replace("elbows", "Elbows")}'", output);
            Assert.Contains("Posted command: ID_CreateSimilar", output);
            var saved = File.ReadAllText(model);
            Assert.Contains("hidden=\"37\"", saved);
            Assert.Contains(size, saved);
            Assert.Contains("<curve start=\"-1000,-1000,19\" end=\"-997,-1000,19\"", saved);
        }

        [Fact]
        public void TheCleanupUpdaterDeletesTheTemporaryDuctOnTheNextChange()
        {
            var output = Host.Click(Host.Model(Systems), System("Duct", "Rectangular Duct", "Radius Elbows"), new UserDrawsADuct());
            Assert.Contains("added 38 Mechanical.Duct", output);
            Assert.DoesNotContain("added 37", output);
        }

        [Fact]
        public void LoadFamilyTypeLoadsTheFamilyMakesTheTypeDefaultAndPostsItsPlacement()
        {
            var family = Host.Temp("Receptacle.rfa", "<model family=\"true\"><element id=\"1\" class=\"FamilySymbol\" category=\"OST_ElectricalFixtures\" name=\"Duplex\" />" +
                "<element id=\"2\" class=\"FamilySymbol\" category=\"OST_ElectricalFixtures\" name=\"Quad\" /></model>");
            var model = Host.Model("");
            var output = Host.Click(model, new ButtonDefinition { EventType = "LoadFamilyType", Path = family, FamilyTypeName = "Quad" });
            Assert.Contains("added 21 Family 'Receptacle'", output);
            Assert.Contains("added 23 FamilySymbol 'Quad'", output);
            Assert.Contains("Posted command: ID_37061", output);
            Assert.Contains("<defaultType category=\"-2001060\" type=\"23\" />", File.ReadAllText(model));
        }

        [Fact]
        public void LoadFamilyTypeOfADetailItemPromptsForPlacementAtThePicks()
        {
            var family = Host.Temp("Break Line.rfa", "<model family=\"true\"><element id=\"1\" class=\"FamilySymbol\" category=\"OST_DetailComponents\" name=\"Standard\" /></model>");
            var output = Host.Click(Host.Model("<pick type=\"point\" xyz=\"1,2,0\" /><pick type=\"point\" xyz=\"3,4,0\" />"), new ButtonDefinition { EventType = "loadfamilytype", Path = family, FamilyTypeName = "Standard" });
            Assert.Equal(2, output.Split('\n').Count(l => l.Contains("FamilyInstance 'Standard'")));
        }

        [Fact]
        public void InsertGroupCopiesTheGroupTypeKeepingTheModelsOwnTypesAndPlacesItAtThePickedPoint()
        {
            var source = Host.Temp("Cores.rvt", "<model><element id=\"5\" class=\"GroupType\" name=\"Toilet Core\" attached=\"6\" /><element id=\"6\" class=\"GroupType\" name=\"Toilet Core Tags\" /></model>");
            var model = Host.Model("<element id=\"21\" class=\"GroupType\" name=\"Toilet Core Tags\" /><pick type=\"point\" xyz=\"5,5,0\" />");
            var output = Host.Click(model, new ButtonDefinition { EventType = "InsertGroup", Path = source, FamilyTypeName = "Toilet Core" });
            Assert.Contains("added 22 GroupType 'Toilet Core'", output);
            Assert.Contains("added 23 Group 'Toilet Core'", output);
            // MyCopyHandler keeps the model's own type of the same name.
            Assert.DoesNotContain("GroupType 'Toilet Core Tags'", output);
            Assert.Contains("<point xyz=\"5,5,0\"", File.ReadAllText(model));
        }

        [Fact]
        public void InsertGroupClosesTheSourceModelItOpenedAndTakesEscapeAtThePickAsACancel()
        {
            var source = Host.Temp("Cores.rvt", "<model><element id=\"5\" class=\"GroupType\" name=\"Toilet Core\" /></model>");
            // No pick answer: the user presses Escape.
            var output = Host.Click(Host.Model(""), new ButtonDefinition { EventType = "InsertGroup", Path = source, FamilyTypeName = "Toilet Core" }, new OpenModels());
            Assert.Contains("Open models: 1", output);
            Assert.Contains("[User Cancelled] User cancelled.", output);
            Assert.DoesNotContain("Could not place group", output);
        }

        /// <summary>Tells how many models are open.</summary>
        class OpenModels : IExternalEventHandler
        {
            public void Execute(UIApplication app) => Console.WriteLine("Open models: " + app.Application.Documents.Size);
            public string GetName() => "Models";
        }

        [Fact]
        public void ApplyTempViewTemplateTogglesTheTemplateOnTheActiveView()
        {
            var model = Host.Model("<element id=\"21\" class=\"ViewPlan\" category=\"OST_Views\" name=\"Electrical Plan\" template=\"true\" />");
            var button = new ButtonDefinition { EventType = "ApplyTempViewTemplate", Path = "electrical plan" };
            Host.Click(model, button);
            Assert.Contains("tempTemplate=\"21\"", File.ReadAllText(model));
            Host.Click(model, button);
            Assert.DoesNotContain("tempTemplate", File.ReadAllText(model));
            Assert.Contains("[Revit] Cannot find View Template: Lighting", Host.Click(model, new ButtonDefinition { EventType = "ApplyTempViewTemplate", Path = "Lighting" }));
        }

        [Fact]
        public void LinkHandsAPathThatIsNoAddressToExplorer()
        {
            // The toolbox gives a link's path as written, converted from its system variables: an absolute path is then an
            // address (file:///...), which goes to the shell's opener (see README); text that is no address goes to explorer.
            var opened = Host.Opened(() => Host.Click(Host.Model(""), new ButtonDefinition { EventType = "Link", Path = "Projects" }));
            Assert.Equal("explorer.exe opens: Projects", opened.Trim());
        }

        [Fact]
        public void ExecuteDLLCallsTheNamedMethodOfTheLibrary()
        {
            var output = Host.Click(Host.Model(""), new ButtonDefinition { EventType = "ExecuteDLL", Path = typeof(SampleTool).Assembly.Location, DLLClassName = "Ribbon.Tests.SampleTool",
                DLLFunctionName = "Greet", DLLIncludeArgumentString = true, DLLArgumentString = "Hello", DLLIncludeArgumentUIApplication = true });
            Assert.Contains("Hello from Test", output);
        }

        [Fact]
        public void RunCSCodeCompilesAndRunsTheFile()
        {
            var code = Host.Temp("Hello.cs", "using Autodesk.Revit.UI; public class RFToolsAutomation { public string Execute(string s, UIApplication app) { System.Console.WriteLine(\"C# says hello to \" + app.ActiveUIDocument.Document.Title); return s; } }");
            Assert.Contains("C# says hello to Test", Host.Click(Host.Model(""), new ButtonDefinition { EventType = "RunCSCode", Path = code }));
        }

        [Fact]
        public void RFToolOfTheExampleToolboxRunsTheAddInsToolWithTheProcessMarker()
        {
            // The example toolbox as the first run writes it from 2027Ribbon.g, and its button read as the toolbox reads it.
            var set = new ResourceManager("2027Ribbon.g", typeof(GARRILORRibbon).Assembly).GetResourceSet(CultureInfo.InvariantCulture, true, true);
            var entry = set.Cast<DictionaryEntry>().Single(e => (string)e.Key == "resources/exampletoolbox/example/tools/show%20selection/buttonsettings.txt");
            var file = Host.Temp("ButtonSettings.txt");
            using (var f = File.Create(file)) ((Stream)entry.Value).CopyTo(f);
            var item = FileRoutines.GetToolboxEditItemFromIni<ToolboxEditItem>(file);
            Assert.Equal("Show\nSelection", item.Label);
            var output = Host.Click(Host.Model("<element id=\"21\" class=\"Wall\" category=\"OST_Walls\" name=\"Wall A\" level=\"10\" selected=\"true\" />"),
                new ButtonDefinition { ItemType = item.ItemType, EventType = item.EventType, Path = item.Path });
            Assert.Contains("Showing elements: Wall A [21]", output);
        }
    }
}
