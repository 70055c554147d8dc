// Stand-in for the host API's Wall: an element on a location line.
namespace Autodesk.Revit.DB
{
    public class Wall : Element
    {
        public WallType WallType => Document?.GetElement(GetTypeId()) as WallType;
        public double Width => GetDouble("width");
    }
}
