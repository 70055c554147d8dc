/*
 * Deletes one stored element the first time a model change triggers the updater, shows any failure
 * in a message box, then disables the updater so it never runs again. The copy handler settles
 * every duplicate type name during a paste by keeping the types already in the target document.
 */
namespace Revit.GARRILOR
{
    public class SystemCreationCleanupUpdater : Autodesk.Revit.DB.IUpdater
    {
        /// <summary>
        /// Set once by the constructor; the same element is deleted on the first Execute.
        /// </summary>
        private Autodesk.Revit.DB.ElementId MyElementIDToDelete;

        private System.Collections.Generic.ICollection<Autodesk.Revit.DB.ElementId> IDsToDelete = new System.Collections.Generic.List<Autodesk.Revit.DB.ElementId>();

        public void Execute(Autodesk.Revit.DB.UpdaterData ReceivedData)
        {
            Autodesk.Revit.DB.Document doc = ReceivedData.GetDocument();
            Autodesk.Revit.UI.UIApplication uiapp = new Autodesk.Revit.UI.UIApplication(doc.Application);
            try
            {
                // If the delete throws, for example because the element is already gone, the full
                // exception text is shown and execution still reaches the disable step.
                doc.Delete(MyElementIDToDelete);
            }
            catch (System.Exception e)
            {
                System.Windows.MessageBox.Show(e.ToString(), "System Cleanup");
            }
            //Turns Off the Updater after it has been Run
            Autodesk.Revit.DB.UpdaterRegistry.DisableUpdater(GetUpdaterId());
        }

        private Autodesk.Revit.DB.UpdaterId m_updaterId = null;

        public SystemCreationCleanupUpdater(Autodesk.Revit.DB.AddInId id, Autodesk.Revit.DB.ElementId ReceivedElementIDToDelete)
        {
            // The GUID is fixed, so every instance built with the same add-in id gets an identical
            // UpdaterId.
            m_updaterId = new Autodesk.Revit.DB.UpdaterId(id, new System.Guid("AA43510F-4C06-42d4-97C1-D1B4EB593EFF"));
            MyElementIDToDelete = ReceivedElementIDToDelete;
        }

        //Returns additional information about the updater.
        public string GetAdditionalInformation()
        {
            return "This updater teletes temporary settings used to set default system types upon creation.";
        }

        //Returns the change priority.
        public Autodesk.Revit.DB.ChangePriority GetChangePriority()
        {
            return Autodesk.Revit.DB.ChangePriority.FloorsRoofsStructuralWalls;
        }

        //Returns the unique updater ID for this updater.
        public Autodesk.Revit.DB.UpdaterId GetUpdaterId()
        {
            return m_updaterId;
        }

        //Returns the updater name.
        public string GetUpdaterName()
        {
            return "System Creation Cleanup";
        }
    }

    public class MyCopyHandler: Autodesk.Revit.DB.IDuplicateTypeNamesHandler
    {
        public Autodesk.Revit.DB.DuplicateTypeAction OnDuplicateTypeNamesFound(Autodesk.Revit.DB.DuplicateTypeNamesHandlerArgs args)
        {
            // This is returned for every call, so no source type ever replaces a same-named
            // destination type.
            return Autodesk.Revit.DB.DuplicateTypeAction.UseDestinationTypes;
        }
    }
}
