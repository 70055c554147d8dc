// Stand-in for the host API's LanguageType: the language of the host's user interface.
namespace Autodesk.Revit.ApplicationServices
{
    public enum LanguageType { English_USA, German, Spanish, French, Italian, Dutch, Chinese_Simplified, Chinese_Traditional, Japanese, Korean, Russian, Czech, Polish, Hungarian, Brazilian_Portuguese, English_GB }
}
