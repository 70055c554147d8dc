// Stand-in for the host API's Selection: answers with the elements the model file marks as selected; each pick
// takes the next <pick> answer of the model file.
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.DB;
namespace Autodesk.Revit.UI.Selection
{
    public class Selection
    {
        readonly Document doc;
        internal Selection(Document document) { doc = document; }
        public XYZ PickPoint(string statusPrompt) => XYZ.Parse((string)doc.NextPick("point").Attribute("xyz"));
        public ICollection<ElementId> GetElementIds() => doc.SelectedIds.ToList();
        public void SetElementIds(ICollection<ElementId> ids)
        {
            foreach (var e in doc.Elements.Values) e.Selected = ids.Contains(e.Id);
        }
    }
}
