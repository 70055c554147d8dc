// Stand-in for the host API's BindingMap: the document's project parameters, kept as <binding> entries of the model
// file (name, data type, group, shared guid, instance or type, categories); binding one gives the elements (or the
// types) of its categories the parameter, removing it takes it from them.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;
namespace Autodesk.Revit.DB
{
    public class BindingMap
    {
        readonly Document doc;
        internal BindingMap(Document document) { doc = document; }
        IEnumerable<XElement> Entries => doc.Extra.Elements("binding");
        XElement Find(Definition d) => Entries.FirstOrDefault(x => (string)x.Attribute("name") == d.Name);
        static Definition DefinitionOf(XElement x) => new Definition((string)x.Attribute("name")) { Spec = new ForgeTypeId((string)x.Attribute("spec")), Group = new ForgeTypeId((string)x.Attribute("group")) };
        static Binding BindingOf(XElement x)
        {
            var cats = new CategorySet();
            foreach (var c in x.Elements("cat")) cats.Insert(new Category((BuiltInCategory)Enum.Parse(typeof(BuiltInCategory), c.Value)));
            return (string)x.Attribute("kind") == "type" ? new TypeBinding(cats) : (Binding)new InstanceBinding(cats);
        }
        public int Size => Entries.Count();
        public bool IsEmpty => Size == 0;
        public bool Contains(Definition key) => Find(key) != null;
        public Binding get_Item(Definition key) { var x = Find(key); return x == null ? null : BindingOf(x); }
        public DefinitionBindingMapIterator ForwardIterator() => new DefinitionBindingMapIterator(Entries.Select(x => new KeyValuePair<Definition, Binding>(DefinitionOf(x), BindingOf(x))).ToList());
        public bool Insert(Definition key, Binding item) => Insert(key, item, key.GetGroupTypeId());
        public bool Insert(Definition key, Binding item, ForgeTypeId parameterGroup) => Contains(key) ? false : ReInsert(key, item, parameterGroup);
        public bool ReInsert(Definition key, Binding item) => ReInsert(key, item, key.GetGroupTypeId());
        public bool ReInsert(Definition key, Binding item, ForgeTypeId parameterGroup)
        {
            doc.CheckModifiable();
            if (!(item is ElementBinding eb) || eb.Categories.IsEmpty) throw new Exceptions.ArgumentException("The binding has no categories.");
            if (Contains(key)) Remove(key);
            var ext = key as ExternalDefinition;
            doc.Extra.Add(new XElement("binding", new XAttribute("name", key.Name), new XAttribute("spec", key.GetDataType().TypeId), new XAttribute("group", parameterGroup?.TypeId ?? ""),
                new XAttribute("kind", item is TypeBinding ? "type" : "instance"), ext == null ? null : new XAttribute("guid", ext.GUID), eb.Categories.Select(c => new XElement("cat", c.BuiltInCategory))));
            var storage = FamilyParameter.StorageOf(key.GetDataType());
            foreach (var e in doc.Elements.Values.Where(e => eb.Categories.Contains(e.Category) && !(e is Family) && e is ElementType == item is TypeBinding && e.LookupParameter(key.Name) == null))
            {
                var p = e.AddParameter(key.Name, storage);
                p.Definition.Spec = key.GetDataType(); p.Definition.Group = parameterGroup;
                if (ext != null) { p.IsShared = true; p.GUID = ext.GUID; }
            }
            return true;
        }
        public bool Remove(Definition key)
        {
            var x = Find(key);
            if (x == null) return false;
            doc.CheckModifiable();
            x.Remove();
            foreach (var e in doc.Elements.Values) e.Params.RemoveAll(p => p.Definition.Name == key.Name && p.BuiltIn == BuiltInParameter.INVALID);
            return true;
        }
    }
}
