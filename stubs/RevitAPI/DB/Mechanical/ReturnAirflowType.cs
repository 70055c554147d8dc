// Stand-in for the host API's ReturnAirflowType.
namespace Autodesk.Revit.DB.Mechanical { public enum ReturnAirflowType { Plenum, Ducted } }
