// Stand-in for Excel's Worksheet: one sheet of a workbook (a ClosedXML worksheet); its cells are reached as Ranges.
using System;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text.RegularExpressions;
using ClosedXML.Excel;
namespace Microsoft.Office.Interop.Excel
{
    public class Worksheet
    {
        internal readonly IXLWorksheet Sheet;
        internal Worksheet(Workbook wb, IXLWorksheet ws) { Parent = wb; Sheet = ws; }
        internal readonly Workbook Parent;
        public string Name { get => Sheet.Name; set => Sheet.Name = value; }
        public int Index => Sheet.Position;
        public void Activate() => Sheet.SetTabActive();
        /// <summary>A1-style address ("K5", "$A$1:$C$9", "=Sheet2!A5:C9"), a named range, a Range, or two corners.</summary>
        public Range Range(object Cell1, object Cell2 = null)
        {
            var a = Resolve(Cell1);
            if (Cell2 == null || Cell2 is System.Reflection.Missing) return a;
            var b = Resolve(Cell2);
            return new Range(a.Worksheet, Math.Min(a.Row, b.Row), Math.Min(a.Column, b.Column), Math.Max(a.LastRow, b.LastRow), Math.Max(a.LastColumn, b.LastColumn));
        }
        /// <summary>Lets VB write sheet("K5") and sheet("A1", Missing.Value) for Range.</summary>
        public Range this[object Cell1, object Cell2 = null] => Range(Cell1, Cell2);
        internal Range Area(IXLRangeAddress ad) =>
            new Range(this, ad.FirstAddress.RowNumber, ad.FirstAddress.ColumnNumber, ad.LastAddress.RowNumber, ad.LastAddress.ColumnNumber);

        static readonly Regex A1 = new Regex(@"^([A-Z]{0,3})(\d*)(?::([A-Z]{0,3})(\d*))?$", RegexOptions.IgnoreCase);
        Range Resolve(object cell)
        {
            if (cell is Range r) return r;
            var a = Convert.ToString(cell).Trim().TrimStart('=');
            var ws = this;
            int bang = a.LastIndexOf('!');
            if (bang >= 0) { ws = Parent.Worksheets[a.Substring(0, bang).Trim('\'')]; a = a.Substring(bang + 1); }
            if (ws.Sheet.DefinedNames.TryGetValue(a, out var dn) || Parent.Book.DefinedNames.TryGetValue(a, out dn))
                return Parent.Worksheets[dn.Ranges.First().Worksheet.Name].Area(dn.Ranges.First().RangeAddress);
            var m = A1.Match(a.Replace("$", ""));
            if (!m.Success || a.Length == 0 || (m.Groups[1].Length == 0) != (m.Groups[2].Length == 0) && !a.Contains(":"))
                throw new COMException("Exception from HRESULT: 0x800A03EC", unchecked((int)0x800A03EC));
            int Col(Group g, int dflt) => g.Length > 0 ? XLHelper.GetColumnNumberFromLetter(g.Value) : dflt;
            int Row(Group g, int dflt) => g.Length > 0 ? int.Parse(g.Value) : dflt;
            int c1 = Col(m.Groups[1], 1), r1 = Row(m.Groups[2], 1);
            bool pair = m.Groups[3].Success;
            int c2 = pair ? Col(m.Groups[3], XLHelper.MaxColumnNumber) : c1, r2 = pair ? Row(m.Groups[4], XLHelper.MaxRowNumber) : r1;
            return new Range(ws, r1, c1, r2, c2);
        }
    }
}
