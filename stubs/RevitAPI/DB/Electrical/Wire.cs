// Stand-in for the host API's Wire: a wire drawn in a view; its vertices ("vertices": "x,y,z;...") and the elements its
// two ends are connected to ("ends": "51,52", an empty id for a free end) are model-file values.
using System.Linq;
namespace Autodesk.Revit.DB.Electrical
{
    public class Wire : Element
    {
        string[] EndIds => (Get("ends") ?? ",").Split(',');
        public ConnectorManager ConnectorManager => new ConnectorManager(this) { Fixed = new ConnectorSet(EndIds.Select((id, i) =>
        {
            var c = new Connector(this, new[] { "DomainElectrical" }) { End = i };
            var e = id == "" ? null : Document.GetElement(new ElementId(long.Parse(id)));
            if (e != null) c.Ref = new Connector(e, new[] { "DomainElectrical" }) { Ref = c };
            return c;
        })) };
        internal void Disconnect(int end) { var ids = EndIds; if (end < 0) return; ids[end] = ""; Set("ends", string.Join(",", ids)); }
        System.Collections.Generic.List<XYZ> Vertices => (Get("vertices") ?? "").Split(new[] { ';' }, System.StringSplitOptions.RemoveEmptyEntries).Select(XYZ.Parse).ToList();
        public int NumberOfVertices => Vertices.Count;
        public XYZ GetVertex(int index) => Vertices[index];
        public void SetVertex(int index, XYZ vertex) { var v = Vertices; v[index] = vertex; Set("vertices", string.Join(";", v)); }
        /// <summary>A wire of three vertices (the middle one halfway) between the ends; ends name the connected elements.</summary>
        internal static Wire Draw(View view, XYZ a, XYZ b, string ends)
        {
            var w = view.Document.AddElement(new Wire(), BuiltInCategory.OST_Wire, "Wire");
            w.OwnerViewId = view.Id;
            w.Data["ends"] = ends;
            w.Data["vertices"] = string.Join(";", a, (a + b) / 2, b);
            return w;
        }
    }
}
