// Stand-in for the host API's InternalDefinition: the definition of a parameter held by a document.
namespace Autodesk.Revit.DB { public class InternalDefinition : Definition { internal InternalDefinition(string name) : base(name) { } } }
