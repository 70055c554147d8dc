// Stand-in for the host API's LeaderEndCondition: how a tag's leader ends.
namespace Autodesk.Revit.DB
{
    public enum LeaderEndCondition { Attached, Free }
}
