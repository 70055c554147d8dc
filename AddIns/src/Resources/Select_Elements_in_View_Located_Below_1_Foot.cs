/*
 * Selects the elements of the active view whose location point lies below 1 foot.
 */
using System.Collections.Generic;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;

class RFToolsAutomation
{
    public void Execute(string message, UIApplication MyUIApplication)
    {
        UIDocument UIdoc = MyUIApplication.ActiveUIDocument;
        Document doc = UIdoc.Document;
        List<ElementId> below = new List<ElementId>();
        foreach (Element e in new FilteredElementCollector(doc, doc.ActiveView.Id).WhereElementIsNotElementType())
        {
            LocationPoint lp = e.Location as LocationPoint;
            if (lp != null && lp.Point.Z < 1) below.Add(e.Id);
        }
        UIdoc.Selection.SetElementIds(below);
        TaskDialog.Show("Selection", below.Count + " elements below 1 foot selected.");
    }
}
