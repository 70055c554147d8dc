// Stand-in for the host API's ScheduleDefinition: what a schedule lists (its category is a model-file value,
// "scheduleCategory").
namespace Autodesk.Revit.DB
{
    public class ScheduleDefinition
    {
        internal ScheduleDefinition(ElementId categoryId) { CategoryId = categoryId; }
        public ElementId CategoryId { get; }
        internal ViewSchedule Owner;
        string[] Fields => (Owner?.Get("fields") ?? "").Split(new[] { '|' }, System.StringSplitOptions.RemoveEmptyEntries);
        public int GetFieldCount() => Fields.Length;
        public System.Collections.Generic.IList<ScheduleFieldId> GetFieldOrder() => System.Linq.Enumerable.ToList(System.Linq.Enumerable.Select(Fields, (f, i) => new ScheduleFieldId(i)));
        public ScheduleField GetField(ScheduleFieldId fieldId) => new ScheduleField(Fields[fieldId.IntegerValue], Owner?.Document);
        public ScheduleField GetField(int index) => new ScheduleField(Fields[index], Owner?.Document);
    }
}
