// Stand-in for the host API's ScheduleSheetInstance: a schedule placed on a sheet.
namespace Autodesk.Revit.DB
{
    public class ScheduleSheetInstance : Element
    {
        protected internal ScheduleSheetInstance() { }
        public bool IsTitleblockRevisionSchedule => Get("titleblockRevision") == "true";
    }
}
