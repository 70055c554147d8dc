// Stand-in for the host API's DockablePaneId.
namespace Autodesk.Revit.UI
{
    public class DockablePaneId
    {
        public DockablePaneId(System.Guid guid) { Guid = guid; }
        public System.Guid Guid { get; }
    }
}
