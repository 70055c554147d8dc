// Stand-in for AshraeGraphicsCommand of ADNPlugin-RMEAshraeViewer.dll, the ASHRAE table viewer: tells what it stands for.
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
namespace ADNPlugin.Revit.RMEAshraeViewer
{
    public class AshraeGraphicsCommand : IExternalCommand
    {
        public Result Execute(ExternalCommandData commandData, ref string message, ElementSet elements)
        {
            TaskDialog.Show("ASHRAE Viewer", "ASHRAE table viewer for " + commandData.Application.ActiveUIDocument.Document.Title);
            return Result.Succeeded;
        }
    }
}
