// Stand-in for the host API's PostableCommand: the host's commands an add-in may post (the code casts numbers for the others).
namespace Autodesk.Revit.UI { public enum PostableCommand { ActivateDuctLock = 35462, ScopeBox = 33358, KeynoteReference = 33540 } }
