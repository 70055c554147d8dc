// Stand-in for the host API's SubTransaction: a part of an open transaction that can be rolled back alone.
using System.Xml.Linq;
namespace Autodesk.Revit.DB
{
    public class SubTransaction : System.IDisposable
    {
        readonly Document doc; XElement snapshot; TransactionStatus status = TransactionStatus.Uninitialized;
        public SubTransaction(Document document) { doc = document; }
        public TransactionStatus Start() { doc.CheckModifiable(); snapshot = doc.ToXml(); return status = TransactionStatus.Started; }
        public TransactionStatus Commit() => status = TransactionStatus.Committed;
        public TransactionStatus RollBack()
        {
            if (status == TransactionStatus.Started) { var t = doc.OpenTransaction; doc.Read(snapshot); doc.OpenTransaction = t; }
            return status = TransactionStatus.RolledBack;
        }
        public TransactionStatus GetStatus() => status;
        public void Dispose() { if (status == TransactionStatus.Started) RollBack(); }
    }
}
