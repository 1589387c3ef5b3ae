' Stand-in for the host API's rooms and spaces (SpatialElement, Autodesk.Revit.DB.Mechanical) and MEP
' classes (Autodesk.Revit.DB.Electrical, MEPModel, fabrication parts). A room or space is bounded by its
' box (four boundary segments at its base); a circuit (ElectricalSystem) keeps its panel, number, rating,
' load name and the elements on it.
Namespace Autodesk.Revit.DB

    ''' <summary>
    ''' Rooms and spaces take their extent from their box: area, boundary and point tests all read
    ''' that box, and a space finds its room at the box's centre. Circuits keep their panel id and
    ''' member ids, read from and written to model-file attributes, and they read their number,
    ''' rating and other values from named parameters. An element's circuits are found by scanning
    ''' the document for circuits that list its id.
    ''' </summary>
    Public Class SpatialElementBoundaryOptions
    End Class

    Public Class BoundarySegment
        Private ReadOnly mCurve As Curve
        Friend Sub New(curve As Curve, elementId As ElementId)
            mCurve = curve
            Me.ElementId = elementId
        End Sub
        Public Function GetCurve() As Curve
            Return mCurve
        End Function
        Public ReadOnly Property ElementId As ElementId
    End Class

    ''' <summary>A room, space or area: its number, its box as its extent.</summary>
    Public Class SpatialElement
        Inherits Element
        Friend Sub New()
        End Sub
        Public Property Number As String
            Get
                Return TextOf(Parameter(BuiltInParameter.ROOM_NUMBER))
            End Get
            Set(value As String)
                SetOrAddText(Parameter(BuiltInParameter.ROOM_NUMBER), "Number", BuiltInParameter.ROOM_NUMBER, value)
            End Set
        End Property
        Public ReadOnly Property Level As Level
            Get
                Return TryCast(mDoc.GetElement(mLevelId), Level)
            End Get
        End Property
        Public ReadOnly Property Area As Double
            Get
                ' The box's footprint, width times depth, not the area the public API computes
                ' from the room's real boundary.
                If mBox Is Nothing Then Return 0
                Return (mBox.Max.X - mBox.Min.X) * (mBox.Max.Y - mBox.Min.Y)
            End Get
        End Property
        ''' <summary>The box's outline at its base, one loop of four segments.</summary>
        Public Function GetBoundarySegments(options As SpatialElementBoundaryOptions) As IList(Of IList(Of BoundarySegment))
            ' The options are ignored and each segment reports an invalid element id, whereas the
            ' public API traces the real boundary and names the bounding elements.
            Dim loops As New List(Of IList(Of BoundarySegment))
            If mBox Is Nothing Then Return loops
            loops.Add(mBox.PlanOutline(mBox.Min.Z).Select(Function(c) New BoundarySegment(c, ElementId.InvalidElementId)).ToList())
            Return loops
        End Function
        Friend Function ContainsPoint(point As XYZ) As Boolean
            Return mBox IsNot Nothing AndAlso New Outline(mBox.Min, mBox.Max).Contains(point, 0.000001)
        End Function
    End Class

    ''' <summary>What a family instance carries for MEP: the circuits it is on.</summary>
    Public Class MEPModel
        Private ReadOnly mOwner As FamilyInstance
        Friend Sub New(owner As FamilyInstance)
            mOwner = owner
        End Sub
        ''' <summary>The circuits that hold the element.</summary>
        Public Function GetElectricalSystems() As HashSet(Of Electrical.ElectricalSystem)
            Return New HashSet(Of Electrical.ElectricalSystem)(mOwner.Document.Elements.Values.OfType(Of Electrical.ElectricalSystem)().Where(Function(s) s.mElementIds.Contains(mOwner.Id)))
        End Function
        Public ReadOnly Property ElectricalSystems As HashSet(Of Electrical.ElectricalSystem)
            Get
                Return GetElectricalSystems()
            End Get
        End Property
    End Class

    Public Class FabricationPart
        Inherits Element
        Friend Sub New()
        End Sub
        ''' <summary>The part's location point (Nothing when it has none).</summary>
        Public ReadOnly Property Origin As XYZ
            Get
                Dim lp = TryCast(mLocation, LocationPoint)
                Return If(lp Is Nothing, Nothing, lp.Point)
            End Get
        End Property
    End Class

End Namespace

Namespace Autodesk.Revit.DB.Mechanical

    Public Class Space
        Inherits SpatialElement
        Friend Sub New()
        End Sub
        Public Function IsPointInSpace(point As XYZ) As Boolean
            ' Tests the space's box with a tiny tolerance, not the space's actual shape as the
            ' public API does.
            Return ContainsPoint(point)
        End Function
        ''' <summary>The room at the space's centre (in the same document).</summary>
        Public ReadOnly Property Room As Autodesk.Revit.DB.Architecture.Room
            Get
                If mBox Is Nothing Then Return Nothing
                Return mDoc.GetRoomAtPoint((mBox.Min + mBox.Max) / 2)
            End Get
        End Property
    End Class

    Public Class SpaceTagType
        Inherits FamilySymbol
        Friend Sub New()
        End Sub
    End Class

End Namespace

Namespace Autodesk.Revit.DB.Electrical

    Public Enum CircuitType
        Circuit = 0
        Spare = 1
        Space = 2
    End Enum

    Public Enum ElectricalCircuitPathMode
        FarthestDevice = 0
        AllDevices = 1
        Custom = 2
    End Enum

    ''' <summary>A circuit: the panel that feeds it and the elements on it.</summary>
    Public Class ElectricalSystem
        Inherits MEPSystem
        Friend mPanelId As ElementId = ElementId.InvalidElementId
        Friend mElementIds As New List(Of ElementId)
        Friend Sub New()
        End Sub
        Private Function Text(name As String) As String
            Dim p = LookupParameter(name)
            Return If(p Is Nothing, "", If(p.AsValueString(), ""))
        End Function
        ''' <summary>A number, kept as a Double value (or as text).</summary>
        Private Function Number(name As String) As Double
            Dim p = LookupParameter(name)
            Return If(p Is Nothing, 0, If(p.StorageType = StorageType.Double, p.AsDouble(), Val(p.AsString())))
        End Function
        Private Sub SetNumber(name As String, v As Double)
            Dim p = LookupParameter(name)
            If p Is Nothing Then
                mDoc.Touch(Me)
                AddParameter(name, BuiltInParameter.INVALID, StorageType.Double, v, False)
            ElseIf p.StorageType = StorageType.Double Then
                p.Set(v)
            Else
                p.Set(CStr(v))
            End If
        End Sub
        Public ReadOnly Property CircuitNumber As String
            Get
                Return Text("Circuit Number")
            End Get
        End Property
        Public Property LoadName As String
            Get
                Return Text("Load Name")
            End Get
            Set(v As String)
                SetOrAddText(LookupParameter("Load Name"), "Load Name", BuiltInParameter.INVALID, v)
            End Set
        End Property
        Public Property Rating As Double
            Get
                Return Number("Rating")
            End Get
            Set(v As Double)
                SetNumber("Rating", v)
            End Set
        End Property
        Public Property Frame As Double
            Get
                Return Number("Frame")
            End Get
            Set(v As Double)
                SetNumber("Frame", v)
            End Set
        End Property
        Public ReadOnly Property ApparentLoad As Double
            Get
                Dim p = LookupParameter("Apparent Load")
                Return If(p Is Nothing, 0, p.AsDouble())
            End Get
        End Property
        Public ReadOnly Property CircuitType As CircuitType
            Get
                Dim t = Text("Circuit Type")
                If t = "" Then Return CircuitType.Circuit
                Return CType([Enum].Parse(GetType(CircuitType), t), CircuitType)
            End Get
        End Property
        Public Property CircuitPathMode As ElectricalCircuitPathMode = ElectricalCircuitPathMode.FarthestDevice
        Public Property PathOffset As Double
        Public Overrides ReadOnly Property BaseEquipment As FamilyInstance
            Get
                Return TryCast(mDoc.GetElement(mPanelId), FamilyInstance)
            End Get
        End Property
        Public ReadOnly Property PanelName As String
            Get
                Dim p = BaseEquipment
                Return If(p Is Nothing, "", p.Name)
            End Get
        End Property
        Public ReadOnly Property Elements As ElementSet
            Get
                Dim s As New ElementSet
                For Each eid In mElementIds
                    Dim el = mDoc.GetElement(eid)
                    If el IsNot Nothing Then s.Insert(el)
                Next
                Return s
            End Get
        End Property
        Friend Overrides Sub ReadXml(x As Xml.Linq.XElement)
            mPanelId = ModelFile.ParseId(CStr(x.Attribute("panel")))
            mElementIds.AddRange(ModelFile.ParseIds(CStr(x.Attribute("elements"))))
        End Sub
        Friend Overrides Sub WriteXml(x As Xml.Linq.XElement)
            x.SetAttributeValue("panel", mPanelId.ToString())
            x.SetAttributeValue("elements", ModelFile.FormatIds(mElementIds))
        End Sub
    End Class

    Public Class Wire
        Inherits MEPCurve
        Friend Sub New()
        End Sub
    End Class

    Public Class Conduit
        Inherits MEPCurve
        Friend Sub New()
        End Sub
    End Class

    Public Class PanelScheduleSheetInstance
        Inherits Element
        Friend Sub New()
        End Sub
    End Class

    ''' <summary>A panel's schedule; model file: panel (the panel's id), template="true" for a template.</summary>
    Public Class PanelScheduleView
        Inherits View
        Friend mPanelId As ElementId = ElementId.InvalidElementId
        Friend mTemplate As Boolean
        Friend Sub New()
            mViewType = ViewType.PanelSchedule
        End Sub
        Public Function IsPanelScheduleTemplate() As Boolean
            Return mTemplate
        End Function
        Public Function GetPanel() As ElementId
            Return mPanelId
        End Function
        Friend Overrides Sub ReadXml(x As Xml.Linq.XElement)
            MyBase.ReadXml(x)
            mPanelId = ModelFile.ParseId(CStr(x.Attribute("panel")))
            mTemplate = ModelFile.IsTrue(x.Attribute("template"))
        End Sub
        Friend Overrides Sub WriteXml(x As Xml.Linq.XElement)
            MyBase.WriteXml(x)
            x.SetAttributeValue("panel", mPanelId.ToString())
            If mTemplate Then x.SetAttributeValue("template", "true")
        End Sub
    End Class

End Namespace
