// Stand-in for the host API's WorksetConfiguration: which worksets a model opens with.
namespace Autodesk.Revit.DB
{
    public class WorksetConfiguration
    {
        public WorksetConfiguration(WorksetConfigurationOption option) { Option = option; }
        internal WorksetConfigurationOption Option { get; }
    }
}
