// Stand-in for the host API's FailuresAccessor: the failure messages of a transaction.
using System.Collections.Generic;
using System.Linq;
namespace Autodesk.Revit.DB
{
    public class FailuresAccessor
    {
        internal readonly List<FailureMessageAccessor> Messages = new List<FailureMessageAccessor>();
        public IList<FailureMessageAccessor> GetFailureMessages() => Messages.ToList();
        public void DeleteWarning(FailureMessageAccessor message) => Messages.Remove(message);
        public void ResolveFailure(FailureMessageAccessor failure) => Messages.Remove(failure);
        FailureHandlingOptions options = new FailureHandlingOptions();
        public FailureHandlingOptions GetFailureHandlingOptions() => options;
        public void SetFailureHandlingOptions(FailureHandlingOptions options) => this.options = options;
    }
}
