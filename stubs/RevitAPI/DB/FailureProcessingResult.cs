// Stand-in for the host API's FailureProcessingResult: what failure processing does next.
namespace Autodesk.Revit.DB
{
    public enum FailureProcessingResult { Continue, ProceedWithRollBack, ProceedWithCommit, WaitForUserInput }
}
