// Stand-in for the host API's RevisionNumbering.
namespace Autodesk.Revit.DB { public enum RevisionNumbering { PerSheet = 0, PerProject = 1 } }
