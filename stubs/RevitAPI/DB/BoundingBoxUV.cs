// Stand-in for the host API's BoundingBoxUV: the extent of a face in its own (u, v) parameters.
namespace Autodesk.Revit.DB
{
    public class BoundingBoxUV
    {
        public UV Min { get; set; } = new UV(0, 0);
        public UV Max { get; set; } = new UV(1, 1);
    }
}
