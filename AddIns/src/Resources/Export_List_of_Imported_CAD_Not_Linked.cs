/*
 * Lists the CAD drawings that were imported into the model rather than linked, one name a line, in
 * "<model> Imported CAD.txt" in Documents\RFTools Files.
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
        string[] names = new FilteredElementCollector(doc).OfClass(typeof(ImportInstance)).Cast<ImportInstance>().Where(i => !i.IsLinked).Select(i => i.Id + "\t" + i.Name).ToArray();
        string folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "RFTools Files");
        Directory.CreateDirectory(folder);
        string file = Path.Combine(folder, doc.Title + " Imported CAD.txt");
        File.WriteAllLines(file, names);
        TaskDialog.Show("Imported CAD", names.Length + " imported CAD files listed in " + file);
    }
}
