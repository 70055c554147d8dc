// Stand-in for the host API's HostObjAttributes: the type of a wall, floor or roof, with its layers ("layers" attribute:
// "materialId:width;..." in feet).
using System.Linq;
namespace Autodesk.Revit.DB
{
    public class HostObjAttributes : ElementType
    {
        public CompoundStructure GetCompoundStructure() => new CompoundStructure((Get("layers") ?? "").Split(';').Where(l => l.Contains(":"))
            .Select(l => new CompoundStructureLayer(new ElementId(long.Parse(l.Split(':')[0])), double.Parse(l.Split(':')[1], System.Globalization.CultureInfo.InvariantCulture))).ToList());
    }
}
