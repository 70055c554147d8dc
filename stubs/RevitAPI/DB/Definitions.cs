// Stand-in for the host API's Definitions: the parameter definitions of a shared-parameter group.
using System.Collections.Generic;
using System.Linq;
namespace Autodesk.Revit.DB
{
    public class Definitions : IEnumerable<Definition>
    {
        readonly DefinitionGroup group; readonly List<ExternalDefinition> items = new List<ExternalDefinition>();
        internal Definitions(DefinitionGroup group) { this.group = group; }
        internal void Add(ExternalDefinition d) => items.Add(d);
        public Definition this[string name] => items.FirstOrDefault(d => d.Name == name);
        public Definition Create(ExternalDefinitionCreationOptions options)
        {
            if (this[options.Name] != null) throw new Exceptions.ArgumentException("A definition named '" + options.Name + "' already exists in the group.");
            var guid = options.GUID == System.Guid.Empty ? System.Guid.NewGuid() : options.GUID;
            if (group.File.Groups.Any(g => g.Definitions.items.Any(d => d.GUID == guid))) throw new Exceptions.ArgumentException("A definition with this GUID already exists in the file.");
            var def = new ExternalDefinition(options.Name, options.Type, guid, group) { Visible = options.Visible, Description = options.Description ?? "", UserModifiable = options.UserModifiable };
            items.Add(def); group.File.Save();
            return def;
        }
        public int Size => items.Count;
        public bool IsEmpty => items.Count == 0;
        public IEnumerator<Definition> GetEnumerator() => items.Cast<Definition>().GetEnumerator();
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() => GetEnumerator();
    }
}
