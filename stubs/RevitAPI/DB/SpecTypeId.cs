// Stand-in for the host API's SpecTypeId: the data types of parameters the code names, as ForgeTypeIds.
namespace Autodesk.Revit.DB
{
    public static class SpecTypeId
    {
        static ForgeTypeId A(string n) => new ForgeTypeId("autodesk.spec.aec:" + n + "-2.0.0");
        public static readonly ForgeTypeId
            Acceleration = A("acceleration"), AirFlow = A("airFlow"), AirFlowDensity = A("airFlowDensity"),
            AirFlowDividedByCoolingLoad = A("airFlowDividedByCoolingLoad"), AirFlowDividedByVolume =
            A("airFlowDividedByVolume"), Angle = A("angle"), ApparentPower = A("apparentPower"), Area = A("area"),
            AreaDividedByCoolingLoad = A("areaDividedByCoolingLoad"), AreaDividedByHeatingLoad =
            A("areaDividedByHeatingLoad"), AreaForce = A("areaForce"), BarDiameter = A("barDiameter"), CableTraySize =
            A("cableTraySize"), ColorTemperature = A("colorTemperature"), ConduitSize = A("conduitSize"), CoolingLoad
            = A("coolingLoad"), CoolingLoadDividedByArea = A("coolingLoadDividedByArea"), CoolingLoadDividedByVolume =
            A("coolingLoadDividedByVolume"), CrackWidth = A("crackWidth"), CrossSection = A("crossSection"), Currency
            = A("currency"), Current = A("current"), Custom = A("custom"), DemandFactor = A("demandFactor"),
            Displacement = A("displacement"), DuctInsulationThickness = A("ductInsulationThickness"),
            DuctLiningThickness = A("ductLiningThickness"), DuctSize = A("ductSize"), Efficacy = A("efficacy"),
            ElectricalFrequency = A("electricalFrequency"), ElectricalPotential = A("electricalPotential"),
            ElectricalPower = A("electricalPower"), ElectricalPowerDensity = A("electricalPowerDensity"),
            ElectricalResistivity = A("electricalResistivity"), ElectricalTemperature = A("electricalTemperature"),
            ElectricalTemperatureDifference = A("electricalTemperatureDifference"), Energy = A("energy"), Factor =
            A("factor"), Flow = A("flow"), Force = A("force"), HeatGain = A("heatGain"), HeatTransferCoefficient =
            A("heatTransferCoefficient"), HeatingLoad = A("heatingLoad"), HeatingLoadDividedByArea =
            A("heatingLoadDividedByArea"), HeatingLoadDividedByVolume = A("heatingLoadDividedByVolume"), HvacDensity =
            A("hvacDensity"), HvacEnergy = A("hvacEnergy"), HvacFriction = A("hvacFriction"), HvacPower =
            A("hvacPower"), HvacPowerDensity = A("hvacPowerDensity"), HvacPressure = A("hvacPressure"), HvacRoughness
            = A("hvacRoughness"), HvacSlope = A("hvacSlope"), HvacTemperature = A("hvacTemperature"),
            HvacTemperatureDifference = A("hvacTemperatureDifference"), HvacVelocity = A("hvacVelocity"),
            HvacViscosity = A("hvacViscosity"), Illuminance = A("illuminance"), Length = A("length"), LinearForce =
            A("linearForce"), LinearMoment = A("linearMoment"), Luminance = A("luminance"), LuminousFlux =
            A("luminousFlux"), LuminousIntensity = A("luminousIntensity"), Mass = A("mass"), MassDensity =
            A("massDensity"), MassPerUnitArea = A("massPerUnitArea"), MassPerUnitLength = A("massPerUnitLength"),
            Moment = A("moment"), MomentOfInertia = A("momentOfInertia"), Number = A("number"), Period = A("period"),
            Permeability = A("permeability"), PipeDimension = A("pipeDimension"), PipeInsulationThickness =
            A("pipeInsulationThickness"), PipeMassPerUnitLength = A("pipeMassPerUnitLength"), PipeSize =
            A("pipeSize"), PipingDensity = A("pipingDensity"), PipingFriction = A("pipingFriction"), PipingMass =
            A("pipingMass"), PipingPressure = A("pipingPressure"), PipingRoughness = A("pipingRoughness"), PipingSlope
            = A("pipingSlope"), PipingTemperature = A("pipingTemperature"), PipingTemperatureDifference =
            A("pipingTemperatureDifference"), PipingVelocity = A("pipingVelocity"), PipingViscosity =
            A("pipingViscosity"), PipingVolume = A("pipingVolume"), Pulsation = A("pulsation"), ReinforcementArea =
            A("reinforcementArea"), ReinforcementAreaPerUnitLength = A("reinforcementAreaPerUnitLength"),
            ReinforcementCover = A("reinforcementCover"), ReinforcementLength = A("reinforcementLength"),
            ReinforcementSpacing = A("reinforcementSpacing"), ReinforcementVolume = A("reinforcementVolume"), Rotation
            = A("rotation"), RotationalPointSpringCoefficient = A("rotationalPointSpringCoefficient"), SectionArea = A("sectionArea"), SectionDimension = A("sectionDimension"), SectionModulus
            = A("sectionModulus"), SectionProperty = A("sectionProperty"), Slope = A("slope"), SpecificHeat =
            A("specificHeat"), SpecificHeatOfVaporization = A("specificHeatOfVaporization"), Speed = A("speed"),
            Stationing = A("stationing"), Stress = A("stress"), StructuralFrequency = A("structuralFrequency"),
            StructuralVelocity = A("structuralVelocity"), ThermalConductivity = A("thermalConductivity"),
            ThermalExpansionCoefficient = A("thermalExpansionCoefficient"), ThermalMass = A("thermalMass"),
            ThermalResistance = A("thermalResistance"), Time = A("time"), UnitWeight = A("unitWeight"), Volume =
            A("volume"), WarpingConstant = A("warpingConstant"), Wattage = A("wattage"), Weight = A("weight"),
            WeightPerUnitLength = A("weightPerUnitLength"), WireDiameter = A("wireDiameter");
        public static class String { public static readonly ForgeTypeId Text = new ForgeTypeId("autodesk.spec:spec.string-2.0.0"), Url = new ForgeTypeId("autodesk.spec.string:url-2.0.0"), MultilineText = new ForgeTypeId("autodesk.spec.string:multilineText-2.0.0"); }
        public static class Int { public static readonly ForgeTypeId Integer = new ForgeTypeId("autodesk.spec:spec.int64-2.0.0"), NumberOfPoles = new ForgeTypeId("autodesk.spec.aec.electrical:numberOfPoles-2.0.0"); }
        public static class Boolean { public static readonly ForgeTypeId YesNo = new ForgeTypeId("autodesk.spec:spec.bool-1.0.0"); }
        public static class Reference { public static readonly ForgeTypeId Material = new ForgeTypeId("autodesk.spec.reference:material-1.0.0"), Image = new ForgeTypeId("autodesk.spec.reference:image-1.0.0"), LoadClassification = new ForgeTypeId("autodesk.spec.reference:loadClassification-1.0.0"); }
    }
}
