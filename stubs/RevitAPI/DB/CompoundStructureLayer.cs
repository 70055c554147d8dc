// Stand-in for the host API's CompoundStructureLayer: one layer: its material and width.
namespace Autodesk.Revit.DB
{
    public class CompoundStructureLayer
    {
        public CompoundStructureLayer(ElementId materialId, double width) { MaterialId = materialId; Width = width; }
        public ElementId MaterialId { get; set; }
        public double Width { get; set; }
    }
}
