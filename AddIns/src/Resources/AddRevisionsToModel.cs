/*
 * Adds the usual issue revisions (review, permit, construction) to the model, dated today.
 */
using System;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;

class RFToolsAutomation
{
    public void Execute(string message, UIApplication MyUIApplication)
    {
        Document doc = MyUIApplication.ActiveUIDocument.Document;
        string[] descriptions = { "Issued for Review", "Issued for Permit", "Issued for Construction" };
        using (Transaction t = new Transaction(doc, "Add Revisions"))
        {
            t.Start();
            foreach (string d in descriptions)
            {
                Revision r = Revision.Create(doc);
                r.Description = d;
                r.RevisionDate = DateTime.Now.ToShortDateString();
            }
            t.Commit();
        }
        TaskDialog.Show("Revisions", descriptions.Length + " revisions added.");
    }
}
