// Stand-in for the host API's ViewPlan: a plan view (or a plan view template).
namespace Autodesk.Revit.DB { public class ViewPlan : View
    {
        public PlanViewRange GetViewRange() => new PlanViewRange(this);
        /// <summary>A plan of the level, of the kind the view family type makes.</summary>
        public static ViewPlan Create(Document document, ElementId viewFamilyTypeId, ElementId levelId)
        {
            var vft = document.GetElement(viewFamilyTypeId) as ViewFamilyType;
            var kind = vft?.ViewFamily == ViewFamily.CeilingPlan ? ViewType.CeilingPlan : vft?.ViewFamily == ViewFamily.StructuralPlan ? ViewType.EngineeringPlan : vft?.ViewFamily == ViewFamily.AreaPlan ? ViewType.AreaPlan : ViewType.FloorPlan;
            return Make(new ViewPlan(), document, viewFamilyTypeId, (Level)document.GetElement(levelId), null, kind);
        }
    }
 }
