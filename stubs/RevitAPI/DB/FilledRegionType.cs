// Stand-in for the host API's FilledRegionType: a fill style (its pattern ids are parameters in the model file).
namespace Autodesk.Revit.DB { public class FilledRegionType : ElementType { } }
