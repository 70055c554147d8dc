// Stand-in for the host API's UpdaterRegistry: the registered updaters and their triggers; a committed transaction
// runs each enabled updater whose trigger its added or modified elements meet.
using System.Collections.Generic;
using System.Linq;
namespace Autodesk.Revit.DB
{
    public static class UpdaterRegistry
    {
        class Entry { public IUpdater Updater; public bool Enabled = true; public List<(ElementFilter, ChangeType)> Triggers = new List<(ElementFilter, ChangeType)>(); }
        static readonly List<Entry> Entries = new List<Entry>();
        static Entry Find(UpdaterId id) => Entries.FirstOrDefault(e => e.Updater.GetUpdaterId().Equals(id));
        public static bool IsUpdaterRegistered(UpdaterId id) => Find(id) != null;
        public static void RegisterUpdater(IUpdater updater, bool isOptional) => Entries.Add(new Entry { Updater = updater });
        public static void UnregisterUpdater(UpdaterId id) => Entries.Remove(Find(id));
        public static void DisableUpdater(UpdaterId id) { var e = Find(id); if (e != null) e.Enabled = false; }
        public static void AddTrigger(UpdaterId id, ElementFilter filter, ChangeType change) => Find(id).Triggers.Add((filter, change));
        public static void AddTrigger(UpdaterId id, Document document, ElementFilter filter, ChangeType change) => AddTrigger(id, new InDocument { Doc = document, Filter = filter }, change);
        public static void AddTrigger(UpdaterId id, Document document, ICollection<ElementId> elementIds, ChangeType change) => AddTrigger(id, new InDocument { Doc = document, Ids = elementIds.ToList() }, change);
        public static void EnableUpdater(UpdaterId id) { var e = Find(id); if (e != null) e.Enabled = true; }
        public static bool IsUpdaterEnabled(UpdaterId id) => Find(id)?.Enabled == true;
        public static void RemoveAllTriggers(UpdaterId id) => Find(id)?.Triggers.Clear();
        /// <summary>A trigger of one document: its filter, or its list of elements.</summary>
        class InDocument : ElementFilter
        {
            public Document Doc; public ElementFilter Filter; public List<ElementId> Ids;
            internal override bool Passes(Element e) => e.Document == Doc && (Filter?.Passes(e) ?? Ids.Contains(e.Id));
        }
        /// <summary>A new session starts with no updaters.</summary>
        internal static void Reset() => Entries.Clear();
        internal static void Run(Document doc, ICollection<ElementId> added, ICollection<ElementId> modified)
        {
            foreach (var e in Entries.ToList())
            {
                bool Meets(ElementId id, bool isNew) => doc.GetElement(id) is Element el && e.Triggers.Any(t => t.Item1.Passes(el) && (isNew || !t.Item2.AdditionOnly));
                if (e.Enabled && (added.Any(i => Meets(i, true)) || modified.Any(i => Meets(i, false))))
                    e.Updater.Execute(new UpdaterData(doc, added, modified));
            }
        }
    }
}
