/*
 * Writes "<Mark>-<type name>" into the Comments of each selected element.
 */
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;

class RFToolsAutomation
{
    public void Execute(string message, UIApplication MyUIApplication)
    {
        UIDocument UIdoc = MyUIApplication.ActiveUIDocument;
        Document doc = UIdoc.Document;
        int count = 0;
        using (Transaction t = new Transaction(doc, "Concatenate Parameters"))
        {
            t.Start();
            foreach (ElementId id in UIdoc.Selection.GetElementIds())
            {
                Element e = doc.GetElement(id);
                Parameter mark = e.LookupParameter("Mark");
                Element type = doc.GetElement(e.GetTypeId());
                Parameter comments = e.LookupParameter("Comments");
                if (comments == null || comments.IsReadOnly) continue;
                comments.Set((mark == null ? "" : mark.AsString()) + "-" + (type == null ? "" : type.Name));
                count++;
            }
            t.Commit();
        }
        TaskDialog.Show("Concatenate Parameters", count + " elements updated.");
    }
}
