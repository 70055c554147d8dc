// Stand-in for the host API's WorksetDefaultVisibilitySettings: whether a workset shows by default in views
// (the <workset visible> value of the model file).
using System.Linq;
namespace Autodesk.Revit.DB
{
    public class WorksetDefaultVisibilitySettings : Element
    {
        Document doc;
        public static WorksetDefaultVisibilitySettings GetWorksetDefaultVisibilitySettings(Document doc) => new WorksetDefaultVisibilitySettings { doc = doc };
        public bool IsWorksetVisible(WorksetId worksetId) => (string)doc.Extra.Elements("workset").FirstOrDefault(w => (int)w.Attribute("id") == worksetId.IntegerValue)?.Attribute("visible") != "false";
        public void SetWorksetVisibility(WorksetId worksetId, bool visible)
        {
            doc.CheckModifiable();
            doc.Extra.Elements("workset").First(w => (int)w.Attribute("id") == worksetId.IntegerValue).SetAttributeValue("visible", visible ? null : "false");
        }
    }
}
