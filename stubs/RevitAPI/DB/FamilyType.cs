// Stand-in for the host API's FamilyType: one type of a family document with its parameter values (<ftype> of
// the model file's <family> block).
using System.Globalization;
using System.Linq;
using System.Xml.Linq;
namespace Autodesk.Revit.DB
{
    public class FamilyType
    {
        internal readonly XElement X;
        internal FamilyType(XElement x) { X = x; }
        public string Name => (string)X.Attribute("name");
        internal string Raw(FamilyParameter p) => (string)X.Elements("v").FirstOrDefault(v => (string)v.Attribute("p") == p.Definition.Name);
        public bool HasValue(FamilyParameter p) => Raw(p) != null;
        public double? AsDouble(FamilyParameter p) => Raw(p) is string s ? double.Parse(s, CultureInfo.InvariantCulture) : (double?)null;
        public int? AsInteger(FamilyParameter p) => Raw(p) is string s ? int.Parse(s, CultureInfo.InvariantCulture) : (int?)null;
        public string AsString(FamilyParameter p) => Raw(p);
        public ElementId AsElementId(FamilyParameter p) => Raw(p) is string s ? new ElementId(long.Parse(s, CultureInfo.InvariantCulture)) : ElementId.InvalidElementId;
        public string AsValueString(FamilyParameter p) => Raw(p) ?? "";
        public override bool Equals(object obj) => obj is FamilyType t && t.X == X;
        public override int GetHashCode() => X.GetHashCode();
    }
}
