// Stand-in for the host API's OverrideGraphicSettings: how a view shows one element (kept as text by the view).
namespace Autodesk.Revit.DB
{
    public class OverrideGraphicSettings
    {
        internal string Line, Fill; internal bool Halftone;
        static string Text(Color c) => c.Red + "," + c.Green + "," + c.Blue;
        public OverrideGraphicSettings SetProjectionLineColor(Color color) { Line = Text(color); return this; }
        public OverrideGraphicSettings SetSurfaceForegroundPatternColor(Color color) { Fill = Text(color); return this; }
        public OverrideGraphicSettings SetHalftone(bool halftone) { Halftone = halftone; return this; }
        internal string Describe() => $"line={Line};fill={Fill};halftone={Halftone}";
    }
}
