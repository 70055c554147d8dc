// Stand-in for the host API's FailuresProcessingEventArgs: the failures (warnings) of a transaction being committed.
using System;
namespace Autodesk.Revit.DB.Events
{
    public class FailuresProcessingEventArgs : EventArgs
    {
        readonly FailuresAccessor accessor;
        public FailuresProcessingEventArgs(FailuresAccessor accessor) { this.accessor = accessor; }
        public FailuresAccessor GetFailuresAccessor() => accessor;
        public FailureProcessingResult ProcessingResult { get; private set; }
        public void SetProcessingResult(FailureProcessingResult result) => ProcessingResult = result;
    }
}
