// Stand-in for Excel's Font: the font of a cell (read from its ClosedXML style).
using ClosedXML.Excel;
namespace Microsoft.Office.Interop.Excel
{
    public class Font
    {
        readonly IXLFont f;
        internal Font(IXLFont font) { f = font; }
        public string Name => f.FontName;
        public double Size => f.FontSize;
        public bool Bold => f.Bold;
        public bool Italic => f.Italic;
        /// <summary>xlUnderlineStyleNone (-4142) or xlUnderlineStyleSingle (2).</summary>
        public int Underline => f.Underline == XLFontUnderlineValues.None ? -4142 : 2;
        /// <summary>The colour as Excel gives it: red + green * 256 + blue * 65536.</summary>
        public int Color => Border.ToExcel(f.FontColor);
    }
}
