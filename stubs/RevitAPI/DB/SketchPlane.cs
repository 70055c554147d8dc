// Stand-in for the host API's SketchPlane: a work plane element (its plane kept as "origin" and "normal").
namespace Autodesk.Revit.DB
{
    public class SketchPlane : Element
    {
        protected internal SketchPlane() { }
        public static SketchPlane Create(Document document, Plane plane)
        {
            var s = document.AddElement(new SketchPlane(), BuiltInCategory.INVALID, "");
            s.Data["origin"] = plane.Origin.ToString(); s.Data["normal"] = plane.Normal.ToString();
            return s;
        }
    }
}
