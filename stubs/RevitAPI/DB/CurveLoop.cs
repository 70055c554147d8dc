// Stand-in for the host API's CurveLoop: a closed chain of curves (a crop shape).
using System.Collections.Generic;
using System.Linq;
namespace Autodesk.Revit.DB
{
    public class CurveLoop : IEnumerable<Curve>
    {
        internal List<Curve> Curves = new List<Curve>();
        public static CurveLoop Create(IList<Curve> curves) => new CurveLoop { Curves = curves.ToList() };
        public void Append(Curve curve) => Curves.Add(curve);
        public void Transform(Transform transform) => Curves = Curves.Select(c => (Curve)Line.CreateBound(transform.OfPoint(c.GetEndPoint(0)), transform.OfPoint(c.GetEndPoint(1)))).ToList();
        public IEnumerator<Curve> GetEnumerator() => Curves.GetEnumerator();
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() => GetEnumerator();
    }
}
