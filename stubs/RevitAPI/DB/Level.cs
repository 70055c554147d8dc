// Stand-in for the host API's Level: a named elevation.
namespace Autodesk.Revit.DB
{
    public class Level : Element
    {
        public double Elevation { get => GetDouble("elevation"); set => Set("elevation", value); }
        public double ProjectElevation => Elevation;
    }
}
