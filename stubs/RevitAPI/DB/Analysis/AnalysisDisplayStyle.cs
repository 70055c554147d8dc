// Stand-in for the host API's AnalysisDisplayStyle: a named style of analysis display, an element of the model (its
// settings are not kept).
using System.Linq;
namespace Autodesk.Revit.DB.Analysis
{
    public class AnalysisDisplayStyle : Element
    {
        protected internal AnalysisDisplayStyle() { }
        public static ElementId FindByName(Document document, string name) => document.Elements.Values.OfType<AnalysisDisplayStyle>().FirstOrDefault(s => s.Name == name)?.Id ?? ElementId.InvalidElementId;
        public static AnalysisDisplayStyle CreateAnalysisDisplayStyle(Document document, string name, AnalysisDisplayColoredSurfaceSettings coloredSurfaceSettings, AnalysisDisplayColorSettings colorSettings, AnalysisDisplayLegendSettings legendSettings) =>
            document.AddElement(new AnalysisDisplayStyle(), BuiltInCategory.INVALID, name);
        public void SetColoredSurfaceSettings(AnalysisDisplayColoredSurfaceSettings settings) { }
        public void SetColorSettings(AnalysisDisplayColorSettings settings) { }
        public void SetLegendSettings(AnalysisDisplayLegendSettings settings) { }
    }
}
