// Stand-in for the host API's TransactionStatus.
namespace Autodesk.Revit.DB { public enum TransactionStatus { Uninitialized, Started, RolledBack, Committed, Pending, Error, Proceed } }
