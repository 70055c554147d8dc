// Stand-in for the host API's ScheduleFieldId: the place of a field in a schedule.
namespace Autodesk.Revit.DB
{
    public class ScheduleFieldId
    {
        internal ScheduleFieldId(int index) { IntegerValue = index; }
        public int IntegerValue { get; }
        public override bool Equals(object obj) => obj is ScheduleFieldId f && f.IntegerValue == IntegerValue;
        public override int GetHashCode() => IntegerValue;
    }
}
