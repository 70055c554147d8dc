/*
 * Asks for a folder and imports each of its DWG files into a new drafting view named after the file.
 */
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;

class RFToolsAutomation
{
    public void Execute(string message, UIApplication MyUIApplication)
    {
        Document doc = MyUIApplication.ActiveUIDocument.Document;
        FolderBrowserDialog dialog = new FolderBrowserDialog();
        if (dialog.ShowDialog() != DialogResult.OK) return;
        ElementId draftingType = new FilteredElementCollector(doc).OfClass(typeof(ViewFamilyType)).Cast<ViewFamilyType>().First(v => v.ViewFamily == ViewFamily.Drafting).Id;
        int count = 0;
        using (Transaction t = new Transaction(doc, "Import CAD Details"))
        {
            t.Start();
            foreach (string file in Directory.GetFiles(dialog.SelectedPath, "*.dwg"))
            {
                ViewDrafting view = ViewDrafting.Create(doc, draftingType);
                view.Name = Path.GetFileNameWithoutExtension(file);
                ElementId id;
                doc.Import(file, new DWGImportOptions(), view, out id);
                count++;
            }
            t.Commit();
        }
        TaskDialog.Show("CAD Details", count + " CAD files imported as details.");
    }
}
