// Stand-in for the host API's FamilyInstance: a placed family (fixtures, equipment, windows...).
namespace Autodesk.Revit.DB
{
    public class FamilyInstance : Element
    {
        public FamilySymbol Symbol { get => Document?.GetElement(GetTypeId()) as FamilySymbol; set => ChangeTypeId(value.Id); }
        public Element Host => Document?.GetElement(new ElementId((long)GetDouble("host")));
    }
}
