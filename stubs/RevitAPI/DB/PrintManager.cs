// Stand-in for the host API's PrintManager: the print settings of a document.
namespace Autodesk.Revit.DB
{
    public class PrintManager
    {
        internal PrintManager(Document doc) { ViewSheetSetting = new ViewSheetSetting(doc); }
        public PrintRange PrintRange { get; set; }
        public ViewSheetSetting ViewSheetSetting { get; }
    }
}
