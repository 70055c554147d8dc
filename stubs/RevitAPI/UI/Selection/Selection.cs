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
        public XYZ PickPoint(ObjectSnapTypes snapSettings, string statusPrompt) => PickPoint(statusPrompt);
        /// <summary>Takes a pick answer &lt;pick type="box" min=".." max=".."/&gt;.</summary>
        public PickedBox PickBox(PickBoxStyle style) { var p = doc.NextPick("box"); return new PickedBox { Min = XYZ.Parse((string)p.Attribute("min")), Max = XYZ.Parse((string)p.Attribute("max")) }; }
        public ICollection<ElementId> GetElementIds() => doc.SelectedIds.ToList();
        /// <summary>Takes a pick answer &lt;pick type="element" id=".."/&gt;, or for a linked element &lt;pick type="linkedElement" link="link instance id" id="id in the link"/&gt;.</summary>
        public Reference PickObject(ObjectType objectType, string statusPrompt = null)
        {
            var p = doc.NextPick(objectType == ObjectType.LinkedElement ? "linkedElement" : "element");
            return objectType == ObjectType.LinkedElement ? new Reference(new ElementId((long)p.Attribute("link")), null) { LinkedElementId = new ElementId((long)p.Attribute("id")) }
                : new Reference(new ElementId((long)p.Attribute("id")), null);
        }
        /// <summary>Takes a pick answer &lt;pick type="elements" ids="51 52"/&gt; (with link="link instance id" for linked elements).</summary>
        public IList<Reference> PickObjects(ObjectType objectType, string statusPrompt = null)
        {
            var p = doc.NextPick("elements");
            var ids = ((string)p.Attribute("ids")).Split(new[] { ' ', ',' }, System.StringSplitOptions.RemoveEmptyEntries).Select(i => new ElementId(long.Parse(i)));
            return ids.Select(i => p.Attribute("link") == null ? new Reference(i, null) : new Reference(new ElementId((long)p.Attribute("link")), null) { LinkedElementId = i }).ToList();
        }
        public void SetElementIds(ICollection<ElementId> ids)
        {
            foreach (var e in doc.Elements.Values) e.Selected = ids.Contains(e.Id);
        }
    }
}
