// Stand-in for the host API's BasePoint: the project base point, or the survey point when shared ("shared": true);
// its position is its location point.
namespace Autodesk.Revit.DB
{
    public class BasePoint : Element
    {
        public bool IsShared => Get("shared") == "true";
        /// <summary>Its position in shared coordinates ("shared position" x,y,z; the position when not given).</summary>
        public XYZ SharedPosition => XYZ.Parse(Get("sharedPosition")) ?? Position;
        public XYZ Position => (Location as LocationPoint)?.Point ?? XYZ.Zero;
    }
}
