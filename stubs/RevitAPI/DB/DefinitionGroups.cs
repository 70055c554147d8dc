// Stand-in for the host API's DefinitionGroups: the groups of a shared-parameter file.
using System.Collections.Generic;
using System.Linq;
namespace Autodesk.Revit.DB
{
    public class DefinitionGroups : IEnumerable<DefinitionGroup>
    {
        readonly DefinitionFile file; readonly List<DefinitionGroup> items = new List<DefinitionGroup>();
        internal DefinitionGroups(DefinitionFile file) { this.file = file; }
        internal DefinitionGroup Add(string name) { var g = new DefinitionGroup(name, file); items.Add(g); return g; }
        public DefinitionGroup this[string name] => items.FirstOrDefault(g => g.Name == name);
        public DefinitionGroup Create(string name)
        {
            if (this[name] != null) throw new Exceptions.ArgumentException("A group named '" + name + "' already exists.");
            var g = Add(name); file.Save(); return g;
        }
        public int Size => items.Count;
        public bool IsEmpty => items.Count == 0;
        public IEnumerator<DefinitionGroup> GetEnumerator() => items.GetEnumerator();
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() => items.GetEnumerator();
    }
}
