// Stand-in for Excel's Border: one edge of a cell (read from its ClosedXML style).
using ClosedXML.Excel;
namespace Microsoft.Office.Interop.Excel
{
    public class Border
    {
        readonly XLBorderStyleValues style; readonly XLColor color;
        internal Border(XLBorderStyleValues style, XLColor color) { this.style = style; this.color = color; }
        /// <summary>xlNone (-4142), xlDouble (-4119), xlDash (-4115), xlDot (-4118) or xlContinuous (1).</summary>
        public int LineStyle => style == XLBorderStyleValues.None ? -4142 : style == XLBorderStyleValues.Double ? -4119 :
            style.ToString().Contains("Dash") ? -4115 : style == XLBorderStyleValues.Dotted ? -4118 : 1;
        /// <summary>xlHairline (1), xlThin (2), xlMedium (-4138) or xlThick (4).</summary>
        public int Weight => style == XLBorderStyleValues.Hair ? 1 : style == XLBorderStyleValues.Thick ? 4 : style.ToString().StartsWith("Medium") ? -4138 : 2;
        public int Color => ToExcel(color);
        internal static int ToExcel(XLColor c)
        {
            try { var s = c.Color; return s.R + s.G * 256 + s.B * 65536; } catch { return 0; } // theme and indexed colours: black
        }
    }
}
