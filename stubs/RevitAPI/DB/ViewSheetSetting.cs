// Stand-in for the host API's ViewSheetSetting: the print set in use; Save writes it back, SaveAs stores a new one.
using System.Collections.Generic;
namespace Autodesk.Revit.DB
{
    public class ViewSheetSetting
    {
        class InSession : IViewSheetSet { public bool IsAutomatic { get; set; } public IReadOnlyList<View> OrderedViewList { get; set; } = new List<View>(); public ViewSet Views { get { var s = new ViewSet(); foreach (var v in OrderedViewList) s.Insert(v); return s; } set { OrderedViewList = new List<View>(value); } } }

        readonly Document doc;
        internal ViewSheetSetting(Document doc) { this.doc = doc; }
        public IViewSheetSet CurrentViewSheetSet { get; set; } = new InSession();
        public bool Save() => CurrentViewSheetSet is ViewSheetSet;
        public bool SaveAs(string newName)
        {
            var set = doc.AddElement(new ViewSheetSet(), BuiltInCategory.INVALID, newName);
            set.IsAutomatic = CurrentViewSheetSet.IsAutomatic;
            set.OrderedViewList = CurrentViewSheetSet.OrderedViewList;
            CurrentViewSheetSet = set;
            return true;
        }
    }
}
