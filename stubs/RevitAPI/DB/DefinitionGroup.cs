// Stand-in for the host API's DefinitionGroup: a named group of a shared-parameter file.
namespace Autodesk.Revit.DB
{
    public class DefinitionGroup
    {
        internal DefinitionGroup(string name, DefinitionFile file) { Name = name; File = file; Definitions = new Definitions(this); }
        internal DefinitionFile File { get; }
        public string Name { get; }
        public Definitions Definitions { get; }
    }
}
