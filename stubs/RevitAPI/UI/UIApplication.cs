// Stand-in for the host API's UIApplication: the session with its active model; PostCommand and the dockable panes
// are recorded by the host.
using System;
using System.Collections.Generic;
using Autodesk.Revit.ApplicationServices;
namespace Autodesk.Revit.UI
{
    public class UIApplication
    {
        public UIApplication(Application application) { Application = application; }
        public Application Application { get; }
        internal DB.Document Active;
        public UIDocument ActiveUIDocument => Active == null ? null : new UIDocument(Active);
        internal static readonly Dictionary<Guid, DockablePane> Panes = new Dictionary<Guid, DockablePane>();
        public DockablePane GetDockablePane(DockablePaneId id)
        {
            if (!Panes.TryGetValue(id.Guid, out var pane)) throw new Exceptions.InvalidOperationException("No dockable pane with this id is registered.");
            return pane;
        }
        public DB.AddInId ActiveAddInId { get; } = new DB.AddInId(new Guid("9F2B0C6E-2027-4A55-8E77-6F0D2A1B2C3D"));
        public IntPtr MainWindowHandle => IntPtr.Zero;
        public void PostCommand(RevitCommandId commandId) => Console.WriteLine("Posted command: " + commandId.Name);
        public UIDocument OpenAndActivateDocument(string fileName)
        {
            Active = Application.OpenDocumentFile(fileName);
            return ActiveUIDocument;
        }
    }
}
