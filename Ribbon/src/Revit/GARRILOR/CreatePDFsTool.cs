/*
 * Opens the CreatePDFs window for the active model, from a ribbon button or from the toolbox's "createpdfs"
 * tool; the window hands its export to the ribbon the host started.
 */
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;

namespace Revit.GARRILOR
{
    [Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.UsingCommandData)]
    public class CreatePDFsTool : IExternalCommand
    {
        public Result Execute(ExternalCommandData revit, ref string message, ElementSet elements)
        {
            // The toolbox checks the licence before it calls ExecuteCustomToolbox; the button checks it here.
            if (FileRoutines.GetInquiry() == 3) return Result.Cancelled;
            ExecuteCustomToolbox("RFProjects", revit.Application);
            return Result.Succeeded;
        }

        public void ExecuteCustomToolbox(string message, UIApplication uiapp)
        {
            new Ribbon.CreatePDFs(uiapp, message, GARRILORRibbon.Current).ShowDialog();
        }
    }
}
