// Stand-in for the host API's Wall: an element on a location line.
using System.Linq;
namespace Autodesk.Revit.DB
{
    public class Wall : Element
    {
        public WallType WallType => Document?.GetElement(GetTypeId()) as WallType;
        public double Width => GetDouble("width");
        public static Wall Create(Document document, Curve curve, ElementId levelId, bool structural)
        {
            var w = document.AddElement(new Wall(), BuiltInCategory.OST_Walls, "Wall");
            w.LevelId = levelId; w.location = new LocationCurve(curve) { Owner = w };
            w.TypeIdValue = document.Elements.Values.OfType<WallType>().FirstOrDefault()?.Id ?? ElementId.InvalidElementId;
            return w;
        }
    }
}
