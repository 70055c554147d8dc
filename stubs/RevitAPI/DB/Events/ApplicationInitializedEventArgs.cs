// Stand-in for the host API's ApplicationInitializedEventArgs: raised once the session is ready.
namespace Autodesk.Revit.DB.Events { public class ApplicationInitializedEventArgs : System.EventArgs { } }
