' Stand-in for the host API's units (Autodesk.Revit.DB): ForgeTypeId, the unit and spec ids the code names,
' the document's Units (the length unit shown to the user) and UnitUtils' conversions from and to the
' internal units (feet for lengths).
Namespace Autodesk.Revit.DB

    Public Class ForgeTypeId
        Implements IEquatable(Of ForgeTypeId)
        Public Sub New(typeId As String)
            Me.TypeId = typeId
        End Sub
        Public ReadOnly Property TypeId As String
        Public Function Empty() As Boolean
            Return String.IsNullOrEmpty(TypeId)
        End Function
        Public Overrides Function Equals(obj As Object) As Boolean
            Return Equals(TryCast(obj, ForgeTypeId))
        End Function
        Public Overloads Function Equals(other As ForgeTypeId) As Boolean Implements IEquatable(Of ForgeTypeId).Equals
            Return other IsNot Nothing AndAlso other.TypeId = TypeId
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return If(TypeId, "").GetHashCode()
        End Function
        Public Shared Operator =(a As ForgeTypeId, b As ForgeTypeId) As Boolean
            If a Is Nothing Then Return b Is Nothing
            Return a.Equals(b)
        End Operator
        Public Shared Operator <>(a As ForgeTypeId, b As ForgeTypeId) As Boolean
            Return Not a = b
        End Operator
        Public Overrides Function ToString() As String
            Return TypeId
        End Function
    End Class

    ''' <summary>Units, with how many internal units (feet for lengths) one of them is.</summary>
    Public NotInheritable Class UnitTypeId
        Private Sub New()
        End Sub
        Public Shared ReadOnly Property Feet As New ForgeTypeId("unit:feet")
        Public Shared ReadOnly Property FeetFractionalInches As New ForgeTypeId("unit:feetFractionalInches")
        Public Shared ReadOnly Property Inches As New ForgeTypeId("unit:inches")
        Public Shared ReadOnly Property FractionalInches As New ForgeTypeId("unit:fractionalInches")
        Public Shared ReadOnly Property Millimeters As New ForgeTypeId("unit:millimeters")
        Public Shared ReadOnly Property Centimeters As New ForgeTypeId("unit:centimeters")
        Public Shared ReadOnly Property Decimeters As New ForgeTypeId("unit:decimeters")
        Public Shared ReadOnly Property Meters As New ForgeTypeId("unit:meters")
        Public Shared ReadOnly Property MetersCentimeters As New ForgeTypeId("unit:metersCentimeters")
        Public Shared ReadOnly Property CubicFeetPerMinute As New ForgeTypeId("unit:cubicFeetPerMinute")
        Public Shared ReadOnly Property General As New ForgeTypeId("unit:general")

        ''' <summary>Feet (the internal unit) per one of the unit; 1 for units not converted.</summary>
        Friend Shared Function FeetPer(unit As ForgeTypeId) As Double
            If unit Is Nothing Then Return 1
            Select Case unit.TypeId
                Case Inches.TypeId, FractionalInches.TypeId : Return 1 / 12
                Case Millimeters.TypeId : Return 1 / 304.8
                Case Centimeters.TypeId : Return 1 / 30.48
                Case Decimeters.TypeId : Return 1 / 3.048
                Case Meters.TypeId, MetersCentimeters.TypeId : Return 1 / 0.3048
                Case CubicFeetPerMinute.TypeId : Return 1 / 60 ' internal flow is cubic feet per second
            End Select
            Return 1
        End Function
    End Class

    ''' <summary>Kinds of values (specs), with the host's type ids (autodesk.spec.aec:<name>-2.0.0, the text, integer and
    ''' yes/no specs autodesk.spec:spec.<kind>-..., the others by their own prefix).</summary>
    Public NotInheritable Class SpecTypeId
        Private Sub New()
        End Sub
        Public Shared ReadOnly Property Acceleration As New ForgeTypeId("autodesk.spec.aec:acceleration-2.0.0")
        Public Shared ReadOnly Property AirFlow As New ForgeTypeId("autodesk.spec.aec:airFlow-2.0.0")
        Public Shared ReadOnly Property AirFlowDensity As New ForgeTypeId("autodesk.spec.aec:airFlowDensity-2.0.0")
        Public Shared ReadOnly Property AirFlowDividedByCoolingLoad As New ForgeTypeId("autodesk.spec.aec:airFlowDividedByCoolingLoad-2.0.0")
        Public Shared ReadOnly Property AirFlowDividedByVolume As New ForgeTypeId("autodesk.spec.aec:airFlowDividedByVolume-2.0.0")
        Public Shared ReadOnly Property Angle As New ForgeTypeId("autodesk.spec.aec:angle-2.0.0")
        Public Shared ReadOnly Property ApparentPower As New ForgeTypeId("autodesk.spec.aec:apparentPower-2.0.0")
        Public Shared ReadOnly Property Area As New ForgeTypeId("autodesk.spec.aec:area-2.0.0")
        Public Shared ReadOnly Property AreaDividedByCoolingLoad As New ForgeTypeId("autodesk.spec.aec:areaDividedByCoolingLoad-2.0.0")
        Public Shared ReadOnly Property AreaDividedByHeatingLoad As New ForgeTypeId("autodesk.spec.aec:areaDividedByHeatingLoad-2.0.0")
        Public Shared ReadOnly Property AreaForce As New ForgeTypeId("autodesk.spec.aec:areaForce-2.0.0")
        Public Shared ReadOnly Property BarDiameter As New ForgeTypeId("autodesk.spec.aec:barDiameter-2.0.0")
        Public Shared ReadOnly Property CableTraySize As New ForgeTypeId("autodesk.spec.aec:cableTraySize-2.0.0")
        Public Shared ReadOnly Property ColorTemperature As New ForgeTypeId("autodesk.spec.aec:colorTemperature-2.0.0")
        Public Shared ReadOnly Property ConduitSize As New ForgeTypeId("autodesk.spec.aec:conduitSize-2.0.0")
        Public Shared ReadOnly Property CoolingLoad As New ForgeTypeId("autodesk.spec.aec:coolingLoad-2.0.0")
        Public Shared ReadOnly Property CoolingLoadDividedByArea As New ForgeTypeId("autodesk.spec.aec:coolingLoadDividedByArea-2.0.0")
        Public Shared ReadOnly Property CoolingLoadDividedByVolume As New ForgeTypeId("autodesk.spec.aec:coolingLoadDividedByVolume-2.0.0")
        Public Shared ReadOnly Property CrackWidth As New ForgeTypeId("autodesk.spec.aec:crackWidth-2.0.0")
        Public Shared ReadOnly Property CrossSection As New ForgeTypeId("autodesk.spec.aec:crossSection-2.0.0")
        Public Shared ReadOnly Property Currency As New ForgeTypeId("autodesk.spec.aec:currency-2.0.0")
        Public Shared ReadOnly Property Current As New ForgeTypeId("autodesk.spec.aec:current-2.0.0")
        Public Shared ReadOnly Property Custom As New ForgeTypeId("autodesk.spec.aec:custom-2.0.0")
        Public Shared ReadOnly Property DemandFactor As New ForgeTypeId("autodesk.spec.aec:demandFactor-2.0.0")
        Public Shared ReadOnly Property Displacement As New ForgeTypeId("autodesk.spec.aec:displacement-2.0.0")
        Public Shared ReadOnly Property DuctInsulationThickness As New ForgeTypeId("autodesk.spec.aec:ductInsulationThickness-2.0.0")
        Public Shared ReadOnly Property DuctLiningThickness As New ForgeTypeId("autodesk.spec.aec:ductLiningThickness-2.0.0")
        Public Shared ReadOnly Property DuctSize As New ForgeTypeId("autodesk.spec.aec:ductSize-2.0.0")
        Public Shared ReadOnly Property Efficacy As New ForgeTypeId("autodesk.spec.aec:efficacy-2.0.0")
        Public Shared ReadOnly Property ElectricalFrequency As New ForgeTypeId("autodesk.spec.aec:electricalFrequency-2.0.0")
        Public Shared ReadOnly Property ElectricalPotential As New ForgeTypeId("autodesk.spec.aec:electricalPotential-2.0.0")
        Public Shared ReadOnly Property ElectricalPower As New ForgeTypeId("autodesk.spec.aec:electricalPower-2.0.0")
        Public Shared ReadOnly Property ElectricalPowerDensity As New ForgeTypeId("autodesk.spec.aec:electricalPowerDensity-2.0.0")
        Public Shared ReadOnly Property ElectricalResistivity As New ForgeTypeId("autodesk.spec.aec:electricalResistivity-2.0.0")
        Public Shared ReadOnly Property ElectricalTemperature As New ForgeTypeId("autodesk.spec.aec:electricalTemperature-2.0.0")
        Public Shared ReadOnly Property ElectricalTemperatureDifference As New ForgeTypeId("autodesk.spec.aec:electricalTemperatureDifference-2.0.0")
        Public Shared ReadOnly Property Energy As New ForgeTypeId("autodesk.spec.aec:energy-2.0.0")
        Public Shared ReadOnly Property Factor As New ForgeTypeId("autodesk.spec.aec:factor-2.0.0")
        Public Shared ReadOnly Property Flow As New ForgeTypeId("autodesk.spec.aec:flow-2.0.0")
        Public Shared ReadOnly Property Force As New ForgeTypeId("autodesk.spec.aec:force-2.0.0")
        Public Shared ReadOnly Property HeatGain As New ForgeTypeId("autodesk.spec.aec:heatGain-2.0.0")
        Public Shared ReadOnly Property HeatTransferCoefficient As New ForgeTypeId("autodesk.spec.aec:heatTransferCoefficient-2.0.0")
        Public Shared ReadOnly Property HeatingLoad As New ForgeTypeId("autodesk.spec.aec:heatingLoad-2.0.0")
        Public Shared ReadOnly Property HeatingLoadDividedByArea As New ForgeTypeId("autodesk.spec.aec:heatingLoadDividedByArea-2.0.0")
        Public Shared ReadOnly Property HeatingLoadDividedByVolume As New ForgeTypeId("autodesk.spec.aec:heatingLoadDividedByVolume-2.0.0")
        Public Shared ReadOnly Property HvacDensity As New ForgeTypeId("autodesk.spec.aec:hvacDensity-2.0.0")
        Public Shared ReadOnly Property HvacEnergy As New ForgeTypeId("autodesk.spec.aec:hvacEnergy-2.0.0")
        Public Shared ReadOnly Property HvacFriction As New ForgeTypeId("autodesk.spec.aec:hvacFriction-2.0.0")
        Public Shared ReadOnly Property HvacPower As New ForgeTypeId("autodesk.spec.aec:hvacPower-2.0.0")
        Public Shared ReadOnly Property HvacPowerDensity As New ForgeTypeId("autodesk.spec.aec:hvacPowerDensity-2.0.0")
        Public Shared ReadOnly Property HvacPressure As New ForgeTypeId("autodesk.spec.aec:hvacPressure-2.0.0")
        Public Shared ReadOnly Property HvacRoughness As New ForgeTypeId("autodesk.spec.aec:hvacRoughness-2.0.0")
        Public Shared ReadOnly Property HvacSlope As New ForgeTypeId("autodesk.spec.aec:hvacSlope-2.0.0")
        Public Shared ReadOnly Property HvacTemperature As New ForgeTypeId("autodesk.spec.aec:hvacTemperature-2.0.0")
        Public Shared ReadOnly Property HvacTemperatureDifference As New ForgeTypeId("autodesk.spec.aec:hvacTemperatureDifference-2.0.0")
        Public Shared ReadOnly Property HvacVelocity As New ForgeTypeId("autodesk.spec.aec:hvacVelocity-2.0.0")
        Public Shared ReadOnly Property HvacViscosity As New ForgeTypeId("autodesk.spec.aec:hvacViscosity-2.0.0")
        Public Shared ReadOnly Property Illuminance As New ForgeTypeId("autodesk.spec.aec:illuminance-2.0.0")
        Public Shared ReadOnly Property Length As New ForgeTypeId("autodesk.spec.aec:length-2.0.0")
        Public Shared ReadOnly Property LinearForce As New ForgeTypeId("autodesk.spec.aec:linearForce-2.0.0")
        Public Shared ReadOnly Property LinearMoment As New ForgeTypeId("autodesk.spec.aec:linearMoment-2.0.0")
        Public Shared ReadOnly Property Luminance As New ForgeTypeId("autodesk.spec.aec:luminance-2.0.0")
        Public Shared ReadOnly Property LuminousFlux As New ForgeTypeId("autodesk.spec.aec:luminousFlux-2.0.0")
        Public Shared ReadOnly Property LuminousIntensity As New ForgeTypeId("autodesk.spec.aec:luminousIntensity-2.0.0")
        Public Shared ReadOnly Property Mass As New ForgeTypeId("autodesk.spec.aec:mass-2.0.0")
        Public Shared ReadOnly Property MassDensity As New ForgeTypeId("autodesk.spec.aec:massDensity-2.0.0")
        Public Shared ReadOnly Property MassPerUnitArea As New ForgeTypeId("autodesk.spec.aec:massPerUnitArea-2.0.0")
        Public Shared ReadOnly Property MassPerUnitLength As New ForgeTypeId("autodesk.spec.aec:massPerUnitLength-2.0.0")
        Public Shared ReadOnly Property Moment As New ForgeTypeId("autodesk.spec.aec:moment-2.0.0")
        Public Shared ReadOnly Property MomentOfInertia As New ForgeTypeId("autodesk.spec.aec:momentOfInertia-2.0.0")
        Public Shared ReadOnly Property Number As New ForgeTypeId("autodesk.spec.aec:number-2.0.0")
        Public Shared ReadOnly Property Period As New ForgeTypeId("autodesk.spec.aec:period-2.0.0")
        Public Shared ReadOnly Property Permeability As New ForgeTypeId("autodesk.spec.aec:permeability-2.0.0")
        Public Shared ReadOnly Property PipeDimension As New ForgeTypeId("autodesk.spec.aec:pipeDimension-2.0.0")
        Public Shared ReadOnly Property PipeInsulationThickness As New ForgeTypeId("autodesk.spec.aec:pipeInsulationThickness-2.0.0")
        Public Shared ReadOnly Property PipeMassPerUnitLength As New ForgeTypeId("autodesk.spec.aec:pipeMassPerUnitLength-2.0.0")
        Public Shared ReadOnly Property PipeSize As New ForgeTypeId("autodesk.spec.aec:pipeSize-2.0.0")
        Public Shared ReadOnly Property PipingDensity As New ForgeTypeId("autodesk.spec.aec:pipingDensity-2.0.0")
        Public Shared ReadOnly Property PipingFriction As New ForgeTypeId("autodesk.spec.aec:pipingFriction-2.0.0")
        Public Shared ReadOnly Property PipingMass As New ForgeTypeId("autodesk.spec.aec:pipingMass-2.0.0")
        Public Shared ReadOnly Property PipingPressure As New ForgeTypeId("autodesk.spec.aec:pipingPressure-2.0.0")
        Public Shared ReadOnly Property PipingRoughness As New ForgeTypeId("autodesk.spec.aec:pipingRoughness-2.0.0")
        Public Shared ReadOnly Property PipingSlope As New ForgeTypeId("autodesk.spec.aec:pipingSlope-2.0.0")
        Public Shared ReadOnly Property PipingTemperature As New ForgeTypeId("autodesk.spec.aec:pipingTemperature-2.0.0")
        Public Shared ReadOnly Property PipingTemperatureDifference As New ForgeTypeId("autodesk.spec.aec:pipingTemperatureDifference-2.0.0")
        Public Shared ReadOnly Property PipingVelocity As New ForgeTypeId("autodesk.spec.aec:pipingVelocity-2.0.0")
        Public Shared ReadOnly Property PipingViscosity As New ForgeTypeId("autodesk.spec.aec:pipingViscosity-2.0.0")
        Public Shared ReadOnly Property PipingVolume As New ForgeTypeId("autodesk.spec.aec:pipingVolume-2.0.0")
        Public Shared ReadOnly Property Pulsation As New ForgeTypeId("autodesk.spec.aec:pulsation-2.0.0")
        Public Shared ReadOnly Property ReinforcementArea As New ForgeTypeId("autodesk.spec.aec:reinforcementArea-2.0.0")
        Public Shared ReadOnly Property ReinforcementAreaPerUnitLength As New ForgeTypeId("autodesk.spec.aec:reinforcementAreaPerUnitLength-2.0.0")
        Public Shared ReadOnly Property ReinforcementCover As New ForgeTypeId("autodesk.spec.aec:reinforcementCover-2.0.0")
        Public Shared ReadOnly Property ReinforcementLength As New ForgeTypeId("autodesk.spec.aec:reinforcementLength-2.0.0")
        Public Shared ReadOnly Property ReinforcementSpacing As New ForgeTypeId("autodesk.spec.aec:reinforcementSpacing-2.0.0")
        Public Shared ReadOnly Property ReinforcementVolume As New ForgeTypeId("autodesk.spec.aec:reinforcementVolume-2.0.0")
        Public Shared ReadOnly Property Rotation As New ForgeTypeId("autodesk.spec.aec:rotation-2.0.0")
        Public Shared ReadOnly Property SectionArea As New ForgeTypeId("autodesk.spec.aec:sectionArea-2.0.0")
        Public Shared ReadOnly Property SectionDimension As New ForgeTypeId("autodesk.spec.aec:sectionDimension-2.0.0")
        Public Shared ReadOnly Property SectionModulus As New ForgeTypeId("autodesk.spec.aec:sectionModulus-2.0.0")
        Public Shared ReadOnly Property SectionProperty As New ForgeTypeId("autodesk.spec.aec:sectionProperty-2.0.0")
        Public Shared ReadOnly Property Slope As New ForgeTypeId("autodesk.spec.aec:slope-2.0.0")
        Public Shared ReadOnly Property SpecificHeat As New ForgeTypeId("autodesk.spec.aec:specificHeat-2.0.0")
        Public Shared ReadOnly Property SpecificHeatOfVaporization As New ForgeTypeId("autodesk.spec.aec:specificHeatOfVaporization-2.0.0")
        Public Shared ReadOnly Property Speed As New ForgeTypeId("autodesk.spec.aec:speed-2.0.0")
        Public Shared ReadOnly Property Stationing As New ForgeTypeId("autodesk.spec.aec:stationing-2.0.0")
        Public Shared ReadOnly Property Stress As New ForgeTypeId("autodesk.spec.aec:stress-2.0.0")
        Public Shared ReadOnly Property StructuralFrequency As New ForgeTypeId("autodesk.spec.aec:structuralFrequency-2.0.0")
        Public Shared ReadOnly Property StructuralVelocity As New ForgeTypeId("autodesk.spec.aec:structuralVelocity-2.0.0")
        Public Shared ReadOnly Property ThermalConductivity As New ForgeTypeId("autodesk.spec.aec:thermalConductivity-2.0.0")
        Public Shared ReadOnly Property ThermalExpansionCoefficient As New ForgeTypeId("autodesk.spec.aec:thermalExpansionCoefficient-2.0.0")
        Public Shared ReadOnly Property ThermalMass As New ForgeTypeId("autodesk.spec.aec:thermalMass-2.0.0")
        Public Shared ReadOnly Property ThermalResistance As New ForgeTypeId("autodesk.spec.aec:thermalResistance-2.0.0")
        Public Shared ReadOnly Property Time As New ForgeTypeId("autodesk.spec.aec:time-2.0.0")
        Public Shared ReadOnly Property UnitWeight As New ForgeTypeId("autodesk.spec.aec:unitWeight-2.0.0")
        Public Shared ReadOnly Property Volume As New ForgeTypeId("autodesk.spec.aec:volume-2.0.0")
        Public Shared ReadOnly Property WarpingConstant As New ForgeTypeId("autodesk.spec.aec:warpingConstant-2.0.0")
        Public Shared ReadOnly Property Wattage As New ForgeTypeId("autodesk.spec.aec:wattage-2.0.0")
        Public Shared ReadOnly Property Weight As New ForgeTypeId("autodesk.spec.aec:weight-2.0.0")
        Public Shared ReadOnly Property WeightPerUnitLength As New ForgeTypeId("autodesk.spec.aec:weightPerUnitLength-2.0.0")
        Public Shared ReadOnly Property WireDiameter As New ForgeTypeId("autodesk.spec.aec:wireDiameter-2.0.0")
        Public NotInheritable Class [String]
            Private Sub New()
            End Sub
            Public Shared ReadOnly Property Text As New ForgeTypeId("autodesk.spec:spec.string-2.0.0")
            Public Shared ReadOnly Property MultilineText As New ForgeTypeId("autodesk.spec.string:multilineText-1.0.0")
            Public Shared ReadOnly Property Url As New ForgeTypeId("autodesk.spec.string:url-2.0.0")
        End Class
        Public NotInheritable Class Int
            Private Sub New()
            End Sub
            Public Shared ReadOnly Property [Integer] As New ForgeTypeId("autodesk.spec:spec.int64-2.0.0")
            Public Shared ReadOnly Property NumberOfPoles As New ForgeTypeId("autodesk.spec.int:numberOfPoles-2.0.0")
        End Class
        Public NotInheritable Class [Boolean]
            Private Sub New()
            End Sub
            Public Shared ReadOnly Property YesNo As New ForgeTypeId("autodesk.spec:spec.bool-1.0.0")
        End Class
        Public NotInheritable Class Reference
            Private Sub New()
            End Sub
            Public Shared ReadOnly Property Image As New ForgeTypeId("autodesk.spec.reference:image-1.0.0")
            Public Shared ReadOnly Property LoadClassification As New ForgeTypeId("autodesk.spec.reference:loadClassification-1.0.0")
            Public Shared ReadOnly Property Material As New ForgeTypeId("autodesk.spec.reference:material-1.0.0")
        End Class
    End Class

    Public Class FormatOptions
        Private ReadOnly mUnit As ForgeTypeId
        Public Sub New(unitTypeId As ForgeTypeId)
            mUnit = unitTypeId
        End Sub
        Public Function GetUnitTypeId() As ForgeTypeId
            Return mUnit
        End Function
    End Class

    ''' <summary>The document's units: the length unit (feet and fractional inches).</summary>
    Public Class Units
        Private ReadOnly mLengthUnit As ForgeTypeId
        Friend Sub New(lengthUnit As ForgeTypeId)
            mLengthUnit = lengthUnit
        End Sub
        Public Function GetFormatOptions(specTypeId As ForgeTypeId) As FormatOptions
            ' Only the Length spec gets the document's own unit here, and every other spec gets
            ' UnitTypeId.General, whereas Revit returns the unit the document sets for that spec,
            ' such as square feet or square meters for Area.
            If specTypeId = DB.SpecTypeId.Length Then Return New FormatOptions(mLengthUnit)
            Return New FormatOptions(UnitTypeId.General)
        End Function
    End Class

    Public NotInheritable Class UnitUtils
        Private Sub New()
        End Sub
        Public Shared Function ConvertFromInternalUnits(value As Double, unitTypeId As ForgeTypeId) As Double
            ' A null unit id gives a factor of 1 from FeetPer, so the value comes back unchanged,
            ' whereas Revit throws an ArgumentNullException for a null unit id.
            Return value / DB.UnitTypeId.FeetPer(unitTypeId)
        End Function
        Public Shared Function ConvertToInternalUnits(value As Double, unitTypeId As ForgeTypeId) As Double
            ' As in ConvertFromInternalUnits, a null unit id multiplies by 1 and returns the value
            ' unchanged, whereas Revit throws an ArgumentNullException.
            Return value * DB.UnitTypeId.FeetPer(unitTypeId)
        End Function
    End Class

End Namespace
