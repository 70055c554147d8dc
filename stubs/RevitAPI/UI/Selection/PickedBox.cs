// Stand-in for the host API's PickedBox: the two corners the user dragged.
using Autodesk.Revit.DB;
namespace Autodesk.Revit.UI.Selection
{
    public class PickedBox
    {
        public XYZ Min { get; set; }
        public XYZ Max { get; set; }
    }
}
