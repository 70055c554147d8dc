// Stand-in for the host API's ConnectorSet: a set of connectors.
using System.Collections;
using System.Collections.Generic;
using System.Linq;
namespace Autodesk.Revit.DB
{
    public class ConnectorSet : IEnumerable
    {
        readonly List<Connector> items;
        internal ConnectorSet(IEnumerable<Connector> items) { this.items = items.ToList(); }
        public int Size => items.Count;
        public bool IsEmpty => items.Count == 0;
        public IEnumerator GetEnumerator() => items.GetEnumerator();
    }
}
