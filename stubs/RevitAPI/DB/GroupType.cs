// Stand-in for the host API's GroupType: a group's type (its attached detail group types are a model-file value,
// "attached": ids).
using System.Collections.Generic;
using System.Linq;
namespace Autodesk.Revit.DB
{
    public class GroupType : ElementType
    {
        public ICollection<ElementId> GetAvailableAttachedDetailGroupTypeIds() =>
            (Get("attached") ?? "").Split(new[] { ',' }, System.StringSplitOptions.RemoveEmptyEntries).Select(s => new ElementId(long.Parse(s))).ToList();
    }
}
