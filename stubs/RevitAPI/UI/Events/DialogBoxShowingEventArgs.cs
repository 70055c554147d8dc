// Stand-in for the host API's DialogBoxShowingEventArgs: a dialog the host is about to show; a handler may answer it.
using System;
namespace Autodesk.Revit.UI.Events
{
    public class DialogBoxShowingEventArgs : EventArgs
    {
        public DialogBoxShowingEventArgs(string dialogId) { DialogId = dialogId; }
        public string DialogId { get; }
        /// <summary>The stand-in shows no host dialogs, so an answer has nothing to close.</summary>
        public bool OverrideResult(int resultCode) => true;
    }
}
