/*
 * Writes the model's name, path and host version, then one line per element (id, category, name and the value
 * of its Comments parameter), to "<model> Element Parameters.txt" in Documents\RFTools Files.
 */
using System;
using System.IO;
using System.Linq;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;

class RFToolsAutomation
{
    public void Execute(string message, UIApplication MyUIApplication)
    {
        Document doc = MyUIApplication.ActiveUIDocument.Document;
        string folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "RFTools Files");
        Directory.CreateDirectory(folder);
        string file = Path.Combine(folder, doc.Title + " Element Parameters.txt");
        using (StreamWriter w = new StreamWriter(file))
        {
            w.WriteLine("Model\t" + doc.Title + "\t" + doc.PathName + "\t" + MyUIApplication.Application.VersionName);
            foreach (Element e in new FilteredElementCollector(doc).WhereElementIsNotElementType())
            {
                Parameter p = e.LookupParameter("Comments");
                w.WriteLine(e.Id + "\t" + (e.Category == null ? "" : e.Category.Name) + "\t" + e.Name + "\t" + (p == null ? "" : p.AsString()));
            }
        }
        TaskDialog.Show("Export Finished", "Exported to " + file);
    }
}
