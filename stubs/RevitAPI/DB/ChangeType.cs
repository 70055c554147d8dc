// Stand-in for the host API's ChangeType: which kind of change fires a trigger (addition or any).
namespace Autodesk.Revit.DB
{
    public class ChangeType
    {
        internal ChangeType(bool additionOnly) { AdditionOnly = additionOnly; }
        internal bool AdditionOnly { get; }
    }
}
