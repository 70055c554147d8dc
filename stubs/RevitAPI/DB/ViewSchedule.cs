// Stand-in for the host API's ViewSchedule: a schedule view (its columns are the model-file value "fields", names split by '|').
namespace Autodesk.Revit.DB
{
    public class ViewSchedule : View
    {
        public ScheduleDefinition Definition => new ScheduleDefinition(Get("scheduleCategory") == null ? ElementId.InvalidElementId
            : new ElementId((BuiltInCategory)System.Enum.Parse(typeof(BuiltInCategory), Get("scheduleCategory")))) { Owner = this };
    }
}
