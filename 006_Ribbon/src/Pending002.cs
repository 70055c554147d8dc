// TEMPORARY (remove when 002 builds CSharpRunner.vb): holds the place of 002's CompilerRunner, which the toolbox
// handler calls, until 002 compiles it.
namespace Revit.GARRILOR
{
    public class CompilerRunner { public static string CompileAndRunCSharpCode(string code, Autodesk.Revit.UI.UIApplication app) => throw new System.NotImplementedException("002's CompilerRunner is not built yet."); }
}
