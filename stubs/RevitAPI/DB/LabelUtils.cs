// Stand-in for the host API's LabelUtils: the user-visible names of built-in parameters, specs and groups.
using System.Globalization;
using System.Linq;
namespace Autodesk.Revit.DB
{
    public static class LabelUtils
    {
        static string Words(string s) => CultureInfo.InvariantCulture.TextInfo.ToTitleCase(s.Replace('_', ' ').ToLowerInvariant());
        /// <summary>"RBS_ELEC_APPARENT_LOAD" gives "Elec Apparent Load" (the prefix dropped, words capitalised);
        /// "ALL_MODEL_MARK" gives "Mark".</summary>
        public static string GetLabelFor(BuiltInParameter parameterId)
        {
            var n = parameterId.ToString();
            var parts = n.Split('_');
            return Words(string.Join("_", parts.Skip(n.StartsWith("ALL_MODEL_") ? 2 : parts.Length > 1 ? 1 : 0).Where(p => p != "PARAM")));
        }
        public static string GetLabelForSpec(ForgeTypeId specTypeId) => Words(DefinitionFile.TypeName(specTypeId));
        public static string GetLabelForGroup(ForgeTypeId groupTypeId) => Words(DefinitionFile.TypeName(groupTypeId));
    }
}
