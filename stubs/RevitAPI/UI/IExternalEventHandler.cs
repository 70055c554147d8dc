// Stand-in for the host API's IExternalEventHandler: work the host runs when a raised external event is due.
namespace Autodesk.Revit.UI
{
    public interface IExternalEventHandler
    {
        void Execute(UIApplication app);
        string GetName();
    }
}
