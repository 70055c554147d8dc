// Stand-in for the host API's MEPModel: the MEP side of a family instance: its connectors and the circuits it is on.
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.DB.Electrical;
namespace Autodesk.Revit.DB
{
    public class MEPModel
    {
        readonly FamilyInstance owner;
        internal MEPModel(FamilyInstance owner) { this.owner = owner; }
        public ConnectorManager ConnectorManager => new ConnectorManager(owner);
        /// <summary>The circuits the instance is on (named in a circuit's "elements" ids) or feeds as their panel.</summary>
        public ISet<ElectricalSystem> GetElectricalSystems() => new HashSet<ElectricalSystem>(owner.Document.Elements.Values.OfType<ElectricalSystem>()
            .Where(s => (s.Get("elements") ?? "").Split(',').Contains(owner.Id.ToString()) || s.BaseEquipment?.Id == owner.Id));
    }
}
