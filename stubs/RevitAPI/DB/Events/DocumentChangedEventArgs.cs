// Stand-in for the host API's DocumentChangedEventArgs: raised after a transaction is committed.
using System.Collections.Generic;
namespace Autodesk.Revit.DB.Events
{
    public class DocumentChangedEventArgs : System.EventArgs
    {
        readonly Document doc; readonly IList<string> names;
        internal DocumentChangedEventArgs(Document doc, IList<string> names) { this.doc = doc; this.names = names; }
        public Document GetDocument() => doc;
        public IList<string> GetTransactionNames() => names;
    }
}
