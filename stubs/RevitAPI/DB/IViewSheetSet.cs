// Stand-in for the host API's IViewSheetSet: a set of sheets and views to print.
using System.Collections.Generic;
namespace Autodesk.Revit.DB
{
    public interface IViewSheetSet
    {
        bool IsAutomatic { get; set; }
        IReadOnlyList<View> OrderedViewList { get; set; }        ViewSet Views { get; set; }

    }
}
