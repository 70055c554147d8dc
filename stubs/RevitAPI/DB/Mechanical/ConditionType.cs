// Stand-in for the host API's ConditionType.
namespace Autodesk.Revit.DB.Mechanical { public enum ConditionType { Heated, Cooled, HeatedAndCooled, Unconditioned } }
