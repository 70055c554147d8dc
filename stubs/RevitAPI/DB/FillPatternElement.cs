// Stand-in for the host API's FillPatternElement: a fill pattern of the model.
namespace Autodesk.Revit.DB { public class FillPatternElement : Element { } }
