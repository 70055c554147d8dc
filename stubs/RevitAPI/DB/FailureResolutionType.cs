// Stand-in for the host API's FailureResolutionType.
namespace Autodesk.Revit.DB { public enum FailureResolutionType { Invalid, Default, DeleteElements, DetachElements, QuitEditMode, SkipElements, UnlockConstraints, Others, SaveDocument, FixElements, ShowElements } }
