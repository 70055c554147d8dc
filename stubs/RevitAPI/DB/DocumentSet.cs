// Stand-in for the host API's DocumentSet: the open models.
using System.Collections.Generic;
namespace Autodesk.Revit.DB
{
    public class DocumentSet : List<Document>
    {
        internal DocumentSet(IEnumerable<Document> docs) : base(docs) { }
        public DocumentSet() { }
        public bool Insert(Document document) { if (Contains(document)) return false; Add(document); return true; }
        public int Size => Count;
        public bool IsEmpty => Count == 0;
    }
}
