// Stand-in for the host API's WorksetKind.
namespace Autodesk.Revit.DB { public enum WorksetKind { OtherWorkset, FamilyWorkset, StandardWorkset, UserWorkset, ViewWorkset } }
