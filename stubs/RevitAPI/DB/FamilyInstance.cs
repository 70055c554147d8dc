// Stand-in for the host API's FamilyInstance: a placed family (fixtures, equipment, windows...).
namespace Autodesk.Revit.DB
{
    public class FamilyInstance : Element
    {
        public FamilySymbol Symbol { get => Document?.GetElement(GetTypeId()) as FamilySymbol; set => ChangeTypeId(value.Id); }
        public Architecture.Room Room => Document?.GetRoomAtPoint((Location as LocationPoint)?.Point);
        public Mechanical.Space Space => Document?.GetSpaceAtPoint((Location as LocationPoint)?.Point);
        public Element Host => Document?.GetElement(new ElementId((long)GetDouble("host")));
        /// <summary>Furniture has no MEP model (null), as in the host.</summary>
        public MEPModel MEPModel => Bic == BuiltInCategory.OST_Furniture ? null : new MEPModel(this);
        double Turn => (Location as LocationPoint)?.Rotation ?? 0;
        /// <summary>The instance's axes come from its location's rotation; a flip is a model-file value ("facingFlipped").</summary>
        public XYZ HandOrientation => new XYZ(System.Math.Cos(Turn), System.Math.Sin(Turn), 0);
        public XYZ FacingOrientation => new XYZ(-System.Math.Sin(Turn), System.Math.Cos(Turn), 0);
        public bool FacingFlipped => Get("facingFlipped") == "true";
        public bool CanFlipWorkPlane => false;
        public bool IsWorkPlaneFlipped => false;
        public Transform GetTotalTransform()
        {
            var t = Transform.CreateRotationAtPoint(XYZ.BasisZ, Turn, XYZ.Zero);
            t.Origin = (Location as LocationPoint)?.Point ?? XYZ.Zero;
            return t;
        }
    }
}
