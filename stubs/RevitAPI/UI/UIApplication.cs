// Stand-in for the host API's UIApplication: the session with its active model; PostCommand and the dockable panes
// are recorded by the host.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.ApplicationServices;
namespace Autodesk.Revit.UI
{
    public class UIApplication
    {
        /// <summary>The session's active model is the first one opened (the host sets it).</summary>
        public UIApplication(Application application) { Application = application; Active = application.Open.FirstOrDefault(); }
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
        static EventHandler<Events.IdlingEventArgs> idling;
        /// <summary>Shared by every UIApplication of the session, as the host's one application; raised when idle.</summary>
        public event EventHandler<Events.IdlingEventArgs> Idling { add => idling += value; remove => idling -= value; }
        internal void RaiseIdling() => idling?.Invoke(this, new Events.IdlingEventArgs());
        public void PostCommand(RevitCommandId commandId) => Console.WriteLine("Posted command: " + commandId.Name);
        public event EventHandler<Events.DialogBoxShowingEventArgs> DialogBoxShowing;
        /// <summary>Opens a model file (a local or detached copy opens as the file itself) and makes it the active one.</summary>
        public UIDocument OpenAndActivateDocument(DB.ModelPath modelPath, DB.OpenOptions openOptions, bool detachAndPrompt) => OpenAndActivateDocument(DB.ModelPathUtils.ConvertModelPathToUserVisiblePath(modelPath));
        public UIDocument OpenAndActivateDocument(DB.ModelPath modelPath, DB.OpenOptions openOptions, bool detachAndPrompt, DB.IOpenFromCloudCallback callback) => OpenAndActivateDocument(modelPath, openOptions, detachAndPrompt);
        public UIDocument OpenAndActivateDocument(string fileName)
        {
            Active = Application.OpenDocumentFile(fileName);
            return ActiveUIDocument;
        }
    }
}
