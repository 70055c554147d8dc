// Stand-in for the host API's AnalysisDisplayLegendSettings.
namespace Autodesk.Revit.DB.Analysis
{
    public class AnalysisDisplayLegendSettings
    {
        public int NumberOfSteps { get; set; }
        public double ColorRangeHeight { get; set; }
        public bool ShowLegend { get; set; }
    }
}
