// Stand-in for the host API's FamilySource.
namespace Autodesk.Revit.DB { public enum FamilySource { Project, Family } }
