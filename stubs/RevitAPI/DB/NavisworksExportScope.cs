// Stand-in for the host API's NavisworksExportScope: what an NWC export takes.
namespace Autodesk.Revit.DB
{
    public enum NavisworksExportScope { Model, SelectedElements, View }
}
