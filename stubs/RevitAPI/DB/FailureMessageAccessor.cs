// Stand-in for the host API's FailureMessageAccessor: one failure message.
namespace Autodesk.Revit.DB
{
    public class FailureMessageAccessor
    {
        readonly FailureSeverity severity;
        public FailureMessageAccessor(FailureSeverity severity, string text) { this.severity = severity; Text = text; }
        public string Text { get; }
        public FailureSeverity GetSeverity() => severity;
        public string GetDescriptionText() => Text;
        /// <summary>An error offers its default resolution only.</summary>
        public bool HasResolutionOfType(FailureResolutionType type) => type == FailureResolutionType.Default;
        internal FailureResolutionType Resolution;
        public void SetCurrentResolutionType(FailureResolutionType type) => Resolution = type;
    }
}
