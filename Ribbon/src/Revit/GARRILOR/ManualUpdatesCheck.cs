/*
 * Writes an updater program, carried as embedded resource bytes, to the first writable location in
 * a fixed fallback order and then starts it through the shell. The order depends on whether the
 * ribbon assembly's path contains "C:". If it does, the updater goes beside the assembly first,
 * then to an Updates folder under the roaming application data bundle path, then to the temp
 * folder. If it does not, the temp folder comes first. Launching asks for elevation when the
 * assembly sits under a ProgramData path. Any error that escapes the fallbacks is shown in a
 * message box, and the command still reports success.
 */
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using System;
using System.Diagnostics;
using System.IO;
using System.Windows;
using Ribbon.Properties;


namespace Revit.GARRILOR
{
	/// <summary>
    /// For checking for updates
    /// </summary>
    [Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.UsingCommandData)]
    public class ManualUpdatesCheck : IExternalCommand
    {
        public Autodesk.Revit.UI.Result Execute(
          ExternalCommandData revit, ref string message, ElementSet elements)
        {
            string yr = "2027";
            string MyDocPath = null;
            MyDocPath = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments);
            string roamingAppDataStr = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData);

            // Builds <roaming AppData>\Autodesk\Revit\Addins\2027\<bundle
            // name>2027.bundle\Contents\. Because yr is spliced in twice, changing the year
            // changes both the folder and the bundle name.
            string pathRFToolsVersion = roamingAppDataStr + @"\Autodesk\Revit\Addins\" + yr + @"\LorvoVex" + yr + ".bundle\\Contents\\";
            string pathRFUpdates = null;

            pathRFUpdates = pathRFToolsVersion + @"Updates\";
            // Creates every missing folder along the path and does nothing if it already exists.
            // It runs outside the try, so a failure here leaves Execute as an exception instead of
            // reaching the message box.
            System.IO.Directory.CreateDirectory(pathRFUpdates);

            //launch the updater
            try
            {

                // Swaps the assembly file name for the updater path. For example,
                // ...\Contents\2027Ribbon.dll becomes
                // ...\Contents\Updates\2027RFToolsWebUpdtr.exe.
                string updaterPath = typeof(GARRILORRibbon).Assembly.Location.Replace(yr + @"Ribbon.dll", @"Updates\" + yr + "RFToolsWebUpdtr.exe");
                if (updaterPath.Contains("C:"))
                {
                    try
                    {
                      File.WriteAllBytes(updaterPath, Ribbon.Properties.Resources._2027DaltaZa);
                    }

                    catch (Exception EX)
                    {
                      try
                      {
                        // Second choice is the Updates folder created above. If this write also
                        // throws, the temp folder is the last resort.
                        updaterPath = pathRFUpdates + yr + @"RFToolsWebUpdtr.exe";
                        File.WriteAllBytes(updaterPath, Ribbon.Properties.Resources._2027DaltaZa);
                      }
                      catch (Exception EX2)
                      {
                        updaterPath = Path.GetTempPath() + yr + @"RFToolsWebUpdtr.exe";
                        // An exception from this last write is not caught here and falls through
                        // to the outer catch.
                        File.WriteAllBytes(updaterPath, Ribbon.Properties.Resources._2027DaltaZa);
                      }

                    }
                }
                else
                {
                    try
                    {
                        updaterPath = Path.GetTempPath() + yr  + @"RFToolsWebUpdtr.exe";
                        File.WriteAllBytes(updaterPath, Ribbon.Properties.Resources._2027DaltaZa);
                    }
                    catch (Exception EX)
                    {
                        try
                        {
                            updaterPath = typeof(GARRILORRibbon).Assembly.Location.Replace(yr + @"Ribbon.dll", @"Updates\" + yr + "RFToolsWebUpdtr.exe");
                            File.WriteAllBytes(updaterPath, Ribbon.Properties.Resources._2027DaltaZa);
                        }

                        catch (Exception EX2)
                        {
                          updaterPath = pathRFUpdates + yr + @"RFToolsWebUpdtr.exe";
                          // As in the other branch, a failure of this final write reaches the
                          // outer catch and its message box.
                          File.WriteAllBytes(updaterPath, Ribbon.Properties.Resources._2027DaltaZa);
                        }

                    }


                }


                string launchFile = typeof(GARRILORRibbon).Assembly.Location.Replace(yr + @"Ribbon.dll", yr + @"Ribbon.dll");
                ProcessStartInfo ps = new ProcessStartInfo();
                // Major version 6 or higher means Windows Vista or later, where the runas verb
                // raises an elevation prompt. ToLower makes the ProgramData check
                // case-insensitive.
                if (Environment.OSVersion.Version.Major >= 6 && typeof(GARRILORRibbon).Assembly.Location.ToLower().Contains("programdata"))
                {
                    ps.Verb = "runas";
                }

                // The shell must be used for the Verb to take effect.
                ps.UseShellExecute = true;
                ps.FileName = updaterPath;


                try
                {
                    Process proc = Process.Start(ps);
                }
                catch (Exception ep)
                {
                    // If the elevated start throws, for instance when the prompt is refused, the
                    // same file is started again without a verb. A second failure goes to the
                    // outer catch.
                    ps.Verb = "";
                    Process proc = Process.Start(ps);
                }

            }
            catch (Exception er)
            {
                MessageBox.Show("Error loading updater: " + er.Message);
            }

            return Autodesk.Revit.UI.Result.Succeeded;

        }

        /// <summary>
        /// The toolbox's "getupdates" tool runs the same check.
        /// </summary>
        public void ExecuteCustomToolbox(string message, UIApplication uiapp)
        {
            Execute(null, ref message, null);
        }
    }

}
