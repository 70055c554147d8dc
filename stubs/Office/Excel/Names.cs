// Stand-in for Excel's Names: the workbook's named ranges (workbook-wide, then each sheet's), numbered from 1.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
namespace Microsoft.Office.Interop.Excel
{
    public class Names : IEnumerable
    {
        readonly Workbook wb;
        internal Names(Workbook wb) { this.wb = wb; }
        List<Name> All() => wb.Book.DefinedNames.Select(d => (Name)new DefinedName(wb, d, null))
            .Concat(wb.Book.Worksheets.SelectMany(ws => ws.DefinedNames.Select(d => (Name)new DefinedName(wb, d, ws.Name)))).ToList();
        public int Count => All().Count;
        public Name this[object Index] => All()[Convert.ToInt32(Index) - 1];
        public IEnumerator GetEnumerator() => All().GetEnumerator();
    }
}
