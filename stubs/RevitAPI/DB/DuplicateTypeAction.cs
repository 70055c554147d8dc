// Stand-in for the host API's DuplicateTypeAction.
namespace Autodesk.Revit.DB { public enum DuplicateTypeAction { Abort = 0, UseDestinationTypes = 1 } }
