// Stand-in for the host API's SchemaBuilder: describes a schema (guid, name, vendor, access, simple fields).
using System;
using System.Collections.Generic;
namespace Autodesk.Revit.DB.ExtensibleStorage
{
    public class SchemaBuilder
    {
        readonly Guid guid; string name = "", vendor = ""; readonly List<FieldBuilder> fields = new List<FieldBuilder>();
        public SchemaBuilder(Guid guid) { this.guid = guid; }
        public SchemaBuilder SetReadAccessLevel(AccessLevel level) => this;
        public SchemaBuilder SetWriteAccessLevel(AccessLevel level) => this;
        public SchemaBuilder SetVendorId(string vendorId) { vendor = vendorId; return this; }
        public SchemaBuilder SetSchemaName(string schemaName) { name = schemaName; return this; }
        public SchemaBuilder SetDocumentation(string documentation) => this;
        public FieldBuilder AddSimpleField(string fieldName, Type fieldType) { var f = new FieldBuilder(fieldName, fieldType); fields.Add(f); return f; }
        /// <summary>Registers the schema for the session; a guid already registered gives the schema it has.</summary>
        public Schema Finish() => Schema.Lookup(guid) ?? Schema.Register(guid, name, vendor, fields);
    }
}
