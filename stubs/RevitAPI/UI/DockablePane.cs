// Stand-in for the host API's DockablePane: a registered pane that is shown or hidden.
using System;
namespace Autodesk.Revit.UI
{
    public class DockablePane
    {
        bool shown;
        internal DockablePane(DockablePaneId id, string title) { Id = id; Title = title; }
        public DockablePaneId Id { get; }
        public string Title { get; }
        public bool IsShown() => shown;
        public void Show() { shown = true; Console.WriteLine("Pane shown: " + Title); }
        public void Hide() { shown = false; Console.WriteLine("Pane hidden: " + Title); }
    }
}
