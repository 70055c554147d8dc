// Stand-in for the host API's FamilyParameter: a parameter of a family document, kept as a <fparam> entry of the
// model file's <family> block (name, data type, group, instance or type, shared guid, formula).
using System;
using System.Xml.Linq;
namespace Autodesk.Revit.DB
{
    public class FamilyParameter
    {
        internal readonly XElement X;
        internal FamilyParameter(XElement x) { X = x; }
        string A(string n) => (string)X.Attribute(n);
        public Definition Definition => new Definition(A("name")) { Spec = new ForgeTypeId(A("spec")), Group = new ForgeTypeId(A("group")) };
        public StorageType StorageType => StorageOf(new ForgeTypeId(A("spec")));
        public bool IsInstance => A("instance") == "true";
        public bool IsShared => A("guid") != null;
        public Guid GUID => IsShared ? new Guid(A("guid")) : Guid.Empty;
        public string Formula => A("formula");
        public bool UserModifiable => A("userModifiable") != "false";
        public bool IsDeterminedByFormula => !string.IsNullOrEmpty(Formula);
        public ElementId Id => new ElementId(Math.Abs(A("name").GetHashCode()));
        public ForgeTypeId GetUnitTypeId() => new ForgeTypeId(A("spec")) == SpecTypeId.Length ? UnitTypeId.Feet : UnitTypeId.General;
        public override bool Equals(object obj) => obj is FamilyParameter f && f.X == X;
        public override int GetHashCode() => X.GetHashCode();
        internal static StorageType StorageOf(ForgeTypeId spec)
        {
            if (spec == SpecTypeId.String.Text || spec == SpecTypeId.String.Url || spec == SpecTypeId.String.MultilineText) return StorageType.String;
            if (spec == SpecTypeId.Int.Integer || spec == SpecTypeId.Int.NumberOfPoles || spec == SpecTypeId.Boolean.YesNo) return StorageType.Integer;
            if (spec.TypeId.StartsWith("autodesk.spec.reference")) return StorageType.ElementId;
            return spec.Empty() ? StorageType.String : StorageType.Double;
        }
    }
}
