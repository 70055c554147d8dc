// Stand-in for the host API's ViewFamilyType: a view type (its family is a model-file value, "viewFamily").
namespace Autodesk.Revit.DB
{
    public class ViewFamilyType : ElementType
    {
        public ViewFamily ViewFamily => (ViewFamily)System.Enum.Parse(typeof(ViewFamily), Get("viewFamily") ?? "FloorPlan");
    }
}
