// Stand-in for the host API's FabricationPart: a fabrication part (its origin is its point location).
namespace Autodesk.Revit.DB
{
    public class FabricationPart : Element
    {
        protected internal FabricationPart() { }
        public XYZ Origin => (Location as LocationPoint)?.Point;
    }
}
