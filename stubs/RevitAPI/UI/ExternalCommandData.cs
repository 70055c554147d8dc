// Stand-in for the host API's ExternalCommandData: what the host hands a command.
using System.Collections.Generic;
using Autodesk.Revit.DB;
namespace Autodesk.Revit.UI
{
    public class ExternalCommandData
    {
        internal ExternalCommandData(UIApplication app) { Application = app; }
        public UIApplication Application { get; }
        public View View => Application.ActiveUIDocument?.Document.ActiveView;
        public IDictionary<string, string> JournalData { get; } = new Dictionary<string, string>();
    }
}
