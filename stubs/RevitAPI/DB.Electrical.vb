' Stand-in for the host API's electrical side (Autodesk.Revit.DB.Electrical) and MEP connectors
' (Autodesk.Revit.DB): a circuit's values (kept as the circuit's parameters, by name), its panel and
' elements, the wires a circuit draws in a view, and the connectors that join them. An instance of an
' electrical category (fixtures, lighting, equipment) has one electrical connector; a wire has one at each
' end, joined to an element or free. A wire's end 0 is at its first vertex, end 1 at its last.
Namespace Autodesk.Revit.DB

    Public Enum FlowDirectionType
        Bidirectional = 0
        [In] = 1
        Out = 2
    End Enum

    Public Enum Domain
        DomainUndefined = 0
        DomainHvac = 1
        DomainPiping = 2
        DomainElectrical = 3
    End Enum

    ''' <summary>A wire's end (0 or 1), or an instance's electrical connector (-1).</summary>
    Public Class Connector
        Private ReadOnly mEnd As Integer
        Friend Sub New(owner As Element, [end] As Integer)
            Me.Owner = owner
            mEnd = [end]
        End Sub
        Public ReadOnly Property Owner As Element
        Public ReadOnly Property Domain As Domain = Domain.DomainElectrical
        ''' <summary>An electrical connector is a power connector (no flow: it carries no air).</summary>
        Public ReadOnly Property ElectricalSystemType As Electrical.ElectricalSystemType = Electrical.ElectricalSystemType.PowerCircuit
        Public ReadOnly Property AssignedFlowDirection As FlowDirectionType = FlowDirectionType.Bidirectional
        Public ReadOnly Property Flow As Double
        Public ReadOnly Property IsConnected As Boolean
            Get
                Return Not AllRefs.IsEmpty
            End Get
        End Property
        ''' <summary>The connectors joined to this one: a wire end's element, or the wire ends at an instance.</summary>
        Public ReadOnly Property AllRefs As ConnectorSet
            Get
                Dim s As New ConnectorSet
                Dim w = TryCast(Owner, Electrical.Wire)
                If w IsNot Nothing Then
                    Dim el = Owner.Document.GetElement(w.mEnds(mEnd))
                    If el IsNot Nothing Then s.Insert(New Connector(el, -1))
                    Return s
                End If
                For Each wire In Owner.Document.Elements.Values.OfType(Of Electrical.Wire)()
                    For i = 0 To 1
                        If wire.mEnds(i) = Owner.Id Then s.Insert(New Connector(wire, i))
                    Next
                Next
                Return s
            End Get
        End Property
        ''' <summary>Frees the wire end of the two (one of them must be a wire's end joined to the other's owner).</summary>
        Public Sub DisconnectFrom(connector As Connector)
            Dim wireEnd = If(TypeOf Owner Is Electrical.Wire, Me, connector)
            Dim other = If(wireEnd Is Me, connector, Me)
            Dim w = TryCast(wireEnd.Owner, Electrical.Wire)
            If w Is Nothing OrElse w.mEnds(wireEnd.mEnd) <> other.Owner.Id Then Throw New Autodesk.Revit.Exceptions.ArgumentException("The connectors are not connected.")
            w.Document.Touch(w)
            Dim ends = w.mEnds.ToArray()
            ends(wireEnd.mEnd) = ElementId.InvalidElementId
            w.mEnds = ends
        End Sub
    End Class

    Public Class ConnectorSet
        Inherits ItemSet(Of Connector)
        Public Function Insert(item As Connector) As Boolean
            Return InsertItem(item)
        End Function
    End Class

    Public Class ConnectorManager
        Private ReadOnly mOwner As Element
        Friend Sub New(owner As Element)
            mOwner = owner
        End Sub
        Public ReadOnly Property Connectors As ConnectorSet
            Get
                Dim s As New ConnectorSet
                If TypeOf mOwner Is Electrical.Wire Then
                    s.Insert(New Connector(mOwner, 0))
                    s.Insert(New Connector(mOwner, 1))
                ElseIf {BuiltInCategory.OST_ElectricalFixtures, BuiltInCategory.OST_LightingFixtures, BuiltInCategory.OST_ElectricalEquipment}.Contains(mOwner.mCategory) Then
                    s.Insert(New Connector(mOwner, -1))
                End If
                Return s
            End Get
        End Property
        Public ReadOnly Property UnusedConnectors As ConnectorSet
            Get
                Dim s As New ConnectorSet
                For Each c As Connector In Connectors
                    If Not c.IsConnected Then s.Insert(c)
                Next
                Return s
            End Get
        End Property
    End Class

    Partial Public Class MEPModel
        Public ReadOnly Property ConnectorManager As ConnectorManager
            Get
                Return New ConnectorManager(mOwner)
            End Get
        End Property
    End Class

    ''' <summary>A duct, pipe or wire: an element with connectors.</summary>
    Public Class MEPCurve
        Inherits Element
        Friend Sub New()
        End Sub
        Public ReadOnly Property ConnectorManager As ConnectorManager
            Get
                Return New ConnectorManager(Me)
            End Get
        End Property
    End Class

End Namespace

Namespace Autodesk.Revit.DB.Electrical

    Public Enum ElectricalSystemType
        UndefinedSystemType = 0
        PowerCircuit = 1
        Data = 2
        FireAlarm = 3
        PowerBalanced = 4
        PowerUnBalanced = 5
    End Enum

    Public Enum WiringType
        Arc = 0
        Chamfer = 1
    End Enum

    ''' <summary>
    ''' The circuit's values are its parameters: "System Type" (an ElectricalSystemType name, PowerCircuit when
    ''' none), "Circuit Number", "Load Name", "Load Classification", "Wire Size" (text) and "Rating", "Voltage",
    ''' "Number of Poles", "Apparent Load Phase A" (B, C), "Length", "Voltage Drop", "Number of Runs",
    ''' "Hot Conductors", "Neutral Conductors", "Ground Conductors" (numbers).
    ''' </summary>
    Partial Public Class ElectricalSystem
        Public ReadOnly Property SystemType As ElectricalSystemType
            Get
                Dim t = Text("System Type")
                Return If(t = "", ElectricalSystemType.PowerCircuit, CType([Enum].Parse(GetType(ElectricalSystemType), t), ElectricalSystemType))
            End Get
        End Property
        Public Function Voltage() As Double
            Return Number("Voltage")
        End Function
        Public Function PolesNumber() As Integer
            Return CInt(Number("Number of Poles"))
        End Function
        Public Function ApparentLoadPhaseA() As Double
            Return Number("Apparent Load Phase A")
        End Function
        Public Function ApparentLoadPhaseB() As Double
            Return Number("Apparent Load Phase B")
        End Function
        Public Function ApparentLoadPhaseC() As Double
            Return Number("Apparent Load Phase C")
        End Function
        Public Function LoadClassifications() As String
            Return Text("Load Classification")
        End Function
        Public Function Length() As Double
            Return Number("Length")
        End Function
        Public Function VoltageDrop() As Double
            Return Number("Voltage Drop")
        End Function
        Public Function WireSizeString() As String
            Return Text("Wire Size")
        End Function
        Public Function RunsNumber() As Integer
            Return CInt(Number("Number of Runs"))
        End Function
        Public Function HotConductorsNumber() As Integer
            Return CInt(Number("Hot Conductors"))
        End Function
        Public Function NeutralConductorsNumber() As Integer
            Return CInt(Number("Neutral Conductors"))
        End Function
        Public Function GroundConductorsNumber() As Integer
            Return CInt(Number("Ground Conductors"))
        End Function

        ''' <summary>Moves the circuit to the panel (electrical equipment), on the panel's lowest free circuit number.</summary>
        Public Sub SelectPanel(panel As FamilyInstance)
            If panel Is Nothing OrElse panel.mCategory <> BuiltInCategory.OST_ElectricalEquipment Then Throw New Autodesk.Revit.Exceptions.ArgumentException("The element is not a panel.")
            Dim used = mDoc.Elements.Values.OfType(Of ElectricalSystem)().Where(Function(s) s.mPanelId = panel.Id).Select(Function(s) s.CircuitNumber).ToList()
            Dim n = 1
            While used.Contains(CStr(n))
                n += 1
            End While
            mDoc.Touch(Me)
            mPanelId = panel.Id
            SetOrAddText(LookupParameter("Circuit Number"), "Circuit Number", BuiltInParameter.INVALID, CStr(n))
        End Sub

        ''' <summary>Takes the elements off the circuit; each must be on it.</summary>
        Public Sub RemoveFromCircuit(components As ElementSet)
            For Each el As Element In components
                If Not mElementIds.Contains(el.Id) Then Throw New Autodesk.Revit.Exceptions.ArgumentException("Element " & el.Id.ToString() & " is not on the circuit.")
            Next
            mDoc.Touch(Me)
            mElementIds = mElementIds.Where(Function(i) Not components.Contains(mDoc.GetElement(i))).ToList()
        End Sub

        ''' <summary>Puts the elements on the circuit; False (and none added) when one has no electrical connector.</summary>
        Public Function AddToCircuit(components As ElementSet) As Boolean
            Dim els = components.Cast(Of Element)().ToList()
            If els.Any(Function(e) New ConnectorManager(e).Connectors.IsEmpty) Then Return False
            mDoc.Touch(Me)
            mElementIds = mElementIds.Concat(els.Select(Function(e) e.Id).Where(Function(i) Not mElementIds.Contains(i))).ToList()
            Return True
        End Function

        ''' <summary>
        ''' Draws the circuit's wires in the view: one from each element to the next, and a home run from the
        ''' first element with its free end 2 ft toward the panel (toward +X without one).
        ''' </summary>
        Public Function NewWires(view As View, wiringType As WiringType) As ElementSet
            Dim made As New ElementSet
            Dim els = mElementIds.Select(Function(i) mDoc.GetElement(i)).Where(Function(e) TypeOf e?.Location Is LocationPoint).ToList()
            For i = 0 To els.Count - 1
                Dim p = DirectCast(els(i).Location, LocationPoint).Point
                If i = 0 Then
                    Dim panel = TryCast(BaseEquipment?.Location, LocationPoint)
                    Dim toward = If(panel Is Nothing OrElse panel.Point.IsAlmostEqualTo(p), XYZ.BasisX, (panel.Point - p).Normalize())
                    made.Insert(Wire.Make(mDoc, view, p + toward * 2, p, ElementId.InvalidElementId, els(i).Id))
                End If
                If i < els.Count - 1 Then made.Insert(Wire.Make(mDoc, view, p, DirectCast(els(i + 1).Location, LocationPoint).Point, els(i).Id, els(i + 1).Id))
            Next
            Return made
        End Function
    End Class

    ''' <summary>A wire in a view: its vertices, and the element each end is joined to (none for a free end).</summary>
    Partial Public Class Wire
        Friend mVertices As New List(Of XYZ)
        Friend mEnds As ElementId() = {ElementId.InvalidElementId, ElementId.InvalidElementId}

        ''' <summary>A wire of three vertices (the middle one half-way) from a to b, in the view.</summary>
        Friend Shared Function Make(doc As Document, view As View, a As XYZ, b As XYZ, endA As ElementId, endB As ElementId) As Wire
            Dim w As New Wire With {.mName = "Wire", .mCategory = BuiltInCategory.OST_Wire, .mOwnerViewId = view.Id, .mVertices = New List(Of XYZ) From {a, (a + b) / 2, b}, .mEnds = {endA, endB}}
            Return DirectCast(doc.AddElement(w), Wire)
        End Function
        Public ReadOnly Property NumberOfVertices As Integer
            Get
                Return mVertices.Count
            End Get
        End Property
        Public Function GetVertex(index As Integer) As XYZ
            Return mVertices(index)
        End Function
        Public Sub SetVertex(index As Integer, vertexPoint As XYZ)
            mDoc.Touch(Me)
            mVertices = New List(Of XYZ)(mVertices)
            mVertices(index) = vertexPoint
        End Sub
        Friend Overrides Sub ReadXml(x As Xml.Linq.XElement)
            mVertices = If(CStr(x.Attribute("vertices")), "").Split({";"c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(p) ModelFile.ParsePoint(p)).ToList()
            Dim ends = ModelFile.ParseIds(CStr(x.Attribute("ends")))
            If ends.Count = 2 Then mEnds = ends.ToArray()
        End Sub
        Friend Overrides Sub WriteXml(x As Xml.Linq.XElement)
            x.SetAttributeValue("vertices", String.Join(";", mVertices.Select(Function(p) ModelFile.FormatPoint(p))))
            x.SetAttributeValue("ends", ModelFile.FormatIds(mEnds))
        End Sub
    End Class

End Namespace
