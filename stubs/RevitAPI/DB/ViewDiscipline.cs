// Stand-in for the host API's ViewDiscipline.
namespace Autodesk.Revit.DB { public enum ViewDiscipline { Coordination = 4095 } }
