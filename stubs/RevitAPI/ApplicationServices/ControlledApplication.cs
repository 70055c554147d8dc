// Stand-in for the host API's ControlledApplication: the session as an add-in sees it at start-up.
using Autodesk.Revit;
namespace Autodesk.Revit.ApplicationServices
{
    public class ControlledApplication
    {
        internal ControlledApplication(Application app) { App = app; }
        internal Application App { get; }
        public string VersionNumber => App.VersionNumber;
        public string VersionName => App.VersionName;
        public event System.EventHandler<DB.Events.ApplicationInitializedEventArgs> ApplicationInitialized;
        internal void RaiseApplicationInitialized() => ApplicationInitialized?.Invoke(App, new DB.Events.ApplicationInitializedEventArgs());
    }
}
