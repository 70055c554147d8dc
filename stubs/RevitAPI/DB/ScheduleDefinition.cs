// Stand-in for the host API's ScheduleDefinition: what a schedule lists (its category is a model-file value,
// "scheduleCategory").
namespace Autodesk.Revit.DB
{
    public class ScheduleDefinition
    {
        internal ScheduleDefinition(ElementId categoryId) { CategoryId = categoryId; }
        public ElementId CategoryId { get; }
    }
}
