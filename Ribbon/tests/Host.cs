using System;
using System.Diagnostics;
using System.IO;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using Revit.GARRILOR;

// The host keeps one session at a time (its console, raised events and started ribbon): the tests run in turn.
[assembly: Xunit.CollectionBehavior(DisableTestParallelization = true)]

namespace Ribbon.Tests
{
    /// <summary>What a WPF window of the ribbon does on a click (an External Tools entry of the test manifest, so that
    /// the host runs it as a command, then the events it raised).</summary>
    public class WindowClick : IExternalCommand
    {
        internal static Action<UIApplication> Does;
        public Result Execute(ExternalCommandData revit, ref string message, ElementSet elements)
        {
            Does(revit.Application);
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
                "<AddIn Type=\"Command\"><Text>Window Click</Text><Assembly>Ribbon.Tests.dll</Assembly><FullClassName>Ribbon.Tests.WindowClick</FullClassName></AddIn></RevitAddIns>"));
            var writer = new StringWriter();
            var previous = Console.Out;
            Console.SetOut(writer);
            try { RevitHost.Program.AutoClose = true; RevitHost.Program.Run(model, button, manifest); }
            finally { Console.SetOut(previous); }
            return writer.ToString();
        }

        public static string Window(string model, Action<UIApplication> does)
        {
            WindowClick.Does = does;
            return Run(model, "Window Click");
        }

        /// <summary>A toolbox button's click: the button goes to the toolbox handler and the ribbon's event is raised;
        /// then, if given, what the user does next (an event raised after it).</summary>
        public static string Click(string model, ButtonDefinition button, IExternalEventHandler then = null) => Window(model, app =>
        {
            // As the click: the licence check first (3 stops it).
            if (Mac2.get_status((int.Parse(app.Application.VersionNumber) - 2000).ToString(), false) == 3) return;
            GARRILORRibbon.Current.ToolboxHandler.ReceivedRFCustomToolboxEventData = button;
            GARRILORRibbon.Current.GettingAnEventFromRFCustomToolbox.Raise();
            if (then != null) ExternalEvent.Create(then).Raise();
        });

        /// <summary>Starts the host as a user would, in a process of its own with the Documents folder given (the task
        /// runner ends the process it runs in); gives what it printed and its exit code.</summary>
        public static string Start(string documents, string model, string button = "")
        {
            var start = new ProcessStartInfo("mono", $"RevitHost.exe \"{model}\" {button}") { WorkingDirectory = Out, UseShellExecute = false, RedirectStandardOutput = true };
            start.EnvironmentVariables["HOME"] = documents;
            start.EnvironmentVariables["RFHOST_AUTOCLOSE"] = "1";
            using (var host = Process.Start(start))
            {
                var output = host.StandardOutput.ReadToEnd();
                host.WaitForExit();
                return output + "Exit code: " + host.ExitCode;
            }
        }

        /// <summary>Runs with the shell stand-in (stubs/Shell) on the path; gives what it was asked to open.</summary>
        public static string Opened(Func<string> run)
        {
            var log = Temp("opened.txt", "");
            Environment.SetEnvironmentVariable("RFHOST_OPENED", log);
            var path = Environment.GetEnvironmentVariable("PATH");
            Environment.SetEnvironmentVariable("PATH", Path.GetFullPath(Path.Combine(Out, "../stubs/Shell")) + ":" + path);
            try { run(); for (int i = 0; i < 50 && new FileInfo(log).Length == 0; i++) System.Threading.Thread.Sleep(100); return File.ReadAllText(log); }
            finally { Environment.SetEnvironmentVariable("PATH", path); }
        }
    }
}
