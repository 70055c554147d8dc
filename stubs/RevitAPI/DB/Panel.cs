// Stand-in for the host API's Panel: a curtain panel.
namespace Autodesk.Revit.DB
{
    public class Panel : FamilyInstance
    {
        protected internal Panel() { }
        public Transform Transform => GetTotalTransform();
    }
}
