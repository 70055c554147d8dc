// Stand-in for the host API's FamilySymbol: a loadable family's type.
using System.Linq;
namespace Autodesk.Revit.DB
{
    public class FamilySymbol : ElementType
    {
        public bool IsActive { get => Get("active") != "false"; }
        public void Activate() { Set("active", "true"); }
        public Family Family => Document?.Elements.Values.OfType<Family>().FirstOrDefault(f => f.Name == FamilyName);
    }
}
