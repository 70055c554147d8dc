// Stand-in for the host API's FieldBuilder: a field being added to a schema.
namespace Autodesk.Revit.DB.ExtensibleStorage
{
    public class FieldBuilder
    {
        internal FieldBuilder(string name, System.Type type) { Name = name; Type = type; }
        internal string Name { get; }
        internal System.Type Type { get; }
        public FieldBuilder SetDocumentation(string documentation) => this;
    }
}
