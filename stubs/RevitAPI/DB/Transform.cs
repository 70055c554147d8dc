// Stand-in for the host API's Transform: only the identity (no geometry kernel).
namespace Autodesk.Revit.DB
{
    public class Transform
    {
        public static Transform Identity => new Transform();
        public XYZ Origin => XYZ.Zero;
    }
}
