/*
 * Collects every in-place family in the active project, deletes them all inside one transaction so
 * they undo as a single step, then shows how many were removed.
 */
using System;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using Autodesk.Revit.Attributes;
using System.Linq;
using System.Collections.Generic;
using Autodesk.Revit.Utility;
using System.Collections;


class RFToolsAutomation
{
    public void Execute(string message, UIApplication MyUIApplication)
    {
        UIDocument UIdoc = MyUIApplication.ActiveUIDocument;
        Document doc = UIdoc.Document;
        Autodesk.Revit.ApplicationServices.Application app = MyUIApplication.Application;
        // ToElements fills a list once; the cast and IsInPlace filter stay lazy and run over that
        // same list for both the count and the loop.
        IEnumerable<Family> families = new FilteredElementCollector(doc).OfClass(typeof(Autodesk.Revit.DB.Family)).WhereElementIsNotElementType().ToElements().Cast<Family>().Where(f => f.IsInPlace);
        // Taken before deleting, so the dialog shows how many were selected; with none found it
        // shows 0.
        int countDeleted = families.Count();

        using (Transaction t = new Transaction(doc, "Delete In-Place Families"))
        {
            t.Start();
            foreach (Element family in families)
            {
                doc.Delete(family.Id);
            }
            // Committing keeps all deletions as one undo step; if an exception leaves the block
            // first, disposing the transaction rolls them back.
            t.Commit();
        }
        TaskDialog.Show("Finished Deleting", "Deleted " + countDeleted + " In-Place Families.");
    }
}
