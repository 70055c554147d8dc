// Stand-in for the host API's Domain: the kind of a connector.
namespace Autodesk.Revit.DB
{
    public enum Domain { DomainUndefined, DomainHvac, DomainPiping, DomainElectrical, DomainCableTrayConduit }
}
