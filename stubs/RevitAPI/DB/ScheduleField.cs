// Stand-in for the host API's ScheduleField: a column of a schedule, showing the parameter of its name.
namespace Autodesk.Revit.DB
{
    public class ScheduleField
    {
        readonly string name; readonly Document doc;
        internal ScheduleField(string name, Document doc) { this.name = name; this.doc = doc; }
        public string GetName() => name;
        public string ColumnHeading => name;
        public SchedulableField GetSchedulableField() => new SchedulableField(name, doc);
    }
}
