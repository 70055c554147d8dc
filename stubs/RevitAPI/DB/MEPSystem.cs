// Stand-in for the host API's MEPSystem: a system (a circuit...) of elements fed by its base equipment; the members are
// the ids in the model file's "elements" attribute ("51,52").
using System.Linq;
namespace Autodesk.Revit.DB
{
    public class MEPSystem : Element
    {
        public virtual FamilyInstance BaseEquipment => null;
        public ElementSet Elements
        {
            get
            {
                var set = new ElementSet();
                foreach (var id in MemberIds()) set.Insert(Document.GetElement(new ElementId(id)));
                return set;
            }
        }
        internal long[] MemberIds() => (Get("elements") ?? "").Split(',').Where(s => s.Trim() != "").Select(long.Parse).ToArray();
        internal void SetMembers(System.Collections.Generic.IEnumerable<long> ids) => Set("elements", string.Join(",", ids.Distinct()));
    }
}
