// Stand-in for the host API's PushButton: a ribbon button that runs a command class of an assembly.
namespace Autodesk.Revit.UI
{
    public class PushButton : RibbonItem
    {
        internal PushButton(PushButtonData data) { Name = data.Name; ItemText = data.Text; ToolTip = data.ToolTip; AssemblyName = data.AssemblyName; ClassName = data.ClassName; }
        public string AssemblyName { get; }
        public string ClassName { get; }
    }
}
