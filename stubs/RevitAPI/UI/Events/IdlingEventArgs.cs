// Stand-in for the host API's IdlingEventArgs: raised when the host is idle.
namespace Autodesk.Revit.UI.Events { public class IdlingEventArgs : System.EventArgs { } }
