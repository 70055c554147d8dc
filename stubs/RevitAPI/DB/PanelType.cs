// Stand-in for the host API's PanelType: a curtain panel type.
namespace Autodesk.Revit.DB
{
    public class PanelType : ElementType
    {
        protected internal PanelType() { }
    }
}
