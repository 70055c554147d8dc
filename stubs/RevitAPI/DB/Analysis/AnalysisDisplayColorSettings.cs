// Stand-in for the host API's AnalysisDisplayColorSettings.
using System.Collections.Generic;
namespace Autodesk.Revit.DB.Analysis
{
    public class AnalysisDisplayColorSettings
    {
        public AnalysisDisplayStyleColorSettingsType ColorSettingsType { get; set; }
        public Color MaxColor { get; set; }
        public Color MinColor { get; set; }
        public void SetIntermediateColors(IList<AnalysisDisplayColorEntry> map) { }
    }
}
