// Stand-in for the host API's CurveElement: a line element of the model (its curve is its location); its line
// style is a GraphicsStyle of the model ("lineStyle": id).
namespace Autodesk.Revit.DB
{
    public class CurveElement : Element
    {
        public Curve GeometryCurve => (location as LocationCurve)?.Curve;
        public Element LineStyle
        {
            get => Document?.GetElement(new ElementId((long)GetDouble("lineStyle")));
            set => Set("lineStyle", value?.Id.Value ?? -1);
        }
    }
}
