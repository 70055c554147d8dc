// Stand-in for the host API's ExternalEvent: Raise queues the handler; the host runs the queue after each command.
using System.Collections.Generic;
namespace Autodesk.Revit.UI
{
    public class ExternalEvent : System.IDisposable
    {
        internal static readonly Queue<IExternalEventHandler> Raised = new Queue<IExternalEventHandler>();
        readonly IExternalEventHandler handler;
        ExternalEvent(IExternalEventHandler handler) { this.handler = handler; }
        public static ExternalEvent Create(IExternalEventHandler handler) => new ExternalEvent(handler);
        public ExternalEventRequest Raise()
        {
            if (Raised.Contains(handler)) return ExternalEventRequest.Pending;
            Raised.Enqueue(handler);
            return ExternalEventRequest.Accepted;
        }
        public bool IsPending => Raised.Contains(handler);
        public void Dispose() { }
    }
}
