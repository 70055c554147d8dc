// Stand-in for Excel's Range: a block of cells of a worksheet, read and written through ClosedXML.
using System;
using System.Runtime.CompilerServices;
using ClosedXML.Excel;
namespace Microsoft.Office.Interop.Excel
{
    public class Range
    {
        internal readonly int LastRow, LastColumn;
        readonly char kind; // 'c' cells, 'r' Rows, 'k' Columns
        internal Range(Worksheet ws, int r1, int c1, int r2, int c2, char kind = 'c')
        { Worksheet = ws; Row = r1; Column = c1; LastRow = r2; LastColumn = c2; this.kind = kind; }
        public Worksheet Worksheet { get; }
        internal readonly int Row, Column;
        int RowCount => LastRow - Row + 1;
        int ColumnCount => LastColumn - Column + 1;
        public int Count => kind == 'r' ? RowCount : kind == 'k' ? ColumnCount : RowCount * ColumnCount;
        public Range Rows => new Range(Worksheet, Row, Column, LastRow, LastColumn, 'r');
        public Range Columns => new Range(Worksheet, Row, Column, LastRow, LastColumn, 'k');
        public Range Cells => new Range(Worksheet, Row, Column, LastRow, LastColumn);

        /// <summary>Value of one cell, or a 1-based [rows, columns] array for a block; setting it fills every cell.
        /// An indexed property as in Excel, so VB may write both rng.Value and rng.Value(Missing.Value).</summary>
        [IndexerName("Value")]
        public object this[object RangeValueDataType = null] { get => Get(); set => Set(value); }
        /// <summary>The cell at (row, column) counted from this range's top-left cell: rng.Cells(r, c).</summary>
        [IndexerName("Value")]
        public Range this[object RowIndex, object ColumnIndex]
        {
            get
            {
                int r = Row + Convert.ToInt32(RowIndex) - 1, c = Column + Convert.ToInt32(ColumnIndex) - 1;
                return new Range(Worksheet, r, c, r, c);
            }
        }
        public string NumberFormat
        {
            get => Cell(Row, Column).Style.NumberFormat.Format;
            set => Area.Style.NumberFormat.Format = value;
        }
        public void Select() { }

        // Layout and formats of the top-left cell, in points as Excel gives them (a column of width w characters is
        // w * 7 + 5 pixels of 0.75 pt). Calls are serialized per workbook, as Excel serves its callers one at a time.
        T Read<T>(Func<IXLCell, T> f) { lock (Worksheet.Parent) return f(Cell(Row, Column)); }
        static double ColumnPoints(IXLWorksheet ws, int c) => ws.Column(c).IsHidden ? 0 : Math.Truncate(ws.Column(c).Width * 7 + 5) * 0.75;
        public string Text => Read(c => c.GetFormattedString());
        public double Left { get { lock (Worksheet.Parent) { double x = 0; for (int c = 1; c < Column; c++) x += ColumnPoints(Worksheet.Sheet, c); return x; } } }
        public double Top { get { lock (Worksheet.Parent) { double y = 0; for (int r = 1; r < Row; r++) y += Worksheet.Sheet.Row(r).Height; return y; } } }
        public double Width { get { lock (Worksheet.Parent) { double w = 0; for (int c = Column; c <= LastColumn; c++) w += ColumnPoints(Worksheet.Sheet, c); return w; } } }
        public double Height { get { lock (Worksheet.Parent) { double h = 0; for (int r = Row; r <= LastRow; r++) h += Worksheet.Sheet.Row(r).Height; return h; } } }
        /// <summary>The merged block the cell belongs to, or the cell itself.</summary>
        public Range MergeArea => Read(c => c.IsMerged() ? Worksheet.Area(c.MergedRange().RangeAddress) : new Range(Worksheet, Row, Column, Row, Column));
        /// <summary>xlGeneral (1), xlLeft (-4131), xlCenter (-4108) or xlRight (-4152).</summary>
        public int HorizontalAlignment => Read(c => { var h = c.Style.Alignment.Horizontal; return h == XLAlignmentHorizontalValues.Left ? -4131 : h == XLAlignmentHorizontalValues.Right ? -4152 : h == XLAlignmentHorizontalValues.General ? 1 : -4108; });
        /// <summary>xlTop (-4160), xlCenter (-4108) or xlBottom (-4107).</summary>
        public int VerticalAlignment => Read(c => { var v = c.Style.Alignment.Vertical; return v == XLAlignmentVerticalValues.Top ? -4160 : v == XLAlignmentVerticalValues.Center ? -4108 : -4107; });
        /// <summary>Text angle in degrees (up positive), or xlVertical (-4166) for stacked letters.</summary>
        public int Orientation => Read(c => { var t = c.Style.Alignment.TextRotation; return t <= 90 ? t : t <= 180 ? 90 - t : -4166; });
        public Font Font => Read(c => new Font(c.Style.Font));
        public Borders Borders => Read(c => new Borders(c.Style.Border));
        public Interior Interior => Read(c => new Interior(c.Style.Fill));
        /// <summary>Empties the cells and drops their formats.</summary>
        public void Clear() => Area.Clear();
        /// <summary>Deletes the cells and moves those below up.</summary>
        public void Delete(object Shift = null) => Area.Delete(XLShiftDeletedCells.ShiftCellsUp);

        IXLRange Area => Worksheet.Sheet.Range(Row, Column, LastRow, LastColumn);
        IXLCell Cell(int r, int c) => Worksheet.Sheet.Cell(r, c);
        object Get()
        {
            if (RowCount == 1 && ColumnCount == 1) return Read(Cell(Row, Column));
            var a = Array.CreateInstance(typeof(object), new[] { RowCount, ColumnCount }, new[] { 1, 1 });
            int lastR = Math.Min(LastRow, Worksheet.Sheet.LastRowUsed()?.RowNumber() ?? 0);
            int lastC = Math.Min(LastColumn, Worksheet.Sheet.LastColumnUsed()?.ColumnNumber() ?? 0);
            for (int r = Row; r <= lastR; r++)
                for (int c = Column; c <= lastC; c++)
                    a.SetValue(Read(Cell(r, c)), r - Row + 1, c - Column + 1);
            return a;
        }
        static object Read(IXLCell cell)
        {
            var v = cell.Value;
            switch (v.Type)
            {
                case XLDataType.Blank: return null;
                case XLDataType.Boolean: return v.GetBoolean();
                case XLDataType.Number: return v.GetNumber();
                case XLDataType.Text: return v.GetText();
                case XLDataType.DateTime: return v.GetDateTime();
                case XLDataType.TimeSpan: return v.GetUnifiedNumber();
                default: return v.ToString();
            }
        }
        void Set(object v)
        {
            for (int r = Row; r <= LastRow; r++)
                for (int c = Column; c <= LastColumn; c++)
                    Cell(r, c).Value = v == null || v is DBNull || v as string == "" ? Blank.Value : XLCellValue.FromObject(v);
        }
    }
}
