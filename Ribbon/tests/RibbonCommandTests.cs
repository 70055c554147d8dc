using System.Collections.Generic;
using System.IO;
using Autodesk.Revit.DB;
using Revit.GARRILOR;
using Xunit;

namespace Ribbon.Tests
{
    public class RibbonCommandTests
    {
        [Fact]
        public void ToolboxButtonSaysWhenThePaneIsNotThere()
        {
            // The pane's page is WPF, so it is not registered here: the command tells the user to restart.
            var output = Host.Run(Host.Model(""), "Toolbox");
            Assert.Contains("[Unable To Load] Error accessing toolbox.", output);
            Assert.Contains("Toolbox: Succeeded", output);
        }

        [Fact]
        public void DocumentationOpensTheDocumentationPageThroughExplorer()
        {
            var opened = Host.Opened(() => Host.Run(Host.Model(""), "Documentation"));
            Assert.Contains("explorer.exe opens: https://www.toolsdocs.example/Revit_To_Excel_and_Shared_Parameters_Tools_Documentation.html", opened);
        }

        [Fact]
        public void GetUpdatesWritesTheEmbeddedUpdaterAndStartsIt()
        {
            // The ribbon sits outside C:, so the updater goes to the temp folder first.
            var updater = Path.GetTempPath() + "2027RFToolsWebUpdtr.exe";
            File.Delete(updater);
            var output = Host.Run(Host.Model(""), "Get Updates");
            Assert.Equal(File.ReadAllBytes(Path.Combine(Path.GetDirectoryName(typeof(Host).Assembly.Location), "2027RFToolsWebUpdtr.exe")), File.ReadAllBytes(updater));
            Assert.DoesNotContain("Error loading updater", output);
        }

        [Fact]
        public void TheToolboxGetUpdatesToolRunsTheRibbonsUpdatesCheck()
        {
            var updater = Path.GetTempPath() + "2027RFToolsWebUpdtr.exe";
            File.Delete(updater);
            Host.Click(Host.Model(""), new ButtonDefinition { EventType = "RFTool", Path = "GetUpdates" });
            Assert.Equal(File.ReadAllBytes(Path.Combine(Path.GetDirectoryName(typeof(Host).Assembly.Location), "2027RFToolsWebUpdtr.exe")), File.ReadAllBytes(updater));
        }

        [Fact]
        public void PrintAndExportViewsWritesACombinedAndASingleViewPDF()
        {
            var folder = Path.GetDirectoryName(Host.Temp("x")) + "/PDFs/";
            var model = Host.Model("<element id=\"21\" class=\"ViewSheet\" category=\"OST_Sheets\" name=\"First Floor\" number=\"A101\" />" +
                "<element id=\"22\" class=\"ViewSheet\" category=\"OST_Sheets\" name=\"Second Floor\" number=\"A102\" />");
            var tasks = new List<ExportTask>
            {
                new ExportTask { ViewIDList = new List<ElementId> { new ElementId(21), new ElementId(22) }, FolderName = folder, ReceivedPDFExportOptions = new PDFExportOptions { Combine = true, FileName = "Tower" } },
                new ExportTask { ViewIDList = new List<ElementId> { new ElementId(22) }, FolderName = folder, ReceivedPDFExportOptions = new PDFExportOptions { FileName = "A102 - Second Floor" } },
            };
            // What the CreatePDFs window's Export button hands to the ribbon.
            Host.Window(model, app => GARRILORRibbon.Current.PrintAndExportViews(app, tasks, false, folder));
            Assert.Contains("First Floor, Second Floor", File.ReadAllText(folder + "Tower.pdf"));
            Assert.Contains("% Second Floor", File.ReadAllText(folder + "A102 - Second Floor.pdf"));
        }

        /// <summary>A Documents folder whose task list is as RF Automator leaves it: a header and a task line (model, its
        /// path, host version, GUIDs, tool "Open", ... flags) for the host version given.</summary>
        static string TaskList(string version, out string tasks)
        {
            var documents = Path.GetDirectoryName(Host.Temp("x"));
            tasks = Path.Combine(documents, "RFTools Files", "JalbeNix", "JalbeNixTaskList.txt");
            Directory.CreateDirectory(Path.GetDirectoryName(tasks));
            File.WriteAllLines(tasks, new[] { "ModelName\tCentralPath", string.Join("\t", "Tower", Host.Model(""), version, "", "", "Open", "", "", "", "me", "0", "", "0", "0", "", "") }, System.Text.Encoding.Unicode);
            return documents;
        }

        [Fact]
        public void ATaskListWaitingAtStartUpIsRunByTheTaskRunner()
        {
            var documents = TaskList("2027", out var tasks);
            Host.Start(documents, Host.Model(""));
            Assert.Contains("COMPLETED TASK]\tTower", File.ReadAllText(Directory.GetFiles(Path.Combine(documents, "RFTools Files", "JalbeNix", "Logs"))[0]));
            Assert.Equal(new[] { "ModelName\tCentralPath" }, File.ReadAllLines(tasks));
        }

        [Fact]
        public void ATaskListOfAnotherVersionOnlyLeavesTheHostRunning()
        {
            // As a run leaves it for the 2026 host: this host must not start the task runner, which would end it.
            var documents = TaskList("2026", out _);
            Assert.EndsWith("Show Selection: Succeeded\nExit code: 0", Host.Start(documents, Host.Model(""), "\"Show Selection\"").Replace("\r", ""));
        }

        [Fact]
        public void TheNetworkSettingsFileSetsTheRibbonWhenSwitchedOn()
        {
            var network = Host.Temp("RFSettings.ini", "[ShowButton_DraftXL]=False\r\n[ToolBarName]=Net Tools\r\n");
            var documents = Path.GetDirectoryName(Host.Temp("x"));
            Directory.CreateDirectory(Path.Combine(documents, "RFTools Files"));
            File.WriteAllText(Path.Combine(documents, "RFTools Files", "RFSettings.ini"), "[UseNetworkSettings]=True\r\n[NetworkSettingsFilePath]=" + network + "\r\n");
            var ribbon = Host.Start(documents, Host.Model(""));
            Assert.Contains("Tab: Net Tools", ribbon);
            Assert.DoesNotContain("DraftXL", ribbon);
        }

        [Fact]
        public void ProjectFolderButtonRunsWhatTheExternalToolsEntryRuns()
        {
            var model = Host.Model("");
            File.WriteAllText(model, File.ReadAllText(model).Replace("<model ", $"<model path=\"{Path.GetDirectoryName(model)}/Tower.rvt\" "));
            var tool = Host.Run(model, "Open Project Folder");
            var outcome = tool.Substring(tool.IndexOf("Open Project Folder: ") + 5).Split('\n')[0];
            Assert.Contains(outcome, Host.Run(model, "Project Folder"));
        }
    }
}
