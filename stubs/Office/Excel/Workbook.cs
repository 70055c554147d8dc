// Stand-in for Excel's Workbook: one .xlsx file, read and saved by ClosedXML.
using System.Collections.Generic;
using System.IO;
using ClosedXML.Excel;
namespace Microsoft.Office.Interop.Excel
{
    public class Workbook
    {
        internal readonly XLWorkbook Book;
        readonly bool readOnly;
        readonly Dictionary<IXLWorksheet, Worksheet> sheets = new Dictionary<IXLWorksheet, Worksheet>();
        internal Workbook(Application app, string path, bool readOnly)
        {
            Parent = app; FullName = path; this.readOnly = readOnly;
            Book = new XLWorkbook(path);
            Worksheets = new Sheets(this); Names = new Names(this);
        }
        public Application Parent { get; }
        public string FullName { get; }
        public string Name => Path.GetFileName(FullName);
        public Sheets Worksheets { get; }
        public Names Names { get; }
        public List<Window> Windows { get; } = new List<Window> { new Window() };
        internal Worksheet Wrap(IXLWorksheet ws)
        {
            if (ws == null) return null;
            if (!sheets.TryGetValue(ws, out var w)) sheets[ws] = w = new Worksheet(this, ws);
            return w;
        }
        public void Activate() { }
        public void Save()
        {
            if (readOnly) throw new IOException("Cannot save '" + Name + "': the workbook was opened read-only.");
            Book.Save();
        }
        public void Close(object SaveChanges = null)
        {
            if (SaveChanges is bool save && save) Save();
            Parent.Workbooks.List.Remove(this);
            Book.Dispose();
        }
    }
}
