// Stand-in for the host API's Schema: a registered layout of data that elements can carry as entities.
using System;
using System.Collections.Generic;
using System.Linq;
namespace Autodesk.Revit.DB.ExtensibleStorage
{
    public class Schema
    {
        static readonly List<Schema> Registered = new List<Schema>();
        readonly List<Field> fields = new List<Field>();
        Schema(Guid guid, string name, string vendor) { GUID = guid; SchemaName = name; VendorId = vendor; }
        internal static Schema Register(Guid guid, string name, string vendor, IEnumerable<FieldBuilder> builders)
        {
            var s = new Schema(guid, name, vendor);
            s.fields.AddRange(builders.Select(b => new Field(b.Name, b.Type, s)));
            Registered.Add(s);
            return s;
        }
        public Guid GUID { get; }
        public string SchemaName { get; }
        public string VendorId { get; }
        public static Schema Lookup(Guid guid) => Registered.FirstOrDefault(s => s.GUID == guid);
        public static IList<Schema> ListSchemas() => Registered.ToList();
        public Field GetField(string fieldName) => fields.FirstOrDefault(f => f.FieldName == fieldName);
        public IList<Field> ListFields() => fields.ToList();
    }
}
