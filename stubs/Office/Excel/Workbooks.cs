// Stand-in for Excel's Workbooks: the workbooks one Application has open.
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
namespace Microsoft.Office.Interop.Excel
{
    public class Workbooks : IEnumerable
    {
        readonly Application app;
        internal readonly List<Workbook> List = new List<Workbook>();
        internal Workbooks(Application app) { this.app = app; }
        public int Count => List.Count;
        /// <summary>Opens an .xlsx file (or gives the one already open from that path).</summary>
        public Workbook Open(string Filename, object UpdateLinks = null, object ReadOnly = null)
        {
            var path = Path.GetFullPath(Filename);
            var wb = List.FirstOrDefault(w => w.FullName == path);
            if (wb == null) List.Add(wb = new Workbook(app, path, ReadOnly is bool r && r));
            return wb;
        }
        public IEnumerator GetEnumerator() => List.ToList().GetEnumerator();
    }
}
