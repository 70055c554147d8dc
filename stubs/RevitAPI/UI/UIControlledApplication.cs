// Stand-in for the host API's UIControlledApplication: what an add-in gets at start-up; the ribbon it builds and
// the panes it registers are kept for the host program.
using System;
using System.Collections.Generic;
using Autodesk.Revit.ApplicationServices;
namespace Autodesk.Revit.UI
{
    public class UIControlledApplication
    {
        internal UIControlledApplication(Application app) { ControlledApplication = new ControlledApplication(app); }
        public ControlledApplication ControlledApplication { get; }
        internal readonly List<string> Tabs = new List<string>();
        internal readonly List<RibbonPanel> Panels = new List<RibbonPanel>();
        public void CreateRibbonTab(string tabName)
        {
            if (Tabs.Contains(tabName)) throw new ArgumentException("A tab with this name already exists.");
            Tabs.Add(tabName);
        }
        public RibbonPanel CreateRibbonPanel(string tabName, string panelName)
        {
            var panel = new RibbonPanel(tabName, panelName);
            Panels.Add(panel);
            return panel;
        }
        public void RegisterDockablePane(DockablePaneId id, string title, IDockablePaneProvider provider)
        {
            var data = new DockablePaneProviderData();
            provider.SetupDockablePane(data);
            UIApplication.Panes[id.Guid] = new DockablePane(id, title);
        }
    }
}
