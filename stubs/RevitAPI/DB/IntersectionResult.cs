// Stand-in for the host API's IntersectionResult: the point of a curve nearest to another point.
namespace Autodesk.Revit.DB
{
    public class IntersectionResult
    {
        internal IntersectionResult(XYZ point, double distance) { XYZPoint = point; Distance = distance; }
        public XYZ XYZPoint { get; }
        public double Distance { get; }
    }
}
