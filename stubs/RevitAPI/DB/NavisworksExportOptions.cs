// Stand-in for the host API's NavisworksExportOptions: the settings of an NWC export, which Document.Export writes into the file it makes.
namespace Autodesk.Revit.DB
{
    public class NavisworksExportOptions
    {
        public bool ConvertElementProperties { get; set; }
        public NavisworksCoordinates Coordinates { get; set; } = NavisworksCoordinates.Shared;
        public bool DivideFileIntoLevels { get; set; } = true;
        public bool ExportLinks { get; set; }
        public bool FindMissingMaterials { get; set; } = true;
        public NavisworksExportScope ExportScope { get; set; } = NavisworksExportScope.Model;
        public ElementId ViewId { get; set; } = ElementId.InvalidElementId;
    }
}
