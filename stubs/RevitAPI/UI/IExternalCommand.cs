// Stand-in for the host API's IExternalCommand: what a button runs.
using Autodesk.Revit.DB;
namespace Autodesk.Revit.UI
{
    public interface IExternalCommand { Result Execute(ExternalCommandData commandData, ref string message, ElementSet elements); }
}
