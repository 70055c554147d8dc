// Stand-in for the host API's ValueAtPoint: the values of one domain point.
using System.Collections.Generic;
namespace Autodesk.Revit.DB.Analysis
{
    public class ValueAtPoint
    {
        public ValueAtPoint(IList<double> values) { Values = values; }
        public IList<double> Values { get; }
    }
}
