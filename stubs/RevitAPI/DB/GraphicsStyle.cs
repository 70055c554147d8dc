// Stand-in for the host API's GraphicsStyle: the style (category) geometry is drawn with.
namespace Autodesk.Revit.DB
{
    public class GraphicsStyle : Element
    {
        protected internal GraphicsStyle() { }
        public Category GraphicsStyleCategory => Category;
    }
}
