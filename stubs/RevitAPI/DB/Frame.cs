// Stand-in for the host API's Frame: an origin and three axes.
namespace Autodesk.Revit.DB
{
    public class Frame
    {
        public XYZ Origin { get; set; } = XYZ.Zero;
        public XYZ BasisX { get; set; } = XYZ.BasisX;
        public XYZ BasisY { get; set; } = XYZ.BasisY;
        public XYZ BasisZ { get; set; } = XYZ.BasisZ;
    }
}
