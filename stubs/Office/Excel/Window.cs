// Stand-in for Excel's Window: a workbook's window, only shown or hidden (no screen here).
namespace Microsoft.Office.Interop.Excel
{
    public class Window
    {
        public bool Visible { get; set; } = true;
    }
}
