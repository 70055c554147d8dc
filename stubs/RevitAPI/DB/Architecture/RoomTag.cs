// Stand-in for the host API's RoomTag: a room's tag in a view (the room, in this model or a link, is a model-file
// value: "room", and "link" for a linked room).
namespace Autodesk.Revit.DB.Architecture
{
    public class RoomTag : Element
    {
        public LinkElementId TaggedRoomId => Get("link") == null ? new LinkElementId(new ElementId((long)GetDouble("room"))) : new LinkElementId(new ElementId((long)GetDouble("link")), new ElementId((long)GetDouble("room")));
        public Room Room => Get("link") == null ? Document.GetElement(TaggedRoomId.HostElementId) as Room : null;
        /// <summary>The tagged room is gone (a linked room counts as present while its link is loaded).</summary>
        public bool IsOrphaned => Get("link") == null ? Room == null : (Document.GetElement(TaggedRoomId.LinkInstanceId) as RevitLinkInstance)?.GetLinkDocument()?.GetElement(TaggedRoomId.LinkedElementId) == null;
        /// <summary>The tag sits inside its (host) room's box.</summary>
        public bool IsInRoom { get { var p = TagHeadPosition; var b = (Room ?? (Document.GetElement(TaggedRoomId.LinkInstanceId) as RevitLinkInstance)?.GetLinkDocument()?.GetElement(TaggedRoomId.LinkedElementId))?.Box; return p != null && b != null && b.Min.X <= p.X && p.X <= b.Max.X && b.Min.Y <= p.Y && p.Y <= b.Max.Y; } }
        public XYZ TagHeadPosition { get => (Location as LocationPoint)?.Point; set => ((LocationPoint)Location).Point = value; }
    }
}
