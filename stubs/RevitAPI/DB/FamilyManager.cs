// Stand-in for the host API's FamilyManager: the parameters, types and values of a family document, kept in the
// <family> block of the model file (<fparam> per parameter, <ftype> per type with a <v p="name"> per value).
using System;
using System.Globalization;
using System.Linq;
using System.Xml.Linq;
namespace Autodesk.Revit.DB
{
    public class FamilyManager
    {
        readonly Document doc;
        internal FamilyManager(Document document) { doc = document; }
        XElement Block
        {
            get
            {
                var b = doc.Extra.Element("family");
                if (b == null) doc.Extra.Add(b = new XElement("family"));
                return b;
            }
        }
        public FamilyParameterSet Parameters => new FamilyParameterSet(Block.Elements("fparam").Select(x => new FamilyParameter(x)));
        public FamilyParameter get_Parameter(string name) => Parameters.FirstOrDefault(p => p.Definition.Name == name);
        public FamilyParameter get_Parameter(Guid guid) => Parameters.FirstOrDefault(p => p.IsShared && p.GUID == guid);
        public FamilyParameter get_Parameter(Definition definition) => get_Parameter(definition.Name);
        /// <summary>Lets VB write FamilyManager.Parameter(name or guid), as with the host's indexed property.</summary>
        public Indexer Parameter => new Indexer(this);
        public class Indexer
        {
            readonly FamilyManager m; internal Indexer(FamilyManager m) { this.m = m; }
            public FamilyParameter this[string name] => m.get_Parameter(name);
            public FamilyParameter this[Guid guid] => m.get_Parameter(guid);
            public FamilyParameter this[Definition definition] => m.get_Parameter(definition);
        }
        public FamilyTypeSet Types => new FamilyTypeSet(Block.Elements("ftype").Select(x => new FamilyType(x)));
        public FamilyType CurrentType
        {
            get { var n = (string)Block.Attribute("currentType"); return Types.FirstOrDefault(t => t.Name == n) ?? Types.FirstOrDefault(); }
            set { doc.CheckModifiable(); Block.SetAttributeValue("currentType", value.Name); }
        }
        public FamilyType NewType(string typeName)
        {
            doc.CheckModifiable();
            if (Types.Any(t => t.Name == typeName)) throw new Exceptions.ArgumentException("A family type with this name already exists.");
            var x = new XElement("ftype", new XAttribute("name", typeName), CurrentType?.X.Elements("v"));
            Block.Add(x);
            Block.SetAttributeValue("currentType", typeName);
            return new FamilyType(x);
        }
        FamilyParameter Add(string name, ForgeTypeId group, ForgeTypeId spec, bool isInstance, Guid? guid)
        {
            doc.CheckModifiable();
            if (get_Parameter(name) != null) throw new Exceptions.InvalidOperationException("A parameter named '" + name + "' already exists in the family.");
            var x = new XElement("fparam", new XAttribute("name", name), new XAttribute("spec", spec?.TypeId ?? ""), new XAttribute("group", group?.TypeId ?? ""),
                new XAttribute("instance", isInstance ? "true" : "false"), guid == null ? null : new XAttribute("guid", guid.Value));
            Block.Add(x);
            return new FamilyParameter(x);
        }
        public FamilyParameter AddParameter(ExternalDefinition definition, ForgeTypeId groupTypeId, bool isInstance)
        {
            if (get_Parameter(definition.GUID) != null) throw new Exceptions.InvalidOperationException("The shared parameter is already in the family.");
            var p = Add(definition.Name, groupTypeId, definition.GetDataType(), isInstance, definition.GUID);
            if (!definition.UserModifiable) p.X.SetAttributeValue("userModifiable", "false");
            return p;
        }
        public FamilyParameter AddParameter(string parameterName, ForgeTypeId groupTypeId, ForgeTypeId specTypeId, bool isInstance) => Add(parameterName, groupTypeId, specTypeId, isInstance, null);
        public void RemoveParameter(FamilyParameter familyParameter)
        {
            doc.CheckModifiable();
            foreach (var v in Block.Elements("ftype").Elements("v").Where(v => (string)v.Attribute("p") == familyParameter.Definition.Name).ToList()) v.Remove();
            familyParameter.X.Remove();
        }
        public void RenameParameter(FamilyParameter familyParameter, string name)
        {
            doc.CheckModifiable();
            if (familyParameter.IsShared) throw new Exceptions.InvalidOperationException("A shared parameter cannot be renamed.");
            if (get_Parameter(name) != null) throw new Exceptions.ArgumentException("A parameter named '" + name + "' already exists in the family.");
            Retarget(familyParameter.Definition.Name, name);
            familyParameter.X.SetAttributeValue("name", name);
        }
        void Retarget(string from, string to)
        {
            foreach (var v in Block.Elements("ftype").Elements("v").Where(v => (string)v.Attribute("p") == from)) v.SetAttributeValue("p", to);
        }
        /// <summary>Turns a family parameter into the shared one (keeping its values) or a shared one into a family parameter.</summary>
        public FamilyParameter ReplaceParameter(FamilyParameter currentParameter, ExternalDefinition familyDefinition, ForgeTypeId groupTypeId, bool isInstance)
        {
            doc.CheckModifiable();
            if (get_Parameter(familyDefinition.GUID) != null) throw new Exceptions.InvalidOperationException("The shared parameter is already in the family.");
            if (familyDefinition.Name != currentParameter.Definition.Name && get_Parameter(familyDefinition.Name) != null) throw new Exceptions.ArgumentException("A parameter named '" + familyDefinition.Name + "' already exists in the family.");
            Retarget(currentParameter.Definition.Name, familyDefinition.Name);
            var x = currentParameter.X;
            x.SetAttributeValue("name", familyDefinition.Name); x.SetAttributeValue("guid", familyDefinition.GUID); x.SetAttributeValue("spec", familyDefinition.GetDataType().TypeId);
            x.SetAttributeValue("group", groupTypeId?.TypeId ?? ""); x.SetAttributeValue("instance", isInstance ? "true" : "false");
            return new FamilyParameter(x);
        }
        public FamilyParameter ReplaceParameter(FamilyParameter currentParameter, string parameterName, ForgeTypeId groupTypeId, bool isInstance)
        {
            doc.CheckModifiable();
            if (!currentParameter.IsShared) throw new Exceptions.InvalidOperationException("Only a shared parameter can be replaced by a family parameter.");
            if (get_Parameter(parameterName) != null) throw new Exceptions.ArgumentException("A parameter named '" + parameterName + "' already exists in the family.");
            Retarget(currentParameter.Definition.Name, parameterName);
            var x = currentParameter.X;
            x.SetAttributeValue("name", parameterName); x.SetAttributeValue("guid", null);
            x.SetAttributeValue("group", groupTypeId?.TypeId ?? ""); x.SetAttributeValue("instance", isInstance ? "true" : "false");
            return new FamilyParameter(x);
        }
        public void MakeInstance(FamilyParameter familyParameter) { doc.CheckModifiable(); familyParameter.X.SetAttributeValue("instance", "true"); }
        public void MakeType(FamilyParameter familyParameter) { doc.CheckModifiable(); familyParameter.X.SetAttributeValue("instance", "false"); }
        public void SetFormula(FamilyParameter familyParameter, string formula) { doc.CheckModifiable(); familyParameter.X.SetAttributeValue("formula", string.IsNullOrEmpty(formula) ? null : formula); }
        void SetValue(FamilyParameter p, StorageType needed, string text)
        {
            doc.CheckModifiable();
            if (p.StorageType != needed) throw new Exceptions.ArgumentException("The value does not fit the parameter's storage type.");
            var t = CurrentType ?? throw new Exceptions.InvalidOperationException("The family has no current type.");
            var v = t.X.Elements("v").FirstOrDefault(e => (string)e.Attribute("p") == p.Definition.Name);
            if (v == null) t.X.Add(v = new XElement("v", new XAttribute("p", p.Definition.Name)));
            v.Value = text ?? "";
        }
        public void Set(FamilyParameter familyParameter, double value) => SetValue(familyParameter, StorageType.Double, value.ToString("R", CultureInfo.InvariantCulture));
        public void Set(FamilyParameter familyParameter, int value) => SetValue(familyParameter, familyParameter.StorageType == StorageType.Double ? StorageType.Double : StorageType.Integer, value.ToString(CultureInfo.InvariantCulture));
        public void Set(FamilyParameter familyParameter, string value) => SetValue(familyParameter, StorageType.String, value);
        public void Set(FamilyParameter familyParameter, ElementId value) => SetValue(familyParameter, StorageType.ElementId, value.Value.ToString(CultureInfo.InvariantCulture));
    }
}
