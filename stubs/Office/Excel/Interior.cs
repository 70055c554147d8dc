// Stand-in for Excel's Interior: a cell's fill (read from its ClosedXML style).
using ClosedXML.Excel;
namespace Microsoft.Office.Interop.Excel
{
    public class Interior
    {
        readonly IXLFill f;
        internal Interior(IXLFill fill) { f = fill; }
        /// <summary>xlPatternNone (-4142) for no fill, else xlSolid (1).</summary>
        public int Pattern => f.PatternType == XLFillPatternValues.None ? -4142 : 1;
        /// <summary>The fill colour as Excel gives it (white, 16777215, when there is none).</summary>
        public int Color => f.PatternType == XLFillPatternValues.None ? 16777215 : Border.ToExcel(f.BackgroundColor);
    }
}
