// Stand-in for the host API's Space: an MEP space; its room is the room whose box holds its location point.
namespace Autodesk.Revit.DB.Mechanical
{
    public class Space : SpatialElement
    {
        public Architecture.Room Room => Document?.GetRoomAtPoint((Location as LocationPoint)?.Point);
        /// <summary>The space's energy-analysis values are model-file values of the same names.</summary>
        double D(string k) => GetDouble(k);
        T En<T>(string k) where T : struct => System.Enum.TryParse(Get(k), out T v) ? v : default(T);
        public double AreaperPerson { get => D("AreaperPerson"); set => Set("AreaperPerson", value); }
        public double CeilingReflectance { get => D("CeilingReflectance"); set => Set("CeilingReflectance", value); }
        public double FloorReflectance { get => D("FloorReflectance"); set => Set("FloorReflectance", value); }
        public double WallReflectance { get => D("WallReflectance"); set => Set("WallReflectance", value); }
        public double DesignCoolingLoad { get => D("DesignCoolingLoad"); set => Set("DesignCoolingLoad", value); }
        public double DesignExhaustAirflow { get => D("DesignExhaustAirflow"); set => Set("DesignExhaustAirflow", value); }
        public double DesignHVACLoadperArea { get => D("DesignHVACLoadperArea"); set => Set("DesignHVACLoadperArea", value); }
        public double DesignOtherLoadperArea { get => D("DesignOtherLoadperArea"); set => Set("DesignOtherLoadperArea", value); }
        public double DesignPowerLoad { get => D("DesignPowerLoad"); set => Set("DesignPowerLoad", value); }
        public double DesignReturnAirflow { get => D("DesignReturnAirflow"); set => Set("DesignReturnAirflow", value); }
        public double DesignSupplyAirflow { get => D("DesignSupplyAirflow"); set => Set("DesignSupplyAirflow", value); }
        public double LatentHeatGainperPerson { get => D("LatentHeatGainperPerson"); set => Set("LatentHeatGainperPerson", value); }
        public double SensibleHeatGainperPerson { get => D("SensibleHeatGainperPerson"); set => Set("SensibleHeatGainperPerson", value); }
        public double LightingCalculationWorkplane { get => D("LightingCalculationWorkplane"); set => Set("LightingCalculationWorkplane", value); }
        public double NumberofPeople { get => D("NumberofPeople"); set => Set("NumberofPeople", value); }
        public OccupancyUnit OccupancyUnit { get => En<OccupancyUnit>("OccupancyUnit"); set => Set("OccupancyUnit", value); }
        public BaseLoadOn LightingLoadUnit { get => En<BaseLoadOn>("LightingLoadUnit"); set => Set("LightingLoadUnit", value); }
        public BaseLoadOn PowerLoadUnit { get => En<BaseLoadOn>("PowerLoadUnit"); set => Set("PowerLoadUnit", value); }
        public BaseLoadOn BaseHeatLoadOn { get => En<BaseLoadOn>("BaseHeatLoadOn"); set => Set("BaseHeatLoadOn", value); }
        public SpaceType SpaceType { get => En<SpaceType>("SpaceType"); set => Set("SpaceType", value); }
        public ConditionType ConditionType { get => En<ConditionType>("ConditionType"); set => Set("ConditionType", value); }
        public ReturnAirflowType ReturnAirflow { get => En<ReturnAirflowType>("ReturnAirflow"); set => Set("ReturnAirflow", value); }
        public bool IsPointInSpace(XYZ point) => Box != null && Box.Min.X <= point.X && point.X <= Box.Max.X && Box.Min.Y <= point.Y && point.Y <= Box.Max.Y && Box.Min.Z <= point.Z && point.Z < Box.Max.Z;
    }
}
