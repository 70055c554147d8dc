// Stand-in for the host API's OperationCanceledException: the user cancelled a pick (the model file has no answer left). As the host's, it is no System.OperationCanceledException.
namespace Autodesk.Revit.Exceptions
{
    public class OperationCanceledException : System.Exception
    {
        public OperationCanceledException() : base("The user aborted the pick operation.") { }
    }
}
