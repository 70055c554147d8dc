// Stand-in for the host API's ViewSection: a section or elevation view.
namespace Autodesk.Revit.DB
{
    public class ViewSection : View
    {
    }
}
