// Stand-in for the host API's LinkElementId: an element of this model, or of a link (the link instance and the
// element's id in the linked model).
namespace Autodesk.Revit.DB
{
    public class LinkElementId
    {
        public LinkElementId(ElementId hostElementId) { HostElementId = hostElementId; LinkInstanceId = LinkedElementId = ElementId.InvalidElementId; }
        public LinkElementId(ElementId linkInstanceId, ElementId linkedElementId) { HostElementId = ElementId.InvalidElementId; LinkInstanceId = linkInstanceId; LinkedElementId = linkedElementId; }
        public ElementId HostElementId { get; } public ElementId LinkInstanceId { get; } public ElementId LinkedElementId { get; }
    }
}
