// Stand-in for the host API's AnalysisDisplayColorEntry: a colour for a value.
namespace Autodesk.Revit.DB.Analysis
{
    public class AnalysisDisplayColorEntry
    {
        public AnalysisDisplayColorEntry(Color color, double value) { Color = color; Value = value; }
        public Color Color { get; }
        public double Value { get; }
    }
}
