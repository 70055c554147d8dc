// Stand-in for the host API's FailureMessageAccessor: one failure message.
namespace Autodesk.Revit.DB
{
    public class FailureMessageAccessor
    {
        readonly FailureSeverity severity;
        public FailureMessageAccessor(FailureSeverity severity, string text) { this.severity = severity; Text = text; }
        public string Text { get; }
        public FailureSeverity GetSeverity() => severity;
    }
}
