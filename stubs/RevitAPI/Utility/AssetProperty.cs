// Stand-in for the host API's AssetProperty: the host's Utility namespace, which scripts import; nothing of it is used here.
namespace Autodesk.Revit.Utility
{
    public class AssetProperty
    {
    }
}
