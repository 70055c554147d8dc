// Stand-in for the host API's Viewport: a view placed on a sheet (sheet, view and centre are model-file values).
using System.Collections.Generic;
using System.Linq;
namespace Autodesk.Revit.DB
{
    public class Viewport : Element
    {
        /// <summary>A viewport belongs to its sheet (the model file's 'view'); 'viewId' is the view it shows.</summary>
        public ElementId SheetId => OwnerViewId;
        public ElementId ViewId => new ElementId((long)(Get("viewId") == null ? -1 : GetDouble("viewId")));
        /// <summary>Places the view on the sheet; a view other than a legend goes on one sheet only.</summary>
        public static Viewport Create(Document document, ElementId viewSheetId, ElementId viewId, XYZ point)
        {
            var view = document.GetElement(viewId) as View;
            if (view == null || !(document.GetElement(viewSheetId) is ViewSheet) || (view.ViewType != ViewType.Legend && document.Elements.Values.OfType<Viewport>().Any(v => v.ViewId == viewId)))
                throw new Exceptions.ArgumentException("The view can't be placed on the sheet.");
            var vp = document.AddElement(new Viewport(), BuiltInCategory.OST_Viewports, view.Name);
            vp.OwnerViewId = viewSheetId;
            vp.Data["viewId"] = viewId.ToString();
            vp.SetBoxCenter(point);
            return vp;
        }
        public XYZ GetBoxCenter() => XYZ.Parse(Get("center")) ?? XYZ.Zero;
        public void SetBoxCenter(XYZ point) => Set("center", point);
        /// <summary>The box around the centre; its half size is a model-file value ("size": x,y), 3 inches by default.</summary>
        public Outline GetBoxOutline()
        {
            var c = GetBoxCenter(); var h = XYZ.Parse(Get("size")) ?? new XYZ(0.25, 0.25, 0);
            return new Outline(new XYZ(c.X - h.X, c.Y - h.Y, 0), new XYZ(c.X + h.X, c.Y + h.Y, 0));
        }
        public XYZ LabelOffset { get => XYZ.Parse(Get("labelOffset")) ?? XYZ.Zero; set => Set("labelOffset", value); }
        public double LabelLineLength { get => GetDouble("labelLength"); set => Set("labelLength", value); }
        public ICollection<ElementId> GetValidTypes() => Document.Elements.Values.Where(e => e is ElementType && e.Bic == BuiltInCategory.OST_Viewports).Select(e => e.Id).ToList();
    }
}
