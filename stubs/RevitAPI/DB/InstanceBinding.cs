// Stand-in for the host API's InstanceBinding: the parameter is on each element of the categories.
namespace Autodesk.Revit.DB { public class InstanceBinding : ElementBinding { public InstanceBinding(CategorySet categories) : base(categories) { } public InstanceBinding() : base(null) { } } }
