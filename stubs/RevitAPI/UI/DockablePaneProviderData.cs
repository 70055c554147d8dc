// Stand-in for the host API's DockablePaneProviderData: the WPF page a pane shows.
namespace Autodesk.Revit.UI
{
    public class DockablePaneProviderData
    {
        public System.Windows.FrameworkElement FrameworkElement { get; set; }
    }
}
