// Stand-in for the CAD host program: `mono RevitHost.exe MODEL.xml [BUTTON]` opens the model, reads the add-in
// manifest beside it (LorvoVex2027.addin), starts the add-in and tells it the application is initialized, then runs the
// named ribbon button or external tool (or lists them all), runs the external events raised meanwhile (also those raised
// at start-up with no button), and saves the model back, printing what changed.
// With RFHOST_AUTOCLOSE=1 (or Program.AutoClose) every dialog the tools open is printed and closed, as a user
// dismissing it would.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Application = System.Windows.Forms.Application;
using System.Xml.Linq;

using Autodesk.Revit.DB;
using Autodesk.Revit.UI;

namespace RevitHost
{
    public static class Program
    {
        public static bool AutoClose = Environment.GetEnvironmentVariable("RFHOST_AUTOCLOSE") == "1";

        [STAThread]
        public static int Main(string[] args)
        {
            if (args.Length == 0) { Console.WriteLine("usage: RevitHost.exe MODEL.xml [BUTTON]"); return 2; }
            return Run(args[0], args.Length > 1 ? args[1] : null);
        }

        /// <summary>What a button or an External Tools entry runs: a command class of an assembly.</summary>
        public class Command { public string Text, Assembly, Class; }

        public static int Run(string model, string button, string manifest = null)
        {
            // The tools' WebBrowser windows get their page engine from the stand-in (stubs/WebBrowser, mono-webkit).
            Environment.SetEnvironmentVariable("MONO_BROWSER_ENGINE", "webkit");
            var app = new Autodesk.Revit.ApplicationServices.Application();
            var uiapp = new UIApplication(app);
            uiapp.Active = app.OpenDocumentFile(model);
            var uica = new UIControlledApplication(app);
            var tools = new List<Command>();
            manifest = manifest ?? Path.Combine(Path.GetDirectoryName(typeof(Program).Assembly.Location), "LorvoVex2027.addin");
            foreach (var addin in XElement.Load(manifest).Elements("AddIn"))
            {
                var asm = AssemblyPath(manifest, (string)addin.Element("Assembly"));
                var cls = (string)addin.Element("FullClassName");
                if ((string)addin.Attribute("Type") == "Application")
                    ((IExternalApplication)Assembly.LoadFrom(asm).CreateInstance(cls)).OnStartup(uica);
                else
                    tools.Add(new Command { Text = (string)addin.Element("Text") ?? (string)addin.Element("Name"), Assembly = asm, Class = cls });
            }
            uica.ControlledApplication.RaiseApplicationInitialized();

            var buttons = uica.Panels.SelectMany(p => p.Buttons.Select(b => new { p, b })).ToList();
            Timer closer = null;
            if (AutoClose) { closer = new Timer { Interval = 200 }; closer.Tick += (s, e) => CloseDialogs(); closer.Start(); }
            Result result = Result.Succeeded;
            if (button == null)
            {
                foreach (var tab in uica.Tabs) Console.WriteLine("Tab: " + tab);
                foreach (var g in buttons.GroupBy(x => x.p)) Console.WriteLine($"  Panel {g.Key.Name}: " + string.Join(" | ", g.Select(x => x.b.ItemText)));
                foreach (var t in tools) Console.WriteLine("External Tools: " + t.Text);
                // With no button pressed, only what the add-ins raised at start-up runs.
                if (ExternalEvent.Raised.Count == 0) { closer?.Stop(); return 0; }
            }
            else
            {
                var found = buttons.Where(x => x.b.ItemText == button || x.b.Name == button).Select(x => new Command { Text = x.b.ItemText, Assembly = x.b.AssemblyName, Class = x.b.ClassName }).FirstOrDefault()
                            ?? tools.FirstOrDefault(t => t.Text == button);
                if (found == null) { closer?.Stop(); Console.WriteLine("No button or external tool named " + button); return 2; }

                var command = (IExternalCommand)Assembly.LoadFrom(found.Assembly).CreateInstance(found.Class);
                string message = "";
                try { result = command.Execute(new ExternalCommandData(uiapp), ref message, new ElementSet()); }
                catch (Exception ex) { result = Result.Failed; message = ex.GetBaseException().GetType().Name + ": " + ex.GetBaseException().Message; }
                Console.WriteLine($"{found.Text}: {result}{(string.IsNullOrEmpty(message) ? "" : " - " + message)}");
            }
            // As the host's idle loop: run raised external events while the tools' modeless windows stay open.
            do
            {
                while (ExternalEvent.Raised.Count > 0)
                {
                    var handler = ExternalEvent.Raised.Dequeue();
                    try { handler.Execute(uiapp); }
                    catch (Exception ex) { Console.WriteLine($"{handler.GetName()}: {ex.GetBaseException().GetType().Name}: {ex.GetBaseException().Message}"); }
                }
                Application.DoEvents();
                if (Application.OpenForms.Count > 0) System.Threading.Thread.Sleep(20);
            } while (Application.OpenForms.Count > 0 || ExternalEvent.Raised.Count > 0);
            closer?.Stop();

            foreach (var doc in app.Open.Where(d => d.IsModified || d == uiapp.Active))
                foreach (var change in doc.SaveModel()) Console.WriteLine($"{doc.Title}: {change}");
            return result == Result.Failed ? 1 : 0;
        }

        static string AssemblyPath(string manifest, string assembly)
        {
            var dir = Path.GetDirectoryName(Path.GetFullPath(manifest));
            var path = Path.Combine(dir, assembly.Replace('\\', Path.DirectorySeparatorChar));
            return File.Exists(path) ? path : Path.Combine(dir, Path.GetFileName(path));
        }

        /// <summary>Prints and closes the open dialogs, as a user dismissing them would.</summary>
        public static void CloseDialogs()
        {
            foreach (var form in Application.OpenForms.Cast<Form>().ToList())
            {
                var text = form.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance)?.GetValue(form) as string
                           ?? string.Join(" ", form.Controls.OfType<Label>().Select(l => l.Text));
                Console.WriteLine($"[{form.Text}] {text}".TrimEnd());
                form.Close();
            }
        }
    }
}
