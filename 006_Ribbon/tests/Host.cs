using System;
using System.IO;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using Revit.GARRILOR;

namespace Ribbon.Tests
{
    /// <summary>What a toolbox click does: hands the button to the toolbox handler and raises the ribbon's event
    /// (an External Tools entry of the test manifest, so that the host runs it as a command).</summary>
    public class ToolboxClick : IExternalCommand
    {
        internal static ButtonDefinition Button;
        public Result Execute(ExternalCommandData revit, ref string message, ElementSet elements)
        {
            GARRILORRibbon.Current.ToolboxHandler.ReceivedRFCustomToolboxEventData = Button;
            GARRILORRibbon.Current.GettingAnEventFromRFCustomToolbox.Raise();
            return Result.Succeeded;
        }
    }

    static class Host
    {
        static readonly string Out = Path.GetDirectoryName(typeof(Host).Assembly.Location);

        public static string Temp(string name, string text = null)
        {
            var file = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName(), name);
            Directory.CreateDirectory(Path.GetDirectoryName(file));
            if (text != null) File.WriteAllText(file, text);
            return file;
        }

        /// <summary>A model with a level and its plan view (active), plus the elements given.</summary>
        public static string Model(string elements) => Temp("model.xml", "<model title=\"Test\" activeView=\"20\">" +
            "<element id=\"10\" class=\"Level\" category=\"OST_Levels\" name=\"Level 1\" elevation=\"10\" />" +
            "<element id=\"20\" class=\"ViewPlan\" category=\"OST_Views\" name=\"Level 1 Plan\" level=\"10\" />" + elements + "</model>");

        public static string Run(string model, string button)
        {
            var manifest = Path.Combine(Out, "Ribbon.Tests.addin");
            File.WriteAllText(manifest, File.ReadAllText(Path.Combine(Out, "LorvoVex2027.addin")).Replace("</RevitAddIns>",
                "<AddIn Type=\"Command\"><Text>Toolbox Click</Text><Assembly>Ribbon.Tests.dll</Assembly><FullClassName>Ribbon.Tests.ToolboxClick</FullClassName></AddIn></RevitAddIns>"));
            var writer = new StringWriter();
            var previous = Console.Out;
            Console.SetOut(writer);
            try { RevitHost.Program.AutoClose = true; RevitHost.Program.Run(model, button, manifest); }
            finally { Console.SetOut(previous); }
            return writer.ToString();
        }

        public static string Click(string model, ButtonDefinition button)
        {
            ToolboxClick.Button = button;
            return Run(model, "Toolbox Click");
        }
    }
}
