// Stand-in for the host API's SpecUtils: lists the data types SpecTypeId names.
using System.Collections.Generic;
using System.Linq;
namespace Autodesk.Revit.DB
{
    public static class SpecUtils
    {
        public static List<ForgeTypeId> GetAllSpecs() => typeof(SpecTypeId).GetNestedTypes().Prepend(typeof(SpecTypeId))
            .SelectMany(t => t.GetFields()).Select(f => (ForgeTypeId)f.GetValue(null)).ToList();
    }
}
