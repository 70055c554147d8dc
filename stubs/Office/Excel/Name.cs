// Stand-in for Excel's Name: a named range of the workbook (a ClosedXML defined name).
using System.Linq;
using ClosedXML.Excel;
namespace Microsoft.Office.Interop.Excel
{
    public interface Name
    {
        string Name { get; }
        string RefersTo { get; }
        Range RefersToRange { get; }
        bool Visible { get; set; }
    }

    class DefinedName : Name
    {
        readonly Workbook wb; readonly IXLDefinedName dn; readonly string sheet;
        internal DefinedName(Workbook wb, IXLDefinedName dn, string sheet) { this.wb = wb; this.dn = dn; this.sheet = sheet; }
        public string Name => sheet == null ? dn.Name : sheet + "!" + dn.Name;
        public string RefersTo => "=" + dn.RefersTo;
        public Range RefersToRange => wb.Worksheets[dn.Ranges.First().Worksheet.Name].Area(dn.Ranges.First().RangeAddress);
        public bool Visible { get => dn.Visible; set => dn.Visible = value; }
    }
}
