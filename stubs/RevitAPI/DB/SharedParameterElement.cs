// Stand-in for the host API's SharedParameterElement: a shared parameter known to the document ("guid" attribute).
namespace Autodesk.Revit.DB
{
    public class SharedParameterElement : Element
    {
        public System.Guid GuidValue => new System.Guid(Get("guid"));
        public InternalDefinition GetDefinition() => new InternalDefinition(Name);
    }
}
