// Stand-in for the host API's MEPCurve: a duct, pipe, conduit or cable tray run between two points.
namespace Autodesk.Revit.DB
{
    public class MEPCurve : Element
    {
        internal static T Make<T>(Document doc, BuiltInCategory bic, ElementId typeId, ElementId levelId, XYZ start, XYZ end, params BuiltInParameter[] sizes) where T : MEPCurve, new()
        {
            var c = doc.AddElement(new T(), bic, doc.GetElement(typeId)?.Name);
            c.TypeIdValue = typeId; c.LevelId = levelId ?? ElementId.InvalidElementId;
            c.location = new LocationCurve(Line.CreateBound(start, end)) { Owner = c };
            foreach (var p in sizes) c.AddParameter(p.ToString(), p == BuiltInParameter.RBS_DUCT_SYSTEM_TYPE_PARAM || p == BuiltInParameter.RBS_PIPING_SYSTEM_TYPE_PARAM ? StorageType.ElementId : StorageType.Double, null, p);
            return c;
        }
    }
}
