// Stand-in for the host API's Room.
namespace Autodesk.Revit.DB.Architecture { public class Room : SpatialElement { } }
