// Stand-in for the host API's FieldValues: the values of a primitive's domain points.
using System.Collections.Generic;
namespace Autodesk.Revit.DB.Analysis
{
    public class FieldValues
    {
        public FieldValues(IList<ValueAtPoint> values) { Values = values; }
        public IList<ValueAtPoint> Values { get; }
    }
}
