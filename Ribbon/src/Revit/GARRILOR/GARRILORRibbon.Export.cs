/*
 * The ribbon's export of the CreatePDFs tasks: each task's views go to PDF in its folder, the sheets of a task
 * marked RunClash are clashed and printed through 2027ParameterXfmr's JalbeNix (loaded beside this assembly, as the other
 * companion libraries are), and DoubleProgressBarWindow shows the progress. No upload code exists, so the
 * upload stage shows as skipped.
 */
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;

namespace Revit.GARRILOR
{
    public partial class GARRILORRibbon
    {
        /// <summary>The ribbon the host started, for the commands that open windows needing it.</summary>
        internal static GARRILORRibbon Current;

        public void PrintAndExportViews(UIApplication uiapp, List<Ribbon.ExportTask> tasks, bool uploadToPCT, string folder)
        {
            Document doc = uiapp.ActiveUIDocument.Document;
            Func<int, bool> progress = ShowProgress(tasks.Count, folder, uploadToPCT);
            for (int i = 0; i < tasks.Count; i++)
            {
                Ribbon.ExportTask task = tasks[i];
                try
                {
                    Directory.CreateDirectory(task.FolderName);
                    doc.Export(task.FolderName, task.ViewIDList, task.ReceivedPDFExportOptions);
                    if (task.RunClash == true)
                    {
                        Assembly xfmr = Assembly.LoadFrom(typeof(GARRILORRibbon).Assembly.Location.Replace("2027Ribbon.dll", "2027ParameterXfmr.dll"));
                        object jalbeNix = xfmr.CreateInstance("Revit.GARRILOR.JalbeNix");
                        jalbeNix.GetType().InvokeMember("PrintClashFromExportTask", BindingFlags.InvokeMethod, null, jalbeNix,
                            new object[] { uiapp, doc, task.ReceivedPDFExportOptions, new List<ElementId>(task.ViewIDList), task.FolderName });
                    }
                }
                catch (Exception ex)
                {
                    TaskDialog.Show("Export Error", "Could not export " + task.ReceivedPDFExportOptions?.FileName + "\n" + (ex.InnerException ?? ex).Message);
                }
                if (progress != null && !progress(i + 1)) break;
            }
        }

        /// <summary>Shows the progress window; where WPF does not run, the export goes on without it.</summary>
        private static Func<int, bool> ShowProgress(int total, string folder, bool upload)
        {
            try { return ProgressWindow(total, folder, upload); }
            catch (Exception ex) { Console.WriteLine("Progress window not shown: " + ex.Message); return null; }
        }

        private static Func<int, bool> ProgressWindow(int total, string folder, bool upload)
        {
            var window = new Ribbon.DoubleProgressBarWindow();
            window.SetExportTotals(total, "Exporting to Folder: " + folder);
            window.SetUploadWaiting(upload ? 0 : -1);
            window.Show();
            return done =>
            {
                window.UpdateExport(done);
                if (done == total) { window.MarkExportComplete(); window.MarkUploadComplete(); }
                return !window.UserCancelled;
            };
        }
    }
}
