// Stand-in for the host API's ViewPlan: a plan view (or a plan view template).
namespace Autodesk.Revit.DB { public class ViewPlan : View { } }
