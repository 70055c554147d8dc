// Stand-in for the host API's PipingSystemType: a pipe system type (its classification is a model-file value).
namespace Autodesk.Revit.DB.Plumbing
{
    public class PipingSystemType : ElementType
    {
        public MEPSystemClassification SystemClassification => (MEPSystemClassification)System.Enum.Parse(typeof(MEPSystemClassification), Get("classification") ?? "UndefinedSystemClassification");
    }
}
