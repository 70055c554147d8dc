// Stand-in for the host API's ElementType: a type element (wall type, family symbol...).
namespace Autodesk.Revit.DB
{
    public class ElementType : Element
    {
        public string FamilyName => Get("familyName") ?? "";
    }
}
