// Stand-in for the host API's PhaseFilter.
namespace Autodesk.Revit.DB { public class PhaseFilter : Element { } }
