// Stand-in for the host API's Instance: a placed element with its own transform (links sit at the host's origin).
namespace Autodesk.Revit.DB
{
    public class Instance : Element
    {
        public Transform GetTotalTransform() => Transform.Identity;
        public Transform GetTransform() => Transform.Identity;
    }
}
