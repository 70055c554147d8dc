// Stand-in for the host API's Floor: a floor.
namespace Autodesk.Revit.DB
{
    public class Floor : Element
    {
        protected internal Floor() { }
    }
}
