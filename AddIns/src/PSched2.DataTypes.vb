Imports System.Security
Imports Autodesk.Revit.DB

Partial Public Class PSched2
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Fills LegacyDataTypeDictionary from a fixed table of upper-case names. Dictionary.Add throws
    ''' ArgumentException on a repeated key, so calling this a second time without clearing the
    ''' dictionary fails at the first entry. Callers look names up after ToUpper, so every key here
    ''' must stay upper case.
    ''' </summary>
    Private Sub CreateDictionaryLegacyDataTypesToForgeTypeID()

        LegacyDataTypeDictionary.Add("ACCELERATION", SpecTypeId.Acceleration)
        LegacyDataTypeDictionary.Add("ANGLE", SpecTypeId.Angle)
        LegacyDataTypeDictionary.Add("AREA", SpecTypeId.Area)
        LegacyDataTypeDictionary.Add("AREAFORCE", SpecTypeId.AreaForce)
        ' Several legacy names share one spec id; AREAFORCE and AREAFORCEPERLENGTH both give
        ' AreaForce. A spec id therefore cannot be turned back into a unique legacy name from this
        ' table.
        LegacyDataTypeDictionary.Add("AREAFORCEPERLENGTH", SpecTypeId.AreaForce)
        LegacyDataTypeDictionary.Add("BARDIAMETER", SpecTypeId.BarDiameter)
        LegacyDataTypeDictionary.Add("COLORTEMPERATURE", SpecTypeId.ColorTemperature)
        LegacyDataTypeDictionary.Add("CRACKWIDTH", SpecTypeId.CrackWidth)
        LegacyDataTypeDictionary.Add("CURRENCY", SpecTypeId.Currency)
        LegacyDataTypeDictionary.Add("CUSTOM", SpecTypeId.Custom)
        LegacyDataTypeDictionary.Add("DISPLACEMENTDEFLECTION", SpecTypeId.Displacement)
        LegacyDataTypeDictionary.Add("ELECTRICALAPPARENTPOWER", SpecTypeId.ApparentPower)
        LegacyDataTypeDictionary.Add("ELECTRICALCABLETRAYSIZE", SpecTypeId.CableTraySize)
        LegacyDataTypeDictionary.Add("ELECTRICALCONDUITSIZE", SpecTypeId.ConduitSize)
        LegacyDataTypeDictionary.Add("ELECTRICALCURRENT", SpecTypeId.Current)
        LegacyDataTypeDictionary.Add("ELECTRICALDEMANDFACTOR", SpecTypeId.DemandFactor)
        LegacyDataTypeDictionary.Add("ELECTRICALEFFICACY", SpecTypeId.Efficacy)
        LegacyDataTypeDictionary.Add("ELECTRICALFREQUENCY", SpecTypeId.ElectricalFrequency)
        LegacyDataTypeDictionary.Add("ELECTRICALILLUMINANCE", SpecTypeId.Illuminance)
        LegacyDataTypeDictionary.Add("ELECTRICALLUMINANCE", SpecTypeId.Luminance)
        LegacyDataTypeDictionary.Add("ELECTRICALLUMINOUSFLUX", SpecTypeId.LuminousFlux)
        LegacyDataTypeDictionary.Add("ELECTRICALLUMINOUSINTENSITY", SpecTypeId.LuminousIntensity)
        LegacyDataTypeDictionary.Add("ELECTRICALPOTENTIAL", SpecTypeId.ElectricalPotential)
        LegacyDataTypeDictionary.Add("ELECTRICALPOWER", SpecTypeId.ElectricalPower)
        LegacyDataTypeDictionary.Add("ELECTRICALPOWERDENSITY", SpecTypeId.ElectricalPowerDensity)

        LegacyDataTypeDictionary.Add("ELECTRICALRESISTIVITY", SpecTypeId.ElectricalResistivity)
        LegacyDataTypeDictionary.Add("ELECTRICALTEMPERATURE", SpecTypeId.ElectricalTemperature)
        LegacyDataTypeDictionary.Add("ELECTRICALTEMPERATUREDIFFERENCE", SpecTypeId.ElectricalTemperatureDifference)
        LegacyDataTypeDictionary.Add("ELECTRICALWATTAGE", SpecTypeId.Wattage)
        LegacyDataTypeDictionary.Add("ENERGY", SpecTypeId.Energy)
        ' Stored as Nothing, so ReturnParameterTypeFromName returns Nothing for this name exactly
        ' as it does for an unknown one.
        LegacyDataTypeDictionary.Add("FAMILYTYPE", Nothing)
        LegacyDataTypeDictionary.Add("FIXTUREUNIT", SpecTypeId.Number) 'in case still using Revit 2019 or earlier
        LegacyDataTypeDictionary.Add("FORCE", SpecTypeId.Force)
        LegacyDataTypeDictionary.Add("FORCELENGTHPERANGLE", SpecTypeId.RotationalPointSpringCoefficient)
        LegacyDataTypeDictionary.Add("FORCEPERLENGTH", SpecTypeId.Force)

        LegacyDataTypeDictionary.Add("HVACAIRFLOW", SpecTypeId.AirFlow)
        LegacyDataTypeDictionary.Add("HVACAIRFLOWDENSITY", SpecTypeId.AirFlowDensity)
        LegacyDataTypeDictionary.Add("HVACAIRFLOWDIVIDEDBYCOOLINGLOAD", SpecTypeId.AirFlowDividedByCoolingLoad)
        LegacyDataTypeDictionary.Add("HVACAIRFLOWDIVIDEDBYVOLUME", SpecTypeId.AirFlowDividedByVolume)
        LegacyDataTypeDictionary.Add("HVACAREADIVIDEDBYCOOLINGLOAD", SpecTypeId.AreaDividedByCoolingLoad)
        LegacyDataTypeDictionary.Add("HVACAREADIVIDEDBYHEATINGLOAD", SpecTypeId.AreaDividedByHeatingLoad)
        LegacyDataTypeDictionary.Add("HVACCOEFFICIENTOFHEATTRANSFER", SpecTypeId.HeatTransferCoefficient)
        LegacyDataTypeDictionary.Add("HVACCOOLINGLOAD", SpecTypeId.CoolingLoad)
        LegacyDataTypeDictionary.Add("HVACCOOLINGLOADDIVIDEDBYAREA", SpecTypeId.CoolingLoadDividedByArea)
        LegacyDataTypeDictionary.Add("HVACCOOLINGLOADDIVIDEDBYVOLUME", SpecTypeId.CoolingLoadDividedByVolume)
        LegacyDataTypeDictionary.Add("HVACCROSSSECTION", SpecTypeId.CrossSection)
        LegacyDataTypeDictionary.Add("HVACDENSITY", SpecTypeId.HvacDensity)

        LegacyDataTypeDictionary.Add("HVACDUCTINSULATIONTHICKNESS", SpecTypeId.DuctInsulationThickness)
        LegacyDataTypeDictionary.Add("HVACDUCTLININGTHICKNESS", SpecTypeId.DuctLiningThickness)
        LegacyDataTypeDictionary.Add("HVACDUCTSIZE", SpecTypeId.DuctSize)
        LegacyDataTypeDictionary.Add("HVACENERGY", SpecTypeId.HvacEnergy)
        LegacyDataTypeDictionary.Add("HVACFACTOR", SpecTypeId.Factor)
        LegacyDataTypeDictionary.Add("HVACFRICTION", SpecTypeId.HvacFriction)
        LegacyDataTypeDictionary.Add("HVACHEATGAIN", SpecTypeId.HeatGain)
        LegacyDataTypeDictionary.Add("HVACHEATINGLOAD", SpecTypeId.HeatingLoad)
        LegacyDataTypeDictionary.Add("HVACHEATINGLOADDIVIDEDBYAREA", SpecTypeId.HeatingLoadDividedByArea)
        LegacyDataTypeDictionary.Add("HVACHEATINGLOADDIVIDEDBYVOLUME", SpecTypeId.HeatingLoadDividedByVolume)
        LegacyDataTypeDictionary.Add("HVACPERMEABILITY", SpecTypeId.Permeability)
        LegacyDataTypeDictionary.Add("HVACPOWER", SpecTypeId.HvacPower)
        LegacyDataTypeDictionary.Add("HVACPOWERDENSITY", SpecTypeId.HvacPowerDensity)
        LegacyDataTypeDictionary.Add("HVACPRESSURE", SpecTypeId.HvacPressure)
        LegacyDataTypeDictionary.Add("HVACROUGHNESS", SpecTypeId.HvacRoughness)
        LegacyDataTypeDictionary.Add("HVACSLOPE", SpecTypeId.HvacSlope)
        LegacyDataTypeDictionary.Add("HVACSPECIFICHEAT", SpecTypeId.SpecificHeat)
        LegacyDataTypeDictionary.Add("HVACSPECIFICHEATOFVAPORIZATION", SpecTypeId.SpecificHeatOfVaporization)
        LegacyDataTypeDictionary.Add("HVACTEMPERATURE", SpecTypeId.HvacTemperature)
        LegacyDataTypeDictionary.Add("HVACTEMPERATUREDIFFERENCE", SpecTypeId.HvacTemperatureDifference)
        LegacyDataTypeDictionary.Add("HVACTHERMALCONDUCTIVITY", SpecTypeId.ThermalConductivity)
        LegacyDataTypeDictionary.Add("HVACTHERMALMASS", SpecTypeId.ThermalMass)
        LegacyDataTypeDictionary.Add("HVACTHERMALRESISTANCE", SpecTypeId.ThermalResistance)
        LegacyDataTypeDictionary.Add("HVACVELOCITY", SpecTypeId.HvacVelocity)
        LegacyDataTypeDictionary.Add("HVACVISCOSITY", SpecTypeId.HvacViscosity)
        LegacyDataTypeDictionary.Add("IMAGE", SpecTypeId.Reference.Image)
        LegacyDataTypeDictionary.Add("INTEGER", SpecTypeId.Int.Integer)
        LegacyDataTypeDictionary.Add("INVALID", Nothing)
        LegacyDataTypeDictionary.Add("LENGTH", SpecTypeId.Length)
        LegacyDataTypeDictionary.Add("LINEARFORCE", SpecTypeId.LinearForce)
        LegacyDataTypeDictionary.Add("LINEARFORCELENGTHPERANGLE", SpecTypeId.Length)
        LegacyDataTypeDictionary.Add("LINEARFORCEPERLENGTH", SpecTypeId.LinearForce)
        LegacyDataTypeDictionary.Add("LINEARMOMENT", SpecTypeId.LinearMoment)
        LegacyDataTypeDictionary.Add("LOADCLASSIFICATION", SpecTypeId.Reference.LoadClassification)
        LegacyDataTypeDictionary.Add("MASS", SpecTypeId.Mass)

        LegacyDataTypeDictionary.Add("MASSDENSITY", SpecTypeId.MassDensity)
        LegacyDataTypeDictionary.Add("MASSPERUNITAREA", SpecTypeId.MassPerUnitArea)
        LegacyDataTypeDictionary.Add("MASSPERUNITLENGTH", SpecTypeId.MassPerUnitLength)
        LegacyDataTypeDictionary.Add("MATERIAL", SpecTypeId.Reference.Material)
        LegacyDataTypeDictionary.Add("MOMENT", SpecTypeId.Moment)
        LegacyDataTypeDictionary.Add("MOMENTOFINERTIA", SpecTypeId.MomentOfInertia)
        LegacyDataTypeDictionary.Add("MULTILINETEXT", SpecTypeId.String.MultilineText)
        LegacyDataTypeDictionary.Add("NUMBER", SpecTypeId.Number)
        LegacyDataTypeDictionary.Add("NUMBEROFPOLES", SpecTypeId.Int.NumberOfPoles)
        LegacyDataTypeDictionary.Add("PERIOD", SpecTypeId.Period)
        LegacyDataTypeDictionary.Add("PIPEDIMENSION", SpecTypeId.PipeDimension)
        LegacyDataTypeDictionary.Add("PIPEINSULATIONTHICKNESS", SpecTypeId.PipeInsulationThickness)
        LegacyDataTypeDictionary.Add("PIPEMASS", SpecTypeId.PipingMass)
        LegacyDataTypeDictionary.Add("PIPEMASSPERUNITLENGTH", SpecTypeId.PipeMassPerUnitLength)
        LegacyDataTypeDictionary.Add("PIPESIZE", SpecTypeId.PipeSize)
        LegacyDataTypeDictionary.Add("PIPINGDENSITY", SpecTypeId.PipingDensity)
        LegacyDataTypeDictionary.Add("PIPINGFLOW", SpecTypeId.Flow)
        LegacyDataTypeDictionary.Add("PIPINGFRICTION", SpecTypeId.PipingFriction)
        LegacyDataTypeDictionary.Add("PIPINGPRESSURE", SpecTypeId.PipingPressure)
        LegacyDataTypeDictionary.Add("PIPINGROUGHNESS", SpecTypeId.PipingRoughness)
        LegacyDataTypeDictionary.Add("PIPINGSLOPE", SpecTypeId.PipingSlope)
        LegacyDataTypeDictionary.Add("PIPINGTEMPERATURE", SpecTypeId.PipingTemperature)
        LegacyDataTypeDictionary.Add("PIPINGTEMPERATUREDIFFERENCE", SpecTypeId.PipingTemperatureDifference)
        LegacyDataTypeDictionary.Add("PIPINGVELOCITY", SpecTypeId.PipingVelocity)
        LegacyDataTypeDictionary.Add("PIPINGVISCOSITY", SpecTypeId.PipingViscosity)
        LegacyDataTypeDictionary.Add("PIPINGVOLUME", SpecTypeId.PipingVolume)
        LegacyDataTypeDictionary.Add("PULSATION", SpecTypeId.Pulsation)
        LegacyDataTypeDictionary.Add("REINFORCEMENTAREA", SpecTypeId.ReinforcementArea)
        LegacyDataTypeDictionary.Add("REINFORCEMENTAREAPERUNITLENGTH", SpecTypeId.ReinforcementAreaPerUnitLength)
        LegacyDataTypeDictionary.Add("REINFORCEMENTCOVER", SpecTypeId.ReinforcementCover)
        LegacyDataTypeDictionary.Add("REINFORCEMENTLENGTH", SpecTypeId.ReinforcementLength)
        LegacyDataTypeDictionary.Add("REINFORCEMENTSPACING", SpecTypeId.ReinforcementSpacing)
        LegacyDataTypeDictionary.Add("REINFORCEMENTVOLUME", SpecTypeId.ReinforcementVolume)
        LegacyDataTypeDictionary.Add("ROTATION", SpecTypeId.Rotation)
        LegacyDataTypeDictionary.Add("SECTIONAREA", SpecTypeId.SectionArea)
        LegacyDataTypeDictionary.Add("SECTIONDIMENSION", SpecTypeId.SectionDimension)
        LegacyDataTypeDictionary.Add("SECTIONMODULUS", SpecTypeId.SectionModulus)
        LegacyDataTypeDictionary.Add("SECTIONPROPERTY", SpecTypeId.SectionProperty)
        LegacyDataTypeDictionary.Add("SLOPE", SpecTypeId.Slope)
        LegacyDataTypeDictionary.Add("SPEED", SpecTypeId.Speed)
        LegacyDataTypeDictionary.Add("STATIONING", SpecTypeId.Stationing)
        LegacyDataTypeDictionary.Add("STRESS", SpecTypeId.Stress)
        LegacyDataTypeDictionary.Add("STRUCTURALFREQUENCY", SpecTypeId.StructuralFrequency)
        LegacyDataTypeDictionary.Add("STRUCTURALVELOCITY", SpecTypeId.StructuralVelocity)
        LegacyDataTypeDictionary.Add("SURFACEAREA", SpecTypeId.Area)
        LegacyDataTypeDictionary.Add("TEXT", SpecTypeId.String.Text)

        LegacyDataTypeDictionary.Add("THERMALEXPANSION", SpecTypeId.ThermalExpansionCoefficient)
        LegacyDataTypeDictionary.Add("TIMEINTERVAL", SpecTypeId.Time)
        LegacyDataTypeDictionary.Add("UNITWEIGHT", SpecTypeId.UnitWeight)
        LegacyDataTypeDictionary.Add("URL", SpecTypeId.String.Url)
        LegacyDataTypeDictionary.Add("VOLUME", SpecTypeId.Volume)
        LegacyDataTypeDictionary.Add("WARPINGCONSTANT", SpecTypeId.WarpingConstant)
        LegacyDataTypeDictionary.Add("WEIGHT", SpecTypeId.Weight)
        LegacyDataTypeDictionary.Add("WEIGHTPERUNITLENGTH", SpecTypeId.WeightPerUnitLength)
        LegacyDataTypeDictionary.Add("WIRESIZE", SpecTypeId.WireDiameter)
        LegacyDataTypeDictionary.Add("YESNO", SpecTypeId.Boolean.YesNo)
    End Sub
    ''' <summary>
    ''' Builds the spec name maps from SpecUtils.GetAllSpecs and the group name maps from
    ''' ParameterUtils.GetAllBuiltInGroups, deriving each short name by trimming the TypeId string.
    ''' Every Add is guarded by ContainsKey, so a second call adds nothing and does not throw on
    ''' duplicates. The first spec or group that produces a given name keeps it.
    ''' </summary>
    Private Sub CreateDictionaryNewDataTypesToForgeTypeID()
        Dim allSpecs As List(Of ForgeTypeId) = SpecUtils.GetAllSpecs()
        For Each fType As ForgeTypeId In allSpecs
            ''Sample full spec Type Id ' It's a TypeString //eg "autodesk.spec.aec.boolean:autodesk.revit.parameter:sharedparameterdefinition-1.0.0"
            Dim DataTypeString As String = fType.TypeId.ToUpper
            ' Starts as the full upper-case id, so an id that matches none of the branches below
            ' is stored under its whole string.
            Dim IDStringTrunctated As String = DataTypeString
            'autodesk.spec.aec.xxxx-1.0.0
            'AUTODESK.SPEC.AEC.XXXX-1.0.0
            'AUTODESK.SPEC:SPEC.BOOL.LOGICAL-2.0.0
            'AUTODESK.SPEC:SPEC.INT.NUMBEROFPOLES
            'AUTODESK.SPEC:SPEC.FLOAT.ANGLE  
            If DataTypeString.ToUpper.Contains("AUTODESK.SPEC.AEC.") Then
                ' Branch order matters: ids with the .AEC. prefix are handled here, before the
                ' broader AUTODESK.SPEC. test. For the sample below,
                ' AUTODESK.SPEC.AEC.BOOLEAN.INSTANCEGEOMETRYINSTANCE-1.0.0 loses the prefix and
                ' then everything from the first hyphen on, leaving
                ' BOOLEAN.INSTANCEGEOMETRYINSTANCE.
                IDStringTrunctated = DataTypeString.Replace("AUTODESK.SPEC.AEC.", "")
                ' Needs a hyphen after the prefix, because IndexOf returns -1 otherwise and
                ' Substring throws. This loop has no Try, so such an exception leaves the method
                ' with the maps only partly filled.
                IDStringTrunctated = IDStringTrunctated.Substring(0, IDStringTrunctated.IndexOf("-"))

            ElseIf DataTypeString.ToUpper.Contains("AUTODESK.SPEC.AEC:") Then
                IDStringTrunctated = DataTypeString.Replace("AUTODESK.SPEC.AEC:", "")
                IDStringTrunctated = IDStringTrunctated.Substring(0, IDStringTrunctated.IndexOf("-"))


            ElseIf DataTypeString.ToUpper.Contains("AUTODESK.SPEC.") Then
                ' Takes the text after the first colon, up to the next hyphen. When there is no
                ' colon, IndexOf gives -1 and the +1 makes the start 0, so the whole string up to
                ' its first hyphen is used.
                IDStringTrunctated = DataTypeString.Substring(DataTypeString.IndexOf(":") + 1)
                IDStringTrunctated = IDStringTrunctated.Substring(0, IDStringTrunctated.IndexOf("-"))
            ElseIf DataTypeString.ToUpper.Contains("AUTODESK.SPEC:SPEC.") Then
                ' Reached only by ids that contain AUTODESK.SPEC: and nowhere contain
                ' AUTODESK.SPEC.; these are collapsed onto the names YESNO, INTEGER or TEXT. BOOL
                ' is tested before INT, so an id containing both becomes YESNO. Traced:
                ' AUTODESK.SPEC:SPEC.NUMBER-1.0.0 contains neither and becomes TEXT.
                If DataTypeString.ToUpper.Contains("BOOL") Then
                    IDStringTrunctated = "YESNO"  ' autodesk.spec:spec.bool.logical-2.0.0
                    'AUTODESK.SPEC:SPEC.BOOL.LOGICAL-2.0.0
                ElseIf DataTypeString.ToUpper.Contains("INT") Then
                    IDStringTrunctated = "INTEGER"  
                Else
                    IDStringTrunctated = "TEXT"  ' spec.garbage.textdataotherthanrvt ""AUTODESK.SPEC:SPEC.GARBAGE.BLAH-1.0.0""
                End If
            End If
            'Sample Spec Id when error trapping creation of dictionary
            'AUTODESK.SPEC:SPEC.NUMBER-1.0.0
            'autodesk.spec.aec.boolean.instancegeometryinstance-1.0.0


            If Not ForgeNameToDataTypeDictionary.ContainsKey(IDStringTrunctated) Then
                ' The first spec to produce a name wins. Later specs that trim to the same name
                ' can be reached only through the reverse map.
                ForgeNameToDataTypeDictionary.Add(IDStringTrunctated, fType)
            End If

            If Not ForgeDataTypeToNameDictionary.ContainsKey(fType) Then
                ForgeDataTypeToNameDictionary.Add(fType, IDStringTrunctated)
            End If

        Next
        'These are the ForgeTypeID Group Types
        Dim allGroups As List(Of ForgeTypeId) = ParameterUtils.GetAllBuiltInGroups()

        ' Each group is handled inside its own Try, so a group whose id cannot be parsed or added
        ' is skipped without notice and the loop goes on.
        For Each fGroupID As ForgeTypeId In allGroups
            Try
                ''Sample full Group Type Id ' It's a TypeString // "autodesk.revit.parameter:revit_modelproperties-1.0.0"
                Dim GroupIDtring As String = fGroupID.TypeId.ToUpper
                Dim IDStringTrunctated As String = GroupIDtring
                ' Ids without a colon skip the trimming and are keyed by their whole upper-case
                ' string.
                If GroupIDtring.ToUpper.Contains(":") Then
                    Try
                        ' The start is one past the colon, and the length is the hyphen position
                        ' minus that start. Traced:
                        ' AUTODESK.REVIT.PARAMETER:REVIT_MODELPROPERTIES-1.0.0 has its colon at 24
                        ' and its hyphen at 46, giving start 25, length 21 and
                        ' REVIT_MODELPROPERTIES. With no hyphen, or a hyphen before the colon, the
                        ' length is negative, Substring throws, and the catch leaves the full
                        ' string as the name.
                        IDStringTrunctated = GroupIDtring.Substring(GroupIDtring.IndexOf(":") + 1, GroupIDtring.IndexOf("-") - GroupIDtring.IndexOf(":") - 1)

                    Catch ex As Exception
                        ''Sample Group ID
                        '"AUTODESK.REVIT.PARAMETER:REVIT_PARAMTERSETTEXT-1.0.0"
                    End Try

                End If
                'Not every string contains a colon for some reason. None have been found with "TEXT" but it likely will be
                ' autodesk.spec.aec.multilinetext

                If IDStringTrunctated <> "" Then
                    ' The empty-name check above keeps the "" key free for the sentinel entry
                    ' added after the loop.
                    If Not ForgeGroupNameToDataTypeDictionary.ContainsKey(IDStringTrunctated) Then
                        ForgeGroupNameToDataTypeDictionary.Add(IDStringTrunctated, fGroupID)
                    End If

                    If Not ForgeDataTypeToGroupNameDictionary.ContainsKey(fGroupID) Then
                        ForgeDataTypeToGroupNameDictionary.Add(fGroupID, IDStringTrunctated)
                    End If
                End If

            Catch ex As Exception
            End Try

        Next
        ' Sentinel entry: looking up an empty group name returns an empty ForgeTypeId, the same
        ' value ReturnParameterGroupFromName returns for an unknown name.
        If Not ForgeGroupNameToDataTypeDictionary.ContainsKey("") Then
            ForgeGroupNameToDataTypeDictionary.Add("", New ForgeTypeId())
        End If

        ' A fresh ForgeTypeId is used as the key on every call, so this check depends on
        ' ForgeTypeId keys comparing by value rather than by reference.
        If Not ForgeDataTypeToGroupNameDictionary.ContainsKey(New ForgeTypeId) Then
            ForgeDataTypeToGroupNameDictionary.Add(New ForgeTypeId(), "OTHER")
        End If
    End Sub
    ''' <summary>
    ''' Resolves a data-type name in any letter case by upper-casing it, trying the names derived
    ''' from the host's spec ids first and the legacy table second. It returns Nothing for a Nothing
    ''' argument, for an unknown name, and for FAMILYTYPE or INVALID. Both dictionaries must be
    ''' filled first. Example: a spec id of the form AUTODESK.SPEC.AEC.XXXX-1.0.0 is found by
    ''' passing XXXX in any case.
    ''' </summary>
    Private Function ReturnParameterTypeFromName(TempParamTypeName As String) As ForgeTypeId
        Dim returnedID As ForgeTypeId = Nothing


        If TempParamTypeName IsNot Nothing Then
            ' The spec map is checked first, so a name present in both tables resolves to the spec
            ' map's entry rather than the legacy one. TEXT, INTEGER and YESNO can be in both,
            ' because the generic-spec branch can produce them.
            If ForgeNameToDataTypeDictionary.ContainsKey(TempParamTypeName.ToUpper) Then
                returnedID = ForgeNameToDataTypeDictionary(TempParamTypeName.ToUpper)
            Else
                'Can no longer use strings because SpecID's and GroupID's are Empty
                If LegacyDataTypeDictionary.ContainsKey(TempParamTypeName.ToUpper) Then
                    returnedID = LegacyDataTypeDictionary(TempParamTypeName.ToUpper)
                End If
            End If
        End If

        Return returnedID

    End Function
    ''' <summary>
    ''' Resolves a group name by upper-casing it and looking it up in
    ''' ForgeGroupNameToDataTypeDictionary, first as given and then with underscores removed. The result is never Nothing: a Nothing or unknown name
    ''' gives an empty ForgeTypeId, as does the empty string through the sentinel entry.
    ''' </summary>
    Private Function ReturnParameterGroupFromName(TempParamGroupName As String) As ForgeTypeId
        Dim returnedID As ForgeTypeId = New ForgeTypeId

        'Something goofy going on with error. Not finding " in list"
        If TempParamGroupName IsNot Nothing Then
            If Not ForgeGroupNameToDataTypeDictionary.ContainsKey(TempParamGroupName.ToUpper) Then
                TempParamGroupName = TempParamGroupName.Replace("_", "")
            End If
            If ForgeGroupNameToDataTypeDictionary.ContainsKey(TempParamGroupName.ToUpper) Then
                returnedID = ForgeGroupNameToDataTypeDictionary(TempParamGroupName.ToUpper)
            End If
        End If

        Return returnedID

    End Function

    ''' <summary>
    ''' Rewrites a text file in place, replacing every occurrence of each GUIDToFind with its
    ''' GUIDNew in every line. It returns False only when Dir finds no file; otherwise it rewrites
    ''' the file and returns True, even when nothing changed. Pairs are applied in list order over
    ''' the whole file, so a later pair also rewrites text an earlier pair produced: A to B followed
    ''' by B to C turns A into C.
    ''' </summary>
    Private Function ReplaceGUIsForSharedParameters(FileName As String, GUIDPairs As IList(Of GUIDPair)) As Boolean
        Dim atxt As Array
        Dim lineCollection As List(Of String)
        Dim LinesList As List(Of String)
        ' Dir returns an empty string when nothing matches the path, and that is the only case
        ' reported as False. Read or write errors propagate as exceptions.
        If Dir(FileName) = "" Then
            Return False
        End If

        lineCollection = New List(Of String)()
        ' Open the file to read from.

        atxt = System.IO.File.ReadAllLines(FileName)
        ' The lines are copied into a List so that each one can be replaced by index.
        LinesList = New List(Of String)(atxt)
        lineCollection.AddRange(LinesList)
        ' if we are done with array, get rid of it.
        Array.Clear(atxt, 0, atxt.Length)
        'Read each line and replace as needed
        For Each x As GUIDPair In GUIDPairs
            ' A pair with an empty new value is skipped, so that GUID is left unchanged.
            ' GUIDToFind must be neither empty nor Nothing, since String.Replace throws on either.
            If x.GUIDNew = "" Then
                Continue For
            End If
            ' zero index, counting to size of file
            Dim i As Integer
            For i = 0 To lineCollection.Count - 1 Step 1
                ' String.Replace compares ordinally and is case-sensitive, so a GUID written in a
                ' different letter case in the file is not matched.
                lineCollection(i) = lineCollection(i).Replace(x.GUIDToFind, x.GUIDNew)
            Next
        Next
        'Write new lines to file and then return true
        atxt = lineCollection.ToArray()
        Dim lines As IEnumerable(Of String) = CType(atxt, IEnumerable(Of String))
        ' Overwrites the file as UTF-16 little-endian with a byte-order mark, whatever its
        ' original encoding. Every line, including the last, ends with the platform newline.
        System.IO.File.WriteAllLines(FileName, lines, System.Text.Encoding.Unicode)
        Return True
    End Function
    'This is a FORCED ADD
    Public Shared Function BindSharedParamToListOfCategories(doc As Document, ListOfCat As List(Of Category), paramName As String, grpName As String, paramType As ForgeTypeId, visible As Boolean, instanceBinding As Boolean, GroupUnderGroup As ForgeTypeId, ToolTip As String, DeleteThisParam As Boolean, UserModifiable As Boolean) As Boolean
        ' Binds the shared parameter named paramName to the given categories, merged with any
        ' categories it is already bound to. It first scans the document's bindings for that name,
        ' case-insensitively in the current culture. On a match it either removes the binding and
        ' returns False (DeleteThisParam) or reuses that definition; otherwise it takes the
        ' definition from group grpName of the shared parameter file. grpName is the group inside
        ' that file, while GroupUnderGroup is the group the parameter is shown under. Changes need
        ' an open transaction on doc; without one the host throws and the method returns False.
        Try
            Dim app As Autodesk.Revit.ApplicationServices.Application = doc.Application
            Dim param As Definition = Nothing

            ' Create a category set for binding
            Dim cats As CategorySet = app.Create.NewCategorySet()

            ' Collection of binding iterators


            Dim it As DefinitionBindingMapIterator
            it = doc.ParameterBindings.ForwardIterator()

            While it.MoveNext()
                Dim def As Definition = it.Key
                Dim elemBinding As ElementBinding = it.Current
                ' A Nothing paramName throws here and ends in the catch with False. If
                ' DeleteThisParam is set but no binding matches, nothing is removed and the method
                ' goes on to create and bind the parameter.
                If paramName.Equals(def.Name, StringComparison.CurrentCultureIgnoreCase) Then
                    If DeleteThisParam Then
                        doc.ParameterBindings.Remove(def)
                        ' Returning right after Remove means the iterator is never advanced over
                        ' the changed binding map. False here reports a removal, not a failure.
                        Return False
                    End If
                    ' When more than one binding matches the name, the last one becomes param,
                    ' while the categories of all of them are collected.
                    param = def
                    ' gather all other categories for binding
                    For Each c As Category In elemBinding.Categories
                        ' Keeping the existing categories means the later ReInsert replaces the
                        ' binding with a superset instead of dropping categories that are already
                        ' bound.
                        cats.Insert(c)
                    Next
                End If
            End While

            ' Find or Create the shared parameter definition
            Dim parameterGroup As DefinitionGroup

            ' A Nothing file ends the method with False before any binding is changed.
            Dim bindingFile As DefinitionFile = GetOrCreateSharedParamsFile(app)
            If bindingFile Is Nothing Then 'operation cancelled
                Return False
            End If
            parameterGroup = GetOrCreateSharedParamsGroup(bindingFile, grpName)
            If param Is Nothing Then
                ' Reached only when no bound definition has this name. An already-bound definition
                ' is reused as it is, so paramType, visible, ToolTip and UserModifiable have no
                ' effect on it.
                param = GetOrCreateSharedParamDefinition(parameterGroup, paramType, paramName, visible, ToolTip, UserModifiable)
            Else
                'Add additional code here if there are problems with changing type?
                'In theory, shared parameters that cannot be found are one thing, but shared parameters that are in the wrong group are 
                'Maybe they should be deletedThis does not work. Should work but not working.

            End If


            For Each ourcat As Category In ListOfCat
                ' Categories that do not allow bound parameters are dropped without notice, and
                ' the Contains test keeps a category from being inserted twice.
                If ourcat.AllowsBoundParameters Then
                    If Not cats.Contains(ourcat) Then
                        cats.Insert(ourcat)
                    End If
                End If
            Next
            ' Insert new binding for this parameter and these categories
            If instanceBinding Then
                Dim instanceBind As InstanceBinding = Nothing
                instanceBind = app.Create.NewInstanceBinding(cats)

                ' Insert returns False when the definition is already bound, which sends the call
                ' on to ReInsert to replace the existing binding with one over the merged category
                ' set. False comes back only when both calls refuse.
                If doc.ParameterBindings.Insert(param, instanceBind, GroupUnderGroup) Then
                    Return True

                ElseIf doc.ParameterBindings.ReInsert(param, instanceBind, GroupUnderGroup) Then
                    Return True
                Else
                    Return False
                End If
            Else
                Dim typeBind As TypeBinding = Nothing
                typeBind = app.Create.NewTypeBinding(cats)

                ' Follows the same Insert-then-ReInsert order as the instance branch, using a type
                ' binding over the same category set.
                If doc.ParameterBindings.Insert(param, typeBind, GroupUnderGroup) Then
                    Return True
                ElseIf doc.ParameterBindings.ReInsert(param, typeBind, GroupUnderGroup) Then
                    Return True
                Else
                    Return False
                End If
            End If
        Catch ex As Exception
            ' Every exception, including one from a Nothing ListOfCat or a missing transaction, is
            ' turned into False. False on its own therefore cannot tell a failure from a deletion
            ' or a Nothing shared parameter file.
            Return False
        End Try

    End Function

End Class
