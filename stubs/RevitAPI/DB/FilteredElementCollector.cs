// Stand-in for the host API's FilteredElementCollector: filters the model's elements by class, category, view and
// the other filters the code uses.
using System;
using System.Collections.Generic;
using System.Linq;
namespace Autodesk.Revit.DB
{
    public class FilteredElementCollector : IEnumerable<Element>, IDisposable
    {
        IEnumerable<Element> items;
        public FilteredElementCollector(Document document) { items = document.Elements.Values.ToList(); }
        public FilteredElementCollector(Document document, ElementId viewId)
        {
            var view = document.GetElement(viewId);
            // A view shows the elements of its level (or all, for a view with no level) and its own view-specific elements.
            items = document.Elements.Values.Where(e => !(e is ElementType) && !(e is View) &&
                (e.OwnerViewId == viewId || (e.OwnerViewId.Value == -1 && (view == null || view.LevelId.Value == -1 || e.LevelId == view.LevelId)))).ToList();
            // A schedule lists the elements of its category.
            if (view is ViewSchedule schedule) items = items.Where(e => e.OwnerViewId.Value == -1 && !(e is Family) && e.Category?.Id == schedule.Definition.CategoryId).ToList();
        }
        public FilteredElementCollector(Document document, ICollection<ElementId> elementIds) { items = elementIds.Select(document.GetElement).Where(e => e != null).ToList(); }
        FilteredElementCollector Where(Func<Element, bool> f) { items = items.Where(f).ToList(); return this; }
        public FilteredElementCollector OfClass(Type type) => Where(type.IsInstanceOfType);
        public FilteredElementCollector OfCategory(BuiltInCategory category) => Where(e => e.Bic == category);
        public FilteredElementCollector OfCategoryId(ElementId categoryId) => Where(e => e.Bic != BuiltInCategory.INVALID && (long)e.Bic == categoryId.Value);
        public FilteredElementCollector WhereElementIsNotElementType() => Where(e => !(e is ElementType));
        public FilteredElementCollector WhereElementIsViewIndependent() => Where(e => e.OwnerViewId.Value == -1);
        public FilteredElementCollector WhereElementIsElementType() => Where(e => e is ElementType);
        public FilteredElementCollector WherePasses(ElementFilter filter) => Where(filter.Passes);
        public FilteredElementCollector Excluding(ICollection<ElementId> ids) => Where(e => !ids.Contains(e.Id));
        public IList<Element> ToElements() => items.ToList();
        public ICollection<ElementId> ToElementIds() => items.Select(e => e.Id).ToList();
        public Element FirstElement() => items.FirstOrDefault();
        public ElementId FirstElementId() => items.FirstOrDefault()?.Id;
        public int GetElementCount() => items.Count();
        public IEnumerator<Element> GetEnumerator() => items.GetEnumerator();
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() => GetEnumerator();
        public void Dispose() { }
    }
}
