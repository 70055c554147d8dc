// Stand-in for the host API's WorksharingTooltipInfo: who created and last changed an element.
namespace Autodesk.Revit.DB
{
    public class WorksharingTooltipInfo
    {
        internal WorksharingTooltipInfo(string creator) { Creator = creator; }
        public string Creator { get; }        public string Owner => "";

    }
}
