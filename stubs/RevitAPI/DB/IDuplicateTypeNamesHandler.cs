// Stand-in for the host API's IDuplicateTypeNamesHandler: decides what a copy does with types whose names are taken.
namespace Autodesk.Revit.DB { public interface IDuplicateTypeNamesHandler { DuplicateTypeAction OnDuplicateTypeNamesFound(DuplicateTypeNamesHandlerArgs args); } }
