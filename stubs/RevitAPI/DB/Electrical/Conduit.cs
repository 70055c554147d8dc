// Stand-in for the host API's Conduit.
namespace Autodesk.Revit.DB.Electrical
{
    public class Conduit : MEPCurve
    {
        public static Conduit Create(Document document, ElementId conduitType, XYZ startPoint, XYZ endPoint, ElementId levelId) =>
            Make<Conduit>(document, BuiltInCategory.OST_Conduit, conduitType, levelId, startPoint, endPoint, BuiltInParameter.RBS_CONDUIT_DIAMETER_PARAM);
    }
}
