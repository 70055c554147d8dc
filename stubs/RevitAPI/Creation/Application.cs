// Stand-in for the host API's Application: makes free-standing objects (geometry options).
namespace Autodesk.Revit.Creation
{
    public class Application
    {
        public DB.Options NewGeometryOptions() => new DB.Options();
        public DB.CategorySet NewCategorySet() => new DB.CategorySet();
        public DB.InstanceBinding NewInstanceBinding(DB.CategorySet categorySet) => new DB.InstanceBinding(categorySet);
        public DB.TypeBinding NewTypeBinding(DB.CategorySet categorySet) => new DB.TypeBinding(categorySet);
    }
}
