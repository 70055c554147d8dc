// Stand-in for the host API's TypeBinding: the parameter is on each element type of the categories.
namespace Autodesk.Revit.DB { public class TypeBinding : ElementBinding { public TypeBinding(CategorySet categories) : base(categories) { } public TypeBinding() : base(null) { } } }
