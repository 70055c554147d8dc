// Stand-in for the host API's Reference: a reference to an element (or to an element inside a link), with the point where a ray or a pick met it.
namespace Autodesk.Revit.DB
{
    public class Reference
    {
        public Reference(Element element) { ElementId = element.Id; }
        internal Reference(ElementId id, XYZ point) { ElementId = id; GlobalPoint = point; }
        public ElementId ElementId { get; internal set; }
        public ElementId LinkedElementId { get; internal set; } = ElementId.InvalidElementId;
        public XYZ GlobalPoint { get; internal set; }
        /// <summary>The same element seen through a link instance: the link is the element, the original its linked element.</summary>
        public Reference CreateLinkReference(RevitLinkInstance instance) => new Reference(instance.Id, GlobalPoint) { LinkedElementId = ElementId };
    }
}
