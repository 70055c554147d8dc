// Stand-in for the host API's ParameterUtils: lists the parameter groups GroupTypeId names.
using System.Collections.Generic;
using System.Linq;
namespace Autodesk.Revit.DB
{
    public static class ParameterUtils
    {
        public static List<ForgeTypeId> GetAllBuiltInGroups() => typeof(GroupTypeId).GetFields().Select(f => (ForgeTypeId)f.GetValue(null)).ToList();
    }
}
