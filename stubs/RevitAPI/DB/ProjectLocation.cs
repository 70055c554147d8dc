// Stand-in for the host API's ProjectLocation: a named site; the shared coordinates of the model's origin are its
// model-file values (eastWest, northSouth, elevation, angle).
namespace Autodesk.Revit.DB
{
    public class ProjectLocation : Element
    {
        public ProjectPosition GetProjectPosition(XYZ point) =>
            new ProjectPosition(GetDouble("eastWest") + point.X, GetDouble("northSouth") + point.Y, GetDouble("elevation") + point.Z, GetDouble("angle"));
    }
}
