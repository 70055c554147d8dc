// Stand-in for the host API's Connector: one connector of an element: its domain, its circuit type or flow direction, and its flow.
using System;
using System.Globalization;
using Autodesk.Revit.DB.Electrical;
namespace Autodesk.Revit.DB
{
    public class Connector
    {
        internal Connector(Element owner, string[] parts)
        {
            Owner = owner;
            Domain = (Domain)Enum.Parse(typeof(Domain), parts[0]);
            if (parts.Length > 1 && Enum.TryParse(parts[1], out ElectricalSystemType t)) ElectricalSystemType = t;
            if (parts.Length > 1 && Enum.TryParse(parts[1], out FlowDirectionType f)) AssignedFlowDirection = f;
            if (parts.Length > 2) Flow = double.Parse(parts[2], CultureInfo.InvariantCulture);
        }
        public Element Owner { get; }
        public Domain Domain { get; }
        public ElectricalSystemType ElectricalSystemType { get; }
        public FlowDirectionType AssignedFlowDirection { get; }
        public double Flow { get; }
        /// <summary>Only a wire's ends are connected (to the elements its "ends" value names); other connectors are not.</summary>
        internal Connector Ref; internal int End = -1;
        public bool IsConnected => Ref != null;
        public ConnectorSet AllRefs => new ConnectorSet(Ref == null ? new Connector[0] : new[] { Ref });
        public void DisconnectFrom(Connector connector) { (Owner as Wire)?.Disconnect(End); (connector.Owner as Wire)?.Disconnect(connector.End); }
    }
}
