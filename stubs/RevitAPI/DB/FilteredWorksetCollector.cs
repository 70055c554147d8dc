// Stand-in for the host API's FilteredWorksetCollector: the worksets of a model (its <workset> entries).
using System;
using System.Collections.Generic;
using System.Linq;
namespace Autodesk.Revit.DB
{
    public class FilteredWorksetCollector : IEnumerable<Workset>
    {
        IEnumerable<Workset> items;
        public FilteredWorksetCollector(Document document)
        {
            items = document.Extra.Elements("workset").Select(x => new Workset((int)x.Attribute("id"), (string)x.Attribute("name"),
                (WorksetKind)Enum.Parse(typeof(WorksetKind), (string)x.Attribute("kind") ?? "UserWorkset"))).ToList();
        }
        public FilteredWorksetCollector OfKind(WorksetKind kind) { items = items.Where(w => w.Kind == kind).ToList(); return this; }
        public IList<Workset> ToWorksets() => items.ToList();
        public IEnumerator<Workset> GetEnumerator() => items.GetEnumerator();
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() => GetEnumerator();
    }
}
