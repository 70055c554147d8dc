// Stand-in for the host API's SimpleWorksetConfiguration: which worksets a saved central model opens.
namespace Autodesk.Revit.DB
{
    public enum SimpleWorksetConfiguration { AllEditable, AllWorksets, LastViewed, AskUserToSpecify }
}
