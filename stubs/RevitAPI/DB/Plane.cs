// Stand-in for the host API's Plane: an origin and a normal.
namespace Autodesk.Revit.DB
{
    public class Plane
    {
        public XYZ Origin { get; private set; }
        public XYZ Normal { get; private set; }
        public static Plane Create(Frame frame) => new Plane { Origin = frame.Origin, Normal = frame.BasisZ };
    }
}
