/*
 * Opens the documentation web page by passing its address to explorer.exe, which hands it to the
 * default browser. The command always returns success, and any failure to start the process is not
 * caught here.
 */
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using System.Diagnostics;
using System.Windows;


namespace Revit.GARRILOR
{
	/// <summary>
    /// Opens the online documentation
    /// </summary>
    [Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.UsingCommandData)]
  public class DocumentationOpen : IExternalCommand
  {
    public Autodesk.Revit.UI.Result Execute(
      ExternalCommandData revit, ref string message, ElementSet elements)
    {

        Process.Start("explorer.exe", @"https://www.toolsdocs.example/Revit_To_Excel_and_Shared_Parameters_Tools_Documentation.html");

      return Autodesk.Revit.UI.Result.Succeeded;


    }
  }

 
}
