// Stand-in for the host API's ExternalEventRequest.
namespace Autodesk.Revit.UI { public enum ExternalEventRequest { Accepted, Pending, Denied, TimedOut } }
