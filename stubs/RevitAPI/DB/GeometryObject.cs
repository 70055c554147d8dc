// Stand-in for the host API's GeometryObject: a piece of an element's geometry.
namespace Autodesk.Revit.DB
{
    public abstract class GeometryObject
    {
    }
}
