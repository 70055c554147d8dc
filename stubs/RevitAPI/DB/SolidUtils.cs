// Stand-in for the host API's SolidUtils: moves a (box) solid by a transform's translation.
namespace Autodesk.Revit.DB
{
    public static class SolidUtils
    {
        public static Solid CreateTransformed(Solid solid, Transform transform) =>
            new Solid(solid.Owner, new BoundingBoxXYZ { Min = solid.Box.Min + transform.Origin, Max = solid.Box.Max + transform.Origin });
    }
}
