// Stand-in for the host API's SpaceTag: a space's tag in a view (the space is a model-file value, "space").
namespace Autodesk.Revit.DB.Mechanical
{
    public class SpaceTag : Element
    {
        public Space Space => Document.GetElement(new ElementId((long)GetDouble("space"))) as Space;
        public bool IsOrphaned => Space == null;
        public XYZ TagHeadPosition { get => (Location as LocationPoint)?.Point; set => ((LocationPoint)Location).Point = value; }
    }
}
