/*
 * Flips the visibility of a docked pane looked up by a fixed id, which has to match the id the
 * pane was registered under. If the pane cannot be fetched, a message suggests restarting, and the
 * command still returns success.
 */
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using System;
using System.Windows;
using System.Runtime.InteropServices;


namespace Revit.GARRILOR
{
	/// <summary>
    /// Shows or hides the toolbox pane
    /// </summary>
    [Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.UsingCommandData)]
    public class ToggleToolboxVisibility : IExternalCommand
    {
        public Autodesk.Revit.UI.Result Execute(
          ExternalCommandData revit, ref string message, ElementSet elements)
        {

            UIApplication uiapp = revit.Application;
            try
            {
                // GetDockablePane throws when no pane with this id is registered, which sends
                // control to the catch below.
                DockablePane pane = uiapp.GetDockablePane(
                    new DockablePaneId(new Guid("E95FBF55-E9F0-41DF-852F-95FBB8898C55")));
                
                // IsShown picks the direction: a shown pane is hidden, and any other pane is
                // shown.
                if (pane.IsShown())
                {
                    pane?.Hide();
                }
                else
                {
                    pane?.Show();
                }
                
            }

            catch (Exception er)
            {
                MessageBox.Show("Error accessing toolbox.  If this is the first time running the toolbox.  Try restarting Revit to complete initialization.\n\n" + er.Message, @"Unable To Load");
        }


      return Autodesk.Revit.UI.Result.Succeeded;
    }
  }
}
