// Stand-in for the host API's Zone: an HVAC zone and its spaces ("spaces": ids, a model-file value); the default zone
// is the one named "Default".
using System.Linq;
namespace Autodesk.Revit.DB.Mechanical
{
    public class Zone : Element
    {
        public SpaceSet Spaces
        {
            get
            {
                var set = new SpaceSet();
                foreach (var s in (Get("spaces") ?? "").Split(new[] { ',' }, System.StringSplitOptions.RemoveEmptyEntries)) if (Document.GetElement(new ElementId(long.Parse(s))) is Space sp) set.Insert(sp);
                return set;
            }
        }
        public bool AddSpaces(SpaceSet spaces) { Set("spaces", string.Join(",", Spaces.Concat(spaces).Distinct().Select(s => s.Id))); return true; }
        public bool IsDefaultZone => Name == "Default";
    }
}
