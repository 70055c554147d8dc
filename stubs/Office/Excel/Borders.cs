// Stand-in for Excel's Borders: a cell's edges, by XlBordersIndex (xlEdgeLeft 7, xlEdgeTop 8, xlEdgeBottom 9, xlEdgeRight 10).
using System;
using ClosedXML.Excel;
namespace Microsoft.Office.Interop.Excel
{
    public class Borders
    {
        readonly IXLBorder b;
        internal Borders(IXLBorder border) { b = border; }
        public Border this[object Index]
        {
            get
            {
                switch (Convert.ToInt32(Index))
                {
                    case 7: return new Border(b.LeftBorder, b.LeftBorderColor);
                    case 8: return new Border(b.TopBorder, b.TopBorderColor);
                    case 9: return new Border(b.BottomBorder, b.BottomBorderColor);
                    case 10: return new Border(b.RightBorder, b.RightBorderColor);
                    default: throw new ArgumentOutOfRangeException(nameof(Index));
                }
            }
        }
    }
}
