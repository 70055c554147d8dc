// Stand-in for the host API's Transaction: changes to the model are allowed while one is started; a roll-back
// puts the model back as it was at the start.
using System;
using System.Linq;
using System.Xml.Linq;
namespace Autodesk.Revit.DB
{
    public class Transaction : IDisposable
    {
        readonly Document doc;
        XElement snapshot;
        TransactionStatus status = TransactionStatus.Uninitialized;
        public Transaction(Document document) { doc = document; }
        public Transaction(Document document, string name) : this(document) { Name = name; }
        public string Name { get; set; }
        public void SetName(string name) => Name = name;
        public TransactionStatus Start()
        {
            if (doc.OpenTransaction != null) throw new Exceptions.InvalidOperationException("A transaction is already open in this document.");
            snapshot = doc.ToXml();
            doc.OpenTransaction = this;
            return status = TransactionStatus.Started;
        }
        public TransactionStatus Start(string name) { Name = name; return Start(); }
        public TransactionStatus Commit()
        {
            // The updaters run inside the transaction, on what it added or changed.
            var before = snapshot?.Elements("element").ToDictionary(x => (long)x.Attribute("id"), x => x.ToString());
            if (before != null && status == TransactionStatus.Started)
            {
                var now = doc.ToXml().Elements("element").ToDictionary(x => (long)x.Attribute("id"), x => x.ToString());
                var added = now.Keys.Where(k => !before.ContainsKey(k)).Select(k => new ElementId(k)).ToList();
                var changed = now.Keys.Where(k => before.ContainsKey(k) && before[k] != now[k]).Select(k => new ElementId(k)).ToList();
                UpdaterRegistry.Run(doc, added, changed);
            }
            Close(); status = TransactionStatus.Committed;
            doc.Application?.RaiseDocumentChanged(doc, Name);
            return status;
        }
        public TransactionStatus RollBack()
        {
            if (status == TransactionStatus.Started) doc.Read(snapshot);
            Close();
            return status = TransactionStatus.RolledBack;
        }
        public TransactionStatus GetStatus() => status;
        public bool HasStarted() => status == TransactionStatus.Started;
        public bool HasEnded() => status == TransactionStatus.Committed || status == TransactionStatus.RolledBack;
        void Close() { if (doc.OpenTransaction == this) doc.OpenTransaction = null; }
        public void Dispose() { if (status == TransactionStatus.Started) RollBack(); }
    }
}
