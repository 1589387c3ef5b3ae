' Translates parameter data-type names into Revit ForgeTypeId specs for the PSched2 form. One
' routine fills a fixed table of uppercase legacy type names. Another walks every spec the Revit
' API reports, derives a short uppercase name for each, and stores the pair both ways in two
' dictionaries. ReturnParameterTypeFromName looks a name up in the derived table first and falls
' back to the legacy table. Both fill routines must run before any lookup, and because they use
' Add, each should run only once for a given set of dictionaries, or a repeated key makes Add
' throw.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports System.DirectoryServices.AccountManagement
Partial Public Class PSched2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills LegacyDataTypeDictionary with fixed legacy type names. Every key is uppercase because
    ''' lookups uppercase the incoming name before searching. Several names share one spec, so the
    ''' table only works from name to spec and cannot be reversed.
    ''' </summary>
    Private Sub CreateDictionaryLegacyDataTypesToForgeTypeID()

        LegacyDataTypeDictionary.Add("ACCELERATION", SpecTypeId.Acceleration)
        LegacyDataTypeDictionary.Add("ANGLE", SpecTypeId.Angle)
        LegacyDataTypeDictionary.Add("AREA", SpecTypeId.Area)
        LegacyDataTypeDictionary.Add("AREAFORCE", SpecTypeId.AreaForce)
        ' AREAFORCEPERLENGTH gets the same spec as AREAFORCE. FORCEPERLENGTH and
        ' LINEARFORCEPERLENGTH further down are collapsed the same way.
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
        ' FAMILYTYPE stores Nothing as its value. A lookup of this name returns Nothing, exactly
        ' as an unknown name would, so the caller cannot tell the two cases apart.
        LegacyDataTypeDictionary.Add("FAMILYTYPE", Nothing)
        ' FIXTUREUNIT has no dedicated spec here and is treated as a plain number.
        LegacyDataTypeDictionary.Add("FIXTUREUNIT", SpecTypeId.Number)
        LegacyDataTypeDictionary.Add("FORCE", SpecTypeId.Force)
        ' FORCELENGTHPERANGLE is mapped to Length, the same as LINEARFORCELENGTHPERANGLE below.
        LegacyDataTypeDictionary.Add("FORCELENGTHPERANGLE", SpecTypeId.Length)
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
        ' Image, LoadClassification and Material come from the nested SpecTypeId.Reference group,
        ' not the top-level SpecTypeId members.
        LegacyDataTypeDictionary.Add("IMAGE", SpecTypeId.Reference.Image)
        LegacyDataTypeDictionary.Add("INTEGER", SpecTypeId.Int.Integer)
        ' INVALID also maps to Nothing, so looking it up gives the same result as a missing name.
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
        ' SURFACEAREA shares the Area spec with AREA.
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
    ''' Builds the two derived dictionaries from the specs the running Revit API reports.
    ''' ForgeNameToDataTypeDictionary goes from short name to spec, and
    ''' ForgeDataTypeToNameDictionary goes from spec to short name. A spec whose TypeId matches none
    ''' of the prefixes below is skipped and appears in neither dictionary.
    ''' </summary>
    Private Sub CreateDictionaryNewDataTypesToForgeTypeID()
        ' The set of specs comes from the running API, not from a fixed list, so the derived names
        ' follow whatever specs that API reports.
        Dim SpecList As List(Of ForgeTypeId) = SpecUtils.GetAllSpecs
        Dim TempName As String
        For Each spec As ForgeTypeId In SpecList

            ' The TypeId is uppercased once here, so every prefix test below and every key stored
            ' is uppercase. This matches the ToUpper applied at lookup time.
            TempName = spec.TypeId.ToUpper()
            ' The dotted AEC prefix is tested before the broader AUTODESK.SPEC. test further down.
            ' Without that order, those TypeIds would fall into the colon-split branch instead.
            If TempName.ToUpper.Contains("AUTODESK.SPEC.AEC.") Then
                TempName = TempName.Replace("AUTODESK.SPEC.AEC.", "")
                ' The name is cut just before the first hyphen. This relies on a hyphen being
                ' present: IndexOf returns -1 otherwise, and Substring rejects a negative length.
                TempName = TempName.Substring(0, TempName.IndexOf("-"))
                ForgeNameToDataTypeDictionary.Add(TempName, spec)
                ForgeDataTypeToNameDictionary.Add(spec, TempName)
            ElseIf TempName.ToUpper.Contains("AUTODESK.SPEC.AEC:") Then
                ' For a TypeId such as autodesk.spec.aec:length-2.0.0, the value is LENGTH-2.0.0
                ' after uppercasing and removing the prefix. The next line cuts it to LENGTH.
                TempName = TempName.Replace("AUTODESK.SPEC.AEC:", "")
                TempName = TempName.Substring(0, TempName.IndexOf("-"))
                ForgeNameToDataTypeDictionary.Add(TempName, spec)
                ForgeDataTypeToNameDictionary.Add(spec, TempName)
            ElseIf TempName.ToUpper.Contains("AUTODESK.SPEC.") Then
                ' The name is taken after the first colon. If there is no colon, IndexOf gives -1,
                ' the +1 makes the start 0, and the whole string is kept before the hyphen cut.
                TempName = TempName.Substring((TempName.IndexOf(":") + 1))
                TempName = TempName.Substring(0, TempName.IndexOf("-"))
                ForgeNameToDataTypeDictionary.Add(TempName, spec)
                ForgeDataTypeToNameDictionary.Add(spec, TempName)
            ElseIf TempName.ToUpper.Contains("AUTODESK.SPEC:SPEC.") Then
                ' Ok so we have a Boolean or an Integer Type here.  Change the name to text.... 
                If TempName.ToUpper.Contains("BOOL") Then
                    ' YESNO is added without a ContainsKey guard, unlike TEXT below. A second
                    ' matching boolean spec would make Add throw. INTEGER on the next branch works
                    ' the same way.
                    ForgeNameToDataTypeDictionary.Add("YESNO", spec)
                    ForgeDataTypeToNameDictionary.Add(spec, "YESNO")
                ElseIf TempName.ToUpper.Contains("INT") Then
                    ForgeNameToDataTypeDictionary.Add("INTEGER", spec)
                    ForgeDataTypeToNameDictionary.Add(spec, "INTEGER")
                Else
                    ' Several specs in this group can reduce to TEXT. Only the first one is kept
                    ' as the forward mapping, so looking up TEXT by name always returns that first
                    ' spec.
                    If ForgeNameToDataTypeDictionary.ContainsKey("TEXT") = False Then
                        ForgeNameToDataTypeDictionary.Add("TEXT", spec)
                    End If
                    ' Every TEXT-group spec still gets its own reverse entry. Each one therefore
                    ' maps back to the name TEXT even though only one is found going forward.
                    ForgeDataTypeToNameDictionary.Add(spec, "TEXT")
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Resolves a type name, in any letter case, to a spec. The name is uppercased before each
    ''' lookup, so both dictionaries must already be filled by the two routines above. It returns
    ''' Nothing for a Nothing input, an unknown name, or a legacy name whose stored value is
    ''' Nothing.
    ''' </summary>
    Private Function ReturnParameterTypeFromName(ByVal TempParamTypeName As String) As ForgeTypeId
        Dim ReturnForgeTypeId As ForgeTypeId = Nothing
        If TempParamTypeName Is Nothing = False Then

            ' The derived table is checked first, so its spec wins when a name such as LENGTH
            ' exists in both tables. The legacy table is only consulted on a miss here.
            If ForgeNameToDataTypeDictionary.ContainsKey(TempParamTypeName.ToUpper) = True Then
                ReturnForgeTypeId = ForgeNameToDataTypeDictionary.Item(TempParamTypeName.ToUpper)
            Else
                ' This works in Revit 2022,  but will fail in Revit 2023 because the shared parameter file is in a 
                '  new format, so we need to compare with the ForgeId to Name Dictionary....
                If LegacyDataTypeDictionary.ContainsKey(TempParamTypeName.ToUpper) = True Then
                    ' A legacy hit can still be Nothing, for FAMILYTYPE or INVALID, and that is
                    ' returned unchanged.
                    ReturnForgeTypeId = LegacyDataTypeDictionary.Item(TempParamTypeName.ToUpper)
                End If
            End If
        End If
        ' Nothing here tells an unmatched name apart from a matched name with no spec. A caller
        ' must handle Nothing in either case.
        Return ReturnForgeTypeId
    End Function

End Class
