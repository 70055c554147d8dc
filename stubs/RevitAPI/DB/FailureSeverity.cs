// Stand-in for the host API's FailureSeverity: how grave a failure is.
namespace Autodesk.Revit.DB
{
    public enum FailureSeverity { None, Warning, Error, DocumentCorruption }
}
