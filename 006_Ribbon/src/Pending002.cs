// TEMPORARY (remove when 002 builds CSharpRunner.vb and PSched2.14.vb): holds the places of 002's CompilerRunner and
// LoadFamilyOption, which the toolbox handler calls, until 002 compiles them.
namespace Revit.GARRILOR
{
    public class CompilerRunner { public static string CompileAndRunCSharpCode(string code, Autodesk.Revit.UI.UIApplication app) => throw new System.NotImplementedException("002's CompilerRunner is not built yet."); }
    public class LoadFamilyOption : Autodesk.Revit.DB.IFamilyLoadOptions
    {
        public bool OnFamilyFound(bool familyInUse, out bool overwriteParameterValues) { overwriteParameterValues = false; return true; }
        public bool OnSharedFamilyFound(Autodesk.Revit.DB.Family sharedFamily, bool familyInUse, out Autodesk.Revit.DB.FamilySource source, out bool overwriteParameterValues) { source = 0; overwriteParameterValues = false; return true; }
    }
}
