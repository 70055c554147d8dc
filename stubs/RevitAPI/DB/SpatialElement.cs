// Stand-in for the host API's SpatialElement: a room, space or area, numbered and named by its parameters.
namespace Autodesk.Revit.DB
{
    public class SpatialElement : Element
    {
        public string Number { get => get_Parameter(BuiltInParameter.ROOM_NUMBER)?.AsString() ?? Get("number") ?? ""; set { var p = get_Parameter(BuiltInParameter.ROOM_NUMBER); if (p != null) p.Set(value); else Set("number", value); } }
        public double Area => Box == null ? 0 : (Box.Max.X - Box.Min.X) * (Box.Max.Y - Box.Min.Y);
        public Level Level => Document?.GetElement(LevelId) as Level;
        /// <summary>The level the room reaches up to ("upperLimit": its id), with the offsets from the levels.</summary>
        public Level UpperLimit { get => Document?.GetElement(new ElementId((long)(Get("upperLimit") == null ? -1 : GetDouble("upperLimit")))) as Level; set => Set("upperLimit", value?.Id ?? ElementId.InvalidElementId); }
        public double BaseOffset { get => GetDouble("baseOffset"); set => Set("baseOffset", value); }
        public double LimitOffset { get => Get("limitOffset") == null ? 8 : GetDouble("limitOffset"); set => Set("limitOffset", value); }
    }
}
