// Stand-in for the host API's ConnectorManager: the connectors of an element.
using System.Linq;
namespace Autodesk.Revit.DB
{
    public class ConnectorManager
    {
        readonly Element owner;
        internal ConnectorManager(Element owner) { this.owner = owner; }
        /// <summary>From the model file's "connectors" value: "Domain SystemType-or-FlowDirection [flow]" entries split by ';'.</summary>
        internal ConnectorSet Fixed;
        public ConnectorSet Connectors => Fixed ?? new ConnectorSet((owner.Get("connectors") ?? "").Split(new[] { ';' }, System.StringSplitOptions.RemoveEmptyEntries).Select(c => new Connector(owner, c.Trim().Split(' '))));
        public ConnectorSet UnusedConnectors => Connectors;
    }
}
