// Stand-in for the host API's Entity: the values of a schema's fields that an element carries; stored on the
// element in the model file as an "entity-<schema guid>" attribute.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;
namespace Autodesk.Revit.DB.ExtensibleStorage
{
    public class Entity
    {
        internal readonly Dictionary<string, string> Values = new Dictionary<string, string>();
        public Entity() { }
        public Entity(Schema schema) { Schema = schema; }
        public Schema Schema { get; }
        public bool IsValid() => Schema != null;
        public T Get<T>(Field field) => Get<T>(field.FieldName);
        public T Get<T>(string fieldName) => Values.TryGetValue(fieldName, out var v) ? (T)Convert.ChangeType(v, typeof(T), System.Globalization.CultureInfo.InvariantCulture) : default(T);
        public void Set<T>(Field field, T value) => Set(field.FieldName, value);
        public void Set<T>(string fieldName, T value)
        {
            if (Schema?.GetField(fieldName) == null) throw new Exceptions.ArgumentException("The schema has no field named '" + fieldName + "'.");
            Values[fieldName] = Convert.ToString(value, System.Globalization.CultureInfo.InvariantCulture);
        }
        internal string Text() => new XElement("entity", Values.Select(kv => new XElement("f", new XAttribute("n", kv.Key), kv.Value))).ToString(System.Xml.Linq.SaveOptions.DisableFormatting);
        internal static Entity Parse(Schema schema, string text)
        {
            var e = new Entity(schema);
            foreach (var f in XElement.Parse(text).Elements("f")) e.Values[(string)f.Attribute("n")] = f.Value;
            return e;
        }
    }
}
