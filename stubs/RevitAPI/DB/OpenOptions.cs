// Stand-in for the host API's OpenOptions: how a model is opened (detached, which worksets).
namespace Autodesk.Revit.DB
{
    public class OpenOptions
    {
        public DetachFromCentralOption DetachFromCentralOption { get; set; }
        internal WorksetConfiguration Worksets;
        public void SetOpenWorksetsConfiguration(WorksetConfiguration config) => Worksets = config;
    }
}
