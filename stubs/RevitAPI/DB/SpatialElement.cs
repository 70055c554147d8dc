// Stand-in for the host API's SpatialElement: a room, space or area, numbered and named by its parameters.
namespace Autodesk.Revit.DB
{
    public class SpatialElement : Element
    {
        public string Number { get => get_Parameter(BuiltInParameter.ROOM_NUMBER)?.AsString() ?? Get("number") ?? ""; set { var p = get_Parameter(BuiltInParameter.ROOM_NUMBER); if (p != null) p.Set(value); else Set("number", value); } }
        public double Area => Box == null ? 0 : (Box.Max.X - Box.Min.X) * (Box.Max.Y - Box.Min.Y);
        public Level Level => Document?.GetElement(LevelId) as Level;
    }
}
