// Stand-in for the host API's CableTray.
namespace Autodesk.Revit.DB.Electrical
{
    public class CableTray : MEPCurve
    {
        public static CableTray Create(Document document, ElementId cableTrayType, XYZ startPoint, XYZ endPoint, ElementId levelId) =>
            Make<CableTray>(document, BuiltInCategory.OST_CableTray, cableTrayType, levelId, startPoint, endPoint, BuiltInParameter.RBS_CABLETRAY_WIDTH_PARAM, BuiltInParameter.RBS_CABLETRAY_HEIGHT_PARAM);
    }
}
