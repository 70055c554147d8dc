// Stand-in for the host API's Outline: a box given by its two corners.
namespace Autodesk.Revit.DB
{
    public class Outline
    {
        public Outline(XYZ minimumPoint, XYZ maximumPoint) { MinimumPoint = minimumPoint; MaximumPoint = maximumPoint; }
        public XYZ MinimumPoint { get; set; }
        public XYZ MaximumPoint { get; set; }
        /// <summary>Whether two boxes share space (touching counts when tolerance is 0, as the host's filter).</summary>
        internal static bool Overlap(XYZ aMin, XYZ aMax, XYZ bMin, XYZ bMax, double tolerance) =>
            aMin.X < bMax.X + tolerance && bMin.X < aMax.X + tolerance && aMin.Y < bMax.Y + tolerance && bMin.Y < aMax.Y + tolerance && aMin.Z < bMax.Z + tolerance && bMin.Z < aMax.Z + tolerance;
    }
}
