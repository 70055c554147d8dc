// Stand-in for the host API's Field: a named, typed field of a schema.
namespace Autodesk.Revit.DB.ExtensibleStorage
{
    public class Field
    {
        internal Field(string name, System.Type type, Schema schema) { FieldName = name; ValueType = type; Schema = schema; }
        public string FieldName { get; }
        public System.Type ValueType { get; }
        public Schema Schema { get; }
    }
}
