// Stand-in for the host API's ViewSheetSet: a saved print set (its views are a model-file value, "views": ids).
using System.Collections.Generic;
using System.Linq;
namespace Autodesk.Revit.DB
{
    public class ViewSheetSet : Element, IViewSheetSet
    {
        public bool IsAutomatic { get => Get("automatic") == "true"; set => Set("automatic", value ? "true" : "false"); }
        public IReadOnlyList<View> OrderedViewList
        {
            get => (Get("views") ?? "").Split(new[] { ',' }, System.StringSplitOptions.RemoveEmptyEntries).Select(s => Document.GetElement(new ElementId(long.Parse(s))) as View).Where(v => v != null).ToList();
            set => Set("views", string.Join(",", value.Select(v => v.Id)));
        }
        public ViewSet Views { get { var s = new ViewSet(); foreach (var v in OrderedViewList) s.Insert(v); return s; } set => OrderedViewList = value.ToList(); }
    }
}
