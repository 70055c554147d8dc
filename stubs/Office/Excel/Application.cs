// Stand-in for Excel's Application: what CreateObject("Excel.Application") makes (by its ProgId); it opens real
// .xlsx workbooks through ClosedXML and has no window.
using System.Linq;
using System.Runtime.InteropServices;
namespace Microsoft.Office.Interop.Excel
{
    [ProgId("Excel.Application")]
    public class Application
    {
        public Application() { Workbooks = new Workbooks(this); }
        public Workbooks Workbooks { get; }
        public bool Visible { get; set; }
        public bool ScreenUpdating { get; set; } = true;
        public bool DisplayAlerts { get; set; } = true;
        public bool AskToUpdateLinks { get; set; } = true;
        public int AutomationSecurity { get; set; } = 1;
        public XlWindowState WindowState { get; set; } = XlWindowState.xlNormal;
        public void Goto(object Reference = null, object Scroll = null) => (Reference as Range)?.Select();
        /// <summary>Closes every workbook without saving, as Excel does with DisplayAlerts off.</summary>
        public void Quit() { foreach (var wb in Workbooks.List.ToArray()) wb.Close(false); }
    }
}
