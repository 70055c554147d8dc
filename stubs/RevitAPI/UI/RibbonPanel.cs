// Stand-in for the host API's RibbonPanel: a named group of buttons on a tab.
using System.Collections.Generic;
namespace Autodesk.Revit.UI
{
    public class RibbonPanel
    {
        internal RibbonPanel(string tab, string name) { Tab = tab; Name = name; }
        internal string Tab;
        public string Name { get; }
        public string Title { get; set; }
        internal readonly List<PushButton> Buttons = new List<PushButton>();
        public RibbonItem AddItem(RibbonItemData itemData)
        {
            var b = new PushButton((PushButtonData)itemData);
            Buttons.Add(b);
            return b;
        }
        public void AddSeparator() { }
    }
}
