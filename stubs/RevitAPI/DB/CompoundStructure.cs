// Stand-in for the host API's CompoundStructure: the layers of a wall, floor or roof type.
using System.Collections.Generic;
namespace Autodesk.Revit.DB
{
    public class CompoundStructure
    {
        readonly IList<CompoundStructureLayer> layers;
        internal CompoundStructure(IList<CompoundStructureLayer> layers) { this.layers = layers; }
        public IList<CompoundStructureLayer> GetLayers() => layers;
    }
}
