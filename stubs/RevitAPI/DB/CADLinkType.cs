// Stand-in for the host API's CADLinkType: a linked CAD file (its "file" attribute); a reload notes the time in "reloaded".
namespace Autodesk.Revit.DB
{
    public class CADLinkType : ElementType
    {
        public void Reload() => Set("reloaded", System.DateTime.Now.ToString("s"));
    }
}
