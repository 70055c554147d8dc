// Stand-in for the host API's FieldDomainPointsByUV: the points of a face that carry values.
using System.Collections.Generic;
namespace Autodesk.Revit.DB.Analysis
{
    public class FieldDomainPointsByUV
    {
        public FieldDomainPointsByUV(IList<UV> points) { Points = points; }
        public IList<UV> Points { get; }
    }
}
