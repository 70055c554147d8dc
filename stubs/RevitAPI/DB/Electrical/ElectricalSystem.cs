// Stand-in for the host API's ElectricalSystem: a circuit (its panel's name is the "panel" attribute).
using System.Linq;
namespace Autodesk.Revit.DB.Electrical { public class ElectricalSystem : MEPSystem
    {
        public string PanelName => Get("panel") ?? "";
        /// <summary>The panel: the electrical equipment whose panel name (or name) is the circuit's panel.</summary>
        public override FamilyInstance BaseEquipment => System.Linq.Enumerable.FirstOrDefault(System.Linq.Enumerable.OfType<FamilyInstance>(Document.Elements.Values),
            e => e.Bic == BuiltInCategory.OST_ElectricalEquipment && (e.get_Parameter(BuiltInParameter.RBS_ELEC_PANEL_NAME)?.AsString() ?? e.Name) == PanelName);
        public string CircuitNumber => Get("circuit") ?? Name;
        public string LoadName { get => Get("loadName") ?? ""; set => Set("loadName", value); }
        public double Rating { get => GetDouble("rating"); set => Set("rating", value); }
        // The model file gives volts and volt-amperes; the API answers in internal units (x 10.76391).
        const double Internal = 10.76391;
        public ElectricalSystemType SystemType => System.Enum.TryParse(Get("systemType"), out ElectricalSystemType t) ? t : ElectricalSystemType.PowerCircuit;
        public double Voltage => GetDouble("voltage") * Internal;
        public double ApparentLoad => GetDouble("load") * Internal;
        public double ApparentLoadPhaseA => GetDouble("loadA") * Internal;
        public double ApparentLoadPhaseB => GetDouble("loadB") * Internal;
        public double ApparentLoadPhaseC => GetDouble("loadC") * Internal;
        public int PolesNumber => (int)GetDouble("poles");
        public string LoadClassifications => Get("loadClassifications") ?? "";
        public double Length => GetDouble("length");
        public int RunsNumber => (int)GetDouble("runs");
        public int HotConductorsNumber => (int)GetDouble("hots");
        public int NeutralConductorsNumber => (int)GetDouble("neutrals");
        public int GroundConductorsNumber => (int)GetDouble("grounds");
        public bool AddToCircuit(ElementSet components) { SetMembers(MemberIds().Concat(components.Select(e => e.Id.Value))); return true; }
        public void SelectPanel(FamilyInstance panel) => Set("panel", panel.get_Parameter(BuiltInParameter.RBS_ELEC_PANEL_NAME)?.AsString() ?? panel.Name);
        /// <summary>Wires the circuit in the view: a wire from each member to the next, and a homerun from the first member
        /// 3 feet toward the panel (its first end free).</summary>
        public void NewWires(View view, WiringType wiringType)
        {
            var pts = MemberIds().Select(i => ((Document.GetElement(new ElementId(i))?.Location as LocationPoint)?.Point, i)).Where(p => p.Point != null).ToList();
            for (int k = 1; k < pts.Count; k++) Wire.Draw(view, pts[k - 1].Point, pts[k].Point, pts[k - 1].i + "," + pts[k].i);
            if (pts.Count == 0) return;
            var panel = (BaseEquipment?.Location as LocationPoint)?.Point ?? pts[0].Point + XYZ.BasisX;
            var toward = new XYZ(panel.X - pts[0].Point.X, panel.Y - pts[0].Point.Y, 0).Normalize();
            Wire.Draw(view, pts[0].Point + toward * 3, pts[0].Point, "," + pts[0].i);
        }
        public void RemoveFromCircuit(ElementSet components) => SetMembers(MemberIds().Where(i => !components.Any(e => e.Id.Value == i)));
    } }
