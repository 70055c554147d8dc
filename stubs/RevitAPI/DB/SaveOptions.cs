// Stand-in for the host API's SaveOptions.
namespace Autodesk.Revit.DB { public class SaveOptions { } }
