// Stand-in for the host API's SynchronizeWithCentralOptions.
namespace Autodesk.Revit.DB
{
    public class SynchronizeWithCentralOptions
    {
        internal RelinquishOptions Relinquish;
        public void SetRelinquishOptions(RelinquishOptions options) => Relinquish = options;
        public string Comment { get; set; }
    }
}
