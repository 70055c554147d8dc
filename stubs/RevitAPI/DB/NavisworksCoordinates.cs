// Stand-in for the host API's NavisworksCoordinates: the coordinates an NWC export uses.
namespace Autodesk.Revit.DB
{
    public enum NavisworksCoordinates { Internal, Shared }
}
