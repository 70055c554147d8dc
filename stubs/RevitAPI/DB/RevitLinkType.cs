// Stand-in for the host API's RevitLinkType: the type of a model link (category OST_RvtLinks); its name is the linked file's name.
namespace Autodesk.Revit.DB
{
    public class RevitLinkType : ElementType
    {
        protected internal RevitLinkType() { }
    }
}
