/*
 * Shows every CAD drawing in the active view with black lines at halftone, so the model reads over it.
 */
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;

class RFToolsAutomation
{
    public void Execute(string message, UIApplication MyUIApplication)
    {
        Document doc = MyUIApplication.ActiveUIDocument.Document;
        View view = doc.ActiveView;
        int count = 0;
        using (Transaction t = new Transaction(doc, "Override CAD Layer Styles"))
        {
            t.Start();
            foreach (Element e in new FilteredElementCollector(doc, view.Id).OfClass(typeof(ImportInstance)))
            {
                view.SetElementOverrides(e.Id, new OverrideGraphicSettings().SetProjectionLineColor(new Color(0, 0, 0)).SetHalftone(true));
                count++;
            }
            t.Commit();
        }
        TaskDialog.Show("CAD Styles", count + " CAD drawings overridden.");
    }
}
