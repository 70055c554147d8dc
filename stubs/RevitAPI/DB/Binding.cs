// Stand-in for the host API's Binding: how a project parameter is bound to categories.
namespace Autodesk.Revit.DB { public abstract class Binding { } }
