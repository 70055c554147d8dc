// Stand-in for the host API's Face: a face of an element's geometry.
namespace Autodesk.Revit.DB
{
    public abstract class Face : GeometryObject
    {
        internal Element Owner;
        public Reference Reference => Owner == null ? null : new Reference(Owner);
        public BoundingBoxUV GetBoundingBox() => new BoundingBoxUV();
    }
}
