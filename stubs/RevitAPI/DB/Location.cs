// Stand-in for the host API's Location: where an element stands.
namespace Autodesk.Revit.DB
{
    public class Location
    {
        internal Element Owner;
        public virtual bool Move(XYZ translation) { return false; }
    }
}
