// Stand-in for the host API's Element: one entry of the in-memory model (id, class, category, name, type, level,
// location, box and parameters), read from and written back to the model file by Document.
using System;
using System.Collections.Generic;
using System.Linq;
namespace Autodesk.Revit.DB
{
    public class Element : IDisposable
    {
        protected internal Element() { }
        public Document Document { get; internal set; }
        public ElementId Id { get; internal set; }
        public string UniqueId => "rf-" + Id;
        internal string name = "";
        public virtual string Name { get => name; set { Document?.CheckModifiable(); name = value; } }
        internal BuiltInCategory Bic = BuiltInCategory.INVALID;
        /// <summary>An import's category is named after its file: a model-file value ("categoryName").</summary>
        public Category Category => Get("categoryName") is string n ? new Category(Bic) { Named = n } : Bic == BuiltInCategory.INVALID ? null : new Category(Bic);
        internal ElementId TypeIdValue = ElementId.InvalidElementId;
        public ElementId GetTypeId() => TypeIdValue;
        /// <summary>An element named after its type (an instance, a tag) takes the new type's name.</summary>
        public ElementId ChangeTypeId(ElementId typeId)
        {
            Document?.CheckModifiable();
            if (Document?.GetElement(TypeIdValue)?.name == name) name = Document.GetElement(typeId)?.name ?? name;
            TypeIdValue = typeId; return Id;
        }
        public ElementId LevelId { get; internal set; } = ElementId.InvalidElementId;
        public ElementId OwnerViewId { get; internal set; } = ElementId.InvalidElementId;
        public bool Pinned { get; set; }
        internal Location location;
        public virtual Location Location => location;
        internal BoundingBoxXYZ Box;
        /// <summary>Class-specific values the model file keeps as attributes (a Level's elevation, a view's scale...).</summary>
        internal Dictionary<string, string> Data = new Dictionary<string, string>();
        internal List<Parameter> Params = new List<Parameter>();
        internal bool Selected;
        internal bool IsTypeElement => this is ElementType;

        public ParameterSet Parameters => new ParameterSet(Params);
        public IList<Parameter> GetOrderedParameters() => Params.ToList();
        public Parameter LookupParameter(string name) => Params.FirstOrDefault(p => p.Definition.Name == name);
        public IList<Parameter> GetParameters(string name) => Params.Where(p => p.Definition.Name == name).ToList();
        public Parameter get_Parameter(BuiltInParameter parameterId) => Params.FirstOrDefault(p => p.BuiltIn == parameterId) ?? HostParameter(parameterId);
        /// <summary>A parameter the host gives every element of the kind, though the model file names none (see View).</summary>
        internal virtual Parameter HostParameter(BuiltInParameter parameterId) => null;
        public Parameter get_Parameter(Guid guid) => Params.FirstOrDefault(p => p.IsShared && p.GUID == guid);
        public Parameter get_Parameter(Definition definition) => LookupParameter(definition.Name);
        /// <summary>Lets VB write element.Parameter(BuiltInParameter.X), as with the host's indexed property.</summary>
        public ParameterIndexer Parameter => new ParameterIndexer(this);
        public BoundingBoxXYZ get_BoundingBox(View view) => Box == null ? null : new BoundingBoxXYZ { Min = Box.Min, Max = Box.Max };
        public BoundingBoxIndexer BoundingBox => new BoundingBoxIndexer(this);
        /// <summary>The element's geometry: one box solid from its model-file box (none without a box).</summary>
        public GeometryElement get_Geometry(Options options) => new GeometryElement(Box == null ? new GeometryObject[0] : new GeometryObject[] { new Solid(this, Box) });
        public GeometryIndexer Geometry => new GeometryIndexer(this);

        /// <summary>Adds a parameter of this element (used by the model loader and by the code that creates elements).</summary>
        internal Parameter AddParameter(string name, StorageType storage, object value = null, BuiltInParameter bip = BuiltInParameter.INVALID)
        {
            var p = new Parameter(this, name, storage, bip) { RawValue = value };
            Params.Add(p);
            return p;
        }
        internal string Get(string key) => Data.TryGetValue(key, out var v) ? v : null;
        internal double GetDouble(string key) => double.TryParse(Get(key), System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, out var d) ? d : 0;
        internal void Set(string key, object value) { Document?.CheckModifiable(); Data[key] = Convert.ToString(value, System.Globalization.CultureInfo.InvariantCulture); }
        public static ChangeType GetChangeTypeElementAddition() => new ChangeType(true);
        public static ChangeType GetChangeTypeAny() => new ChangeType(false);
        /// <summary>A list of element ids kept as one model-file value ("1,2,3").</summary>
        internal System.Collections.Generic.List<ElementId> GetIds(string key) => (Get(key) ?? "").Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries).Select(s => new ElementId(long.Parse(s))).ToList();
        internal void SetIds(string key, IEnumerable<ElementId> ids) => Set(key, string.Join(",", ids));
        public bool ViewSpecific => OwnerViewId.Value != -1;
        public bool IsHidden(View view) => view.IsHidden(this);
        public ExtensibleStorage.Entity GetEntity(ExtensibleStorage.Schema schema) => Get("entity-" + schema.GUID) is string s ? ExtensibleStorage.Entity.Parse(schema, s) : new ExtensibleStorage.Entity();
        public void SetEntity(ExtensibleStorage.Entity entity) => Set("entity-" + entity.Schema.GUID, entity.Text());
        public bool DeleteEntity(ExtensibleStorage.Schema schema) { Document?.CheckModifiable(); return Data.Remove("entity-" + schema.GUID); }
        public bool IsValidObject => Document != null && Document.GetElement(Id) == this;
        public void Dispose() { }

        public class ParameterIndexer
        {
            readonly Element e;
            internal ParameterIndexer(Element e) { this.e = e; }
            public Parameter this[BuiltInParameter p] => e.get_Parameter(p);
            public Parameter this[Guid g] => e.get_Parameter(g);
            public Parameter this[Definition d] => e.get_Parameter(d);
        }
        public class GeometryIndexer
        {
            readonly Element e;
            internal GeometryIndexer(Element e) { this.e = e; }
            public GeometryElement this[Options o] => e.get_Geometry(o);
        }
        public class BoundingBoxIndexer
        {
            readonly Element e;
            internal BoundingBoxIndexer(Element e) { this.e = e; }
            public BoundingBoxXYZ this[View v] => e.get_BoundingBox(v);
        }
    }
}
