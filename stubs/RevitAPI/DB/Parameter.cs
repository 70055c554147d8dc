// Stand-in for the host API's Parameter: a named value of an element, kept in the model file.
using System;
using System.Globalization;
using System.Linq;
namespace Autodesk.Revit.DB
{
    public class Parameter
    {
        internal Parameter(Element owner, string name, StorageType storage, BuiltInParameter bip = BuiltInParameter.INVALID)
        {
            Element = owner; Definition = new Definition(name) { Storage = storage }; StorageType = storage; BuiltIn = bip;
        }
        internal object RawValue;
        internal BuiltInParameter BuiltIn { get; }
        public Element Element { get; }
        public Definition Definition { get; }
        public StorageType StorageType { get; }
        public bool IsReadOnly { get; internal set; }
        public bool IsShared { get; internal set; }
        public Guid GUID { get; internal set; }
        /// <summary>A built-in parameter's BuiltInParameter; a shared one's is its document's SharedParameterElement (of its GUID), as in the host.</summary>
        public ElementId Id => BuiltIn != BuiltInParameter.INVALID ? new ElementId((long)BuiltIn) : (IsShared ? Element?.Document?.Elements.Values.OfType<SharedParameterElement>()
            .FirstOrDefault(s => Guid.TryParse(s.Get("guid"), out var g) && g == GUID)?.Id : null) ?? new ElementId(Math.Abs(Definition.Name.GetHashCode()));
        public bool HasValue => RawValue != null;
        public bool UserModifiable => !IsReadOnly;
        public ForgeTypeId GetUnitTypeId() => Definition.GetDataType() == SpecTypeId.Length ? UnitTypeId.Feet : UnitTypeId.General;
        public string AsString() => BuiltIn == BuiltInParameter.VIEWPORT_SHEET_NUMBER && Element is View v ? v.SheetNumberPlacedOn : StorageType == StorageType.String ? (string)RawValue : null;
        public double AsDouble() => RawValue is double d ? d : RawValue is int i ? i : 0;
        public int AsInteger() => RawValue is int i ? i : 0;
        public ElementId AsElementId() => RawValue as ElementId ?? ElementId.InvalidElementId;
        public string AsValueString()
        {
            switch (StorageType)
            {
                case StorageType.Double: return AsDouble().ToString(CultureInfo.InvariantCulture);
                case StorageType.Integer: return AsInteger().ToString(CultureInfo.InvariantCulture);
                case StorageType.ElementId: var e = Element?.Document?.GetElement(AsElementId()); return e?.Name ?? AsElementId().ToString();
                default: return AsString();
            }
        }
        bool Store(object value)
        {
            if (IsReadOnly) return false;
            Element?.Document?.CheckModifiable();
            RawValue = value;
            return true;
        }
        public bool Set(string value) => StorageType == StorageType.String && Store(value);
        public bool Set(double value) => StorageType == StorageType.Double ? Store(value) : StorageType == StorageType.Integer && Store((int)value);
        public bool Set(int value) => StorageType == StorageType.Integer ? Store(value) : StorageType == StorageType.Double && Store((double)value);
        public bool Set(ElementId value) => StorageType == StorageType.ElementId && Store(value);
        public bool SetValueString(string value)
        {
            if (StorageType == StorageType.String) return Set(value);
            return double.TryParse(value, NumberStyles.Float, CultureInfo.InvariantCulture, out var d) && Set(d);
        }
        internal string Text() => RawValue is double d ? d.ToString("R", CultureInfo.InvariantCulture) : RawValue?.ToString();
        internal void Load(string text)
        {
            if (text == null) { RawValue = null; return; }
            switch (StorageType)
            {
                case StorageType.Double: RawValue = double.Parse(text, CultureInfo.InvariantCulture); break;
                case StorageType.Integer: RawValue = int.Parse(text, CultureInfo.InvariantCulture); break;
                case StorageType.ElementId: RawValue = new ElementId(long.Parse(text, CultureInfo.InvariantCulture)); break;
                default: RawValue = text; break;
            }
        }
    }
}
