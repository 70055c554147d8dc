/*
 * The add-in's start: adds the ribbon tab named by the ToolBarName setting (of the network settings file when
 * UseNetworkSettings is on) with a button for each command, creates the external events of the toolbox, DraftXL and
 * automation handlers, and registers the dockable toolbox pane once the host has a UIApplication to give it; then it
 * starts the task runner when a JalbeNix task list holds a task for this host's version.
 */
using Autodesk.Revit.ApplicationServices;
using Autodesk.Revit.UI;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace Revit.GARRILOR
{
    public partial class GARRILORRibbon : IExternalApplication
    {
        public ExternalEvent GettingAnEventFromRFCustomToolbox;
        public ExternalEvent OpenDraftXLEvent;
        public ExternalEvent StartJalbeNixEvent;
        internal RFCustomToolboxEventHandler ToolboxHandler;

        /// <summary>Each button: its ShowButton_ setting, panel, text, assembly (beside this one) and command class.</summary>
        private static readonly string[][] Buttons =
        {
            new[] { "ExportRVTNWC", "Export", "Model Export", "2027Bridge.dll", "Revit.GARRILOR.UpdateModelExport" },
            new[] { "RFAutomator", "Export", "RF Automator", "2027ParameterXfmr.dll", "Revit.GARRILOR.RunRFAutomator" },
            new[] { "RunCS", "Export", "Run C#", "2027AddIns.dll", "Revit.GARRILOR.CSRunner" },
            new[] { "QuickClash", "Coordination", "Display Clashes", "2027Bridge.dll", "Revit.GARRILOR.UpdateQuickClash" },
            new[] { "ElementTag", "Annotate", "Element Tagger", "2027Bridge.dll", "Revit.GARRILOR.UpdateElementTag" },
            new[] { "FreeMove", "Modify", "Free Move", "2027Bridge.dll", "Revit.GARRILOR.UpdateFreeMove" },
            new[] { "Circuiting", "Electrical", "Circuit Tag For Schedule", "2027Bridge.dll", "Revit.GARRILOR.UpdateCircuitTagForSchedule" },
            new[] { "Circuiting", "Electrical", "Fixture Circuit Tagger", "2027Bridge.dll", "Revit.GARRILOR.UpdateElecFixtureCktTagger" },
            new[] { "Circuiting", "Electrical", "Home Run Creator", "2027Bridge.dll", "Revit.GARRILOR.UpdateHomeRunCreator" },
            new[] { "Circuiting", "Electrical", "Include Circuits", "2027Bridge.dll", "Revit.GARRILOR.UpdateIncludeCircuitsInSelection" },
            new[] { "RayCastTools", "Modify", "Move Up", "2027Bridge.dll", "Revit.GARRILOR.UpdateRaytraceMoveUp" },
            new[] { "RayCastTools", "Modify", "Move Down", "2027Bridge.dll", "Revit.GARRILOR.UpdateRaytraceMoveDown" },
            new[] { "RayCastTools", "Modify", "Move To Closest Wall", "2027Bridge.dll", "Revit.GARRILOR.UpdateRaytraceMoveToClosestWall" },
            new[] { "OpenCADLink", "Links", "Open Selected Link", "2027Bridge.dll", "Revit.GARRILOR.UpdateOpenSelectedLink" },
            new[] { "OpenCADLink", "Links", "Reload CAD Link", "2027Bridge.dll", "Revit.GARRILOR.UpdateReloadCADLink" },
            new[] { "", "Project", "Refresh Keynotes", "2027Bridge.dll", "Revit.GARRILOR.UpdateOtherTool2" },
            new[] { "", "Project", "Revit Ini Values", "2027Bridge.dll", "Revit.GARRILOR.UpdateSetRevitIniValues" },
            new[] { "", "Project", "Family Load", "2027Bridge.dll", "Revit.GARRILOR.UpdateFamilyLoadForm" },
            new[] { "ProjectFolder", "Project", "Project Folder", "2027AddIns.dll", "Revit.GARRILOR.OpenProjectFolder" },
            new[] { "", "Mechanical", "ASHRAE Viewer", "2027Bridge.dll", "Revit.GARRILOR.UpdateAshraeViewer" },
            new[] { "ZoomSelection", "Modify", "Show Selection", "2027Bridge.dll", "Revit.GARRILOR.UpdateShowSelection" },
            new[] { "ProjectSetup", "Project", "Project Setup", "2027Bridge.dll", "Revit.GARRILOR.UpdateCreateViewsAndSheets" },
            new[] { "DraftXL", "Project", "DraftXL", "2027Bridge.dll", "Revit.GARRILOR.UpdateDXL" },
            new[] { "ParameterScheduler", "Parameters", "Parameter Scheduler", "2027Bridge.dll", "Revit.GARRILOR.UpdateFamilyParamScheduler" },
            new[] { "ParameterTransformer", "Parameters", "Parameter Transformer", "2027Bridge.dll", "Revit.GARRILOR.Updateparametermodifier" },
            new[] { "ParameterLinker", "Parameters", "Parameter Linker", "2027Bridge.dll", "Revit.GARRILOR.UpdatePLinker" },
            new[] { "3DSections", "3D Sections", "3D View", "2027Bridge.dll", "Revit.GARRILOR.UpdateCreate3DViews" },
            new[] { "3DSections", "3D Sections", "3D Level", "2027Bridge.dll", "Revit.GARRILOR.UpdateCreate3DViewsLevelOnly" },
            new[] { "3DSections", "3D Sections", "3D Box Cut Plane", "2027Bridge.dll", "Revit.GARRILOR.UpdateCreate3DViewsDrawBoxShowCutPlane" },
            new[] { "3DSections", "3D Sections", "3D Box", "2027Bridge.dll", "Revit.GARRILOR.UpdateCreate3DViewsDrawBox" },
            new[] { "3DSections", "3D Sections", "3D Selected", "2027Bridge.dll", "Revit.GARRILOR.UpdateCreate3DViewsSelectedItems" },
            new[] { "3DSections", "3D Sections", "3D Ceiling", "2027Bridge.dll", "Revit.GARRILOR.UpdateCreate3DViewsCeiling" },
            new[] { "", "Toolbox", "Toolbox", "2027Ribbon.dll", "Revit.GARRILOR.ToggleToolboxVisibility" },
            new[] { "", "Toolbox", "Documentation", "2027Ribbon.dll", "Revit.GARRILOR.DocumentationOpen" },
            new[] { "Licensing", "Settings", "Licensing", "2027Bridge.dll", "Revit.GARRILOR.Licensing" },
            new[] { "", "Settings", "Options", "2027Bridge.dll", "Revit.GARRILOR.RFOptions" },
            new[] { "GetUpdates", "Toolbox", "Get Updates", "2027Ribbon.dll", "Revit.GARRILOR.ManualUpdatesCheck" },
            new[] { "", "Export", "Create PDFs", "2027Ribbon.dll", "Revit.GARRILOR.CreatePDFsTool" },
            new[] { "ElementTag", "Annotate", "Mech Hex Tag", "2027Bridge.dll", "Revit.GARRILOR.UpdateMultiTagMechHex" },
            new[] { "ElementTag", "Annotate", "Mech Key Tag", "2027Bridge.dll", "Revit.GARRILOR.UpdateMultiTagMechKey" },
            new[] { "ElementTag", "Annotate", "Light Tag 2", "2027Bridge.dll", "Revit.GARRILOR.UpdateMultiTagLight2" },
            new[] { "ElementTag", "Annotate", "Light Tag 3", "2027Bridge.dll", "Revit.GARRILOR.UpdateMultiTagLight3" },
            new[] { "ElementTag", "Annotate", "Light Type Switch Tag", "2027Bridge.dll", "Revit.GARRILOR.UpdateMultiTagLightTypeSwitch" },
            new[] { "ElementTag", "Annotate", "Light Circuit Switch Tag", "2027Bridge.dll", "Revit.GARRILOR.UpdateMultiTagLightCktSwitch" },
            new[] { "ElementTag", "Annotate", "Light Type Tag", "2027Bridge.dll", "Revit.GARRILOR.UpdateMultiTagLightType" },
            new[] { "Circuiting", "Electrical", "Spare Rating Rename", "2027Bridge.dll", "Revit.GARRILOR.UpdateCktNameAndRating" },
            new[] { "", "Project", "CAD Line Weight File", "2027Bridge.dll", "Revit.GARRILOR.UpdateCADLineWeightFile" },
            new[] { "", "Toolbox", "Training Survey", "2027Bridge.dll", "Revit.GARRILOR.UpdateTrainingSurvey" },
            new[] { "RayCastTools", "Modify", "Ray Cast Element Creator", "2027Bridge.dll", "Revit.GARRILOR.UpdateRaytraceElementCreatorSub" },
        };

        public Result OnStartup(UIControlledApplication application)
        {
            Current = this;
            string iniPath = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) + @"\RFTools Files\RFSettings.ini";
            // As the Options window reads them: from the network settings file when the local file says to use it.
            if (FileRoutines.ReadValueFromIni("UseNetworkSettings", iniPath).ToLower() == "true") iniPath = FileRoutines.ReadValueFromIni("NetworkSettingsFilePath", iniPath);
            string tabName = FileRoutines.ReadValueFromIni("ToolBarName", iniPath);
            if (tabName == "") tabName = "RF Tools";
            application.CreateRibbonTab(tabName);

            string folder = Path.GetDirectoryName(typeof(GARRILORRibbon).Assembly.Location);
            var panels = new Dictionary<string, RibbonPanel>();
            foreach (string[] b in Buttons)
            {
                if (b[0] != "" && FileRoutines.ReadValueFromIni("ShowButton_" + b[0], iniPath).ToLower() == "false") continue;
                if (!panels.ContainsKey(b[1])) panels[b[1]] = application.CreateRibbonPanel(tabName, b[1]);
                panels[b[1]].AddItem(new PushButtonData(b[4], b[2], Path.Combine(folder, b[3]), b[4]));
            }

            ToolboxHandler = new RFCustomToolboxEventHandler();
            GettingAnEventFromRFCustomToolbox = ExternalEvent.Create(ToolboxHandler);
            OpenDraftXLEvent = ExternalEvent.Create(new OpenDraftXLHandler());
            StartJalbeNixEvent = ExternalEvent.Create(new StartJalbeNixHandler());

            // The toolbox page needs a UIApplication, which the host has once it is initialized.
            application.ControlledApplication.ApplicationInitialized += (sender, e) =>
            {
                // Tasks waiting for the unattended task runner (RF Automator writes them) are run once the host is up,
                // when one is for this host's version (a line's third tab-separated field).
                var taskList = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) + @"\RFTools Files\JalbeNix\JalbeNixTaskList.txt";
                if (File.Exists(taskList) && File.ReadAllLines(taskList).Select(l => l.Split('\t')).Any(f => f.Length > 2 && f[2] == ((Application)sender).VersionNumber)) StartJalbeNixEvent.Raise();
                try { RegisterToolbox(application, new UIApplication((Application)sender)); }
                catch (Exception ex)
                {
                    // WPF pages cannot be built where WPF does not run; the ribbon and the events work without the pane.
                    Console.WriteLine("Toolbox pane not registered: " + ex.Message);
                }
            };
            return Result.Succeeded;
        }

        private void RegisterToolbox(UIControlledApplication application, UIApplication uiapp)
        {
            var page = new Ribbon.RFCustomToolbox(this, uiapp, "", ToolboxHandler);
            application.RegisterDockablePane(new DockablePaneId(page.Guid), "RF Toolbox", new Ribbon.DockablePaneProviderCreator(page));
        }

        public Result OnShutdown(UIControlledApplication application) => Result.Succeeded;
    }
}
