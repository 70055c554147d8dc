// Stand-in for the host API's FailureHandlingOptions.
namespace Autodesk.Revit.DB
{
    public class FailureHandlingOptions
    {
        internal bool ClearAfterRollback;
        public FailureHandlingOptions SetClearAfterRollback(bool clearAfterRollback) { ClearAfterRollback = clearAfterRollback; return this; }
    }
}
