// Stand-in for the host API's TagOrientation: which way a tag reads.
namespace Autodesk.Revit.DB
{
    public enum TagOrientation { Horizontal, Vertical, AnyModelDirection }
}
