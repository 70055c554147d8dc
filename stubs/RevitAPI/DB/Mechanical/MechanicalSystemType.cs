// Stand-in for the host API's MechanicalSystemType: a duct system type (its classification is a model-file value).
namespace Autodesk.Revit.DB.Mechanical
{
    public class MechanicalSystemType : ElementType
    {
        public MEPSystemClassification SystemClassification => (MEPSystemClassification)System.Enum.Parse(typeof(MEPSystemClassification), Get("classification") ?? "UndefinedSystemClassification");
    }
}
