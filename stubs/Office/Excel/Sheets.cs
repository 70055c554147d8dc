// Stand-in for Excel's Sheets (Workbook.Worksheets): the worksheets of a workbook, numbered from 1.
using System;
using System.Collections;
using System.Linq;
namespace Microsoft.Office.Interop.Excel
{
    public class Sheets : IEnumerable
    {
        readonly Workbook wb;
        internal Sheets(Workbook wb) { this.wb = wb; }
        public Worksheet this[object Index] => wb.Wrap(Index is string s ? wb.Book.Worksheet(s) : wb.Book.Worksheet(Convert.ToInt32(Index)));
        public IEnumerator GetEnumerator() => wb.Book.Worksheets.Select(wb.Wrap).ToList().GetEnumerator();
    }
}
