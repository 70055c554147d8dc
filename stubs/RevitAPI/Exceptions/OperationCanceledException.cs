// Stand-in for the host API's OperationCanceledException: the user cancelled a pick (the model file has no answer left).
namespace Autodesk.Revit.Exceptions
{
    public class OperationCanceledException : System.OperationCanceledException
    {
        public OperationCanceledException() : base("The user aborted the pick operation.") { }
    }
}
