// Stand-in for the host API's AnalysisDisplayColoredSurfaceSettings.
namespace Autodesk.Revit.DB.Analysis
{
    public class AnalysisDisplayColoredSurfaceSettings
    {
        public bool ShowGridLines { get; set; }
        public Color GridColor { get; set; }
        public int Transparency { get; set; }
    }
}
