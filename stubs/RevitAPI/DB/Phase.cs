// Stand-in for the host API's Phase: a construction phase.
namespace Autodesk.Revit.DB { public class Phase : Element { } }
