// Stand-in for the host API's PostableCommand: the host's commands an add-in may post (the code casts numbers for the others); CreateSimilar's number is this stand-in's own.
namespace Autodesk.Revit.UI { public enum PostableCommand { ScopeBox = 33358, KeynoteReference = 33540, CreateSimilar = 32830 } }
