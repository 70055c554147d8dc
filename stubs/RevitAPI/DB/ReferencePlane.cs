// Stand-in for the host API's ReferencePlane: a reference plane through two points, in a view.
namespace Autodesk.Revit.DB
{
    public class ReferencePlane : Element
    {
        protected internal ReferencePlane() { }
        public Reference GetReference() => new Reference(this);
    }
}
