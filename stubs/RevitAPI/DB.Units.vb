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

    ''' <summary>Kinds of values (specs); unknown names give an id of that name.</summary>
    Public NotInheritable Class SpecTypeId
        Private Sub New()
        End Sub
        Public Shared ReadOnly Property Length As New ForgeTypeId("spec:length")
        Public Shared ReadOnly Property Area As New ForgeTypeId("spec:area")
        Public Shared ReadOnly Property Volume As New ForgeTypeId("spec:volume")
        Public Shared ReadOnly Property Angle As New ForgeTypeId("spec:angle")
        Public Shared ReadOnly Property Number As New ForgeTypeId("spec:number")
        Public Shared ReadOnly Property AirFlow As New ForgeTypeId("spec:airFlow")
        Public Shared ReadOnly Property [String] As New ForgeTypeId("spec:string")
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
            If specTypeId = DB.SpecTypeId.Length Then Return New FormatOptions(mLengthUnit)
            Return New FormatOptions(UnitTypeId.General)
        End Function
    End Class

    Public NotInheritable Class UnitUtils
        Private Sub New()
        End Sub
        Public Shared Function ConvertFromInternalUnits(value As Double, unitTypeId As ForgeTypeId) As Double
            Return value / DB.UnitTypeId.FeetPer(unitTypeId)
        End Function
        Public Shared Function ConvertToInternalUnits(value As Double, unitTypeId As ForgeTypeId) As Double
            Return value * DB.UnitTypeId.FeetPer(unitTypeId)
        End Function
    End Class

End Namespace
