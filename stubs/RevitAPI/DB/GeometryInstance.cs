// Stand-in for the host API's GeometryInstance: a family's geometry placed in the model (the box solids of this
// stand-in have none).
namespace Autodesk.Revit.DB
{
    public class GeometryInstance : GeometryObject
    {
        internal GeometryInstance() { }
        public GeometryElement GetInstanceGeometry() => new GeometryElement(new GeometryObject[0]);
    }
}
