// Stand-in for the host API's UpdaterData: the document and the elements a committed change added or modified.
using System.Collections.Generic;
namespace Autodesk.Revit.DB
{
    public class UpdaterData
    {
        readonly Document doc; readonly ICollection<ElementId> added, modified;
        internal UpdaterData(Document doc, ICollection<ElementId> added, ICollection<ElementId> modified) { this.doc = doc; this.added = added; this.modified = modified; }
        public Document GetDocument() => doc;
        public ICollection<ElementId> GetAddedElementIds() => added;
        public ICollection<ElementId> GetModifiedElementIds() => modified;
    }
}
