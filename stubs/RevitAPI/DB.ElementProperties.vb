' Stand-in for more of the host API's Autodesk.Revit.DB members that the Parameter Transformer's filter and
' modify paths read (the ParameterXfmrForm pieces that list, name, read, write, filter and count elements):
' MEP systems, groups, area and spatial element tags, tag texts, text note alignment and wrapping, a revision
' cloud's sketch, phase status and the rooms/spaces of an instance by phase and a panel schedule's view.
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Electrical

Namespace Autodesk.Revit.DB

    ''' <summary>The base of the MEP systems (ElectricalSystem): its base equipment (the panel).</summary>
    Public MustInherit Class MEPSystem
        Inherits Element
        Friend Sub New()
        End Sub
        Public MustOverride ReadOnly Property BaseEquipment As FamilyInstance
    End Class

    ''' <summary>A room, space or area tag; its text is the element's name.</summary>
    Public Class SpatialElementTag
        Inherits Element
        Friend Sub New()
        End Sub
        Public ReadOnly Property TagText As String
            Get
                Return Name
            End Get
        End Property
    End Class

    Public Class AreaTag
        Inherits SpatialElementTag
        Friend Sub New()
        End Sub
    End Class

    Public Enum ElementOnPhaseStatus
        None = 0
        Past = 1
        Existing = 2
        Demolished = 3
        [New] = 4
        Temporary = 5
        Future = 6
    End Enum

    Public Enum VerticalTextAlignment
        Top = 0
        Middle = 1
        Bottom = 2
    End Enum

    Public Class GroupType
        Inherits ElementType
        Friend Sub New()
        End Sub
    End Class

    Public Class Group
        Inherits Element
        Friend Sub New()
        End Sub
        Public ReadOnly Property GroupType As GroupType
            Get
                Return TryCast(mDoc.GetElement(mTypeId), GroupType)
            End Get
        End Property
    End Class

    Partial Public Class TextNoteOptions
        Public Property VerticalAlignment As VerticalTextAlignment = VerticalTextAlignment.Top
    End Class

    Partial Public Class RevisionCloud
        ''' <summary>The cloud's outline: the four sides of its box in plan.</summary>
        Public Function GetSketchCurves() As IList(Of Curve)
            Return If(mBox Is Nothing, New List(Of Curve), mBox.PlanOutline(mBox.Min.Z))
        End Function
    End Class

    Partial Public Class TextNote
        Public Property VerticalAlignment As VerticalTextAlignment = VerticalTextAlignment.Top
        ''' <summary>A note with a width wraps its text.</summary>
        Public ReadOnly Property IsTextWrappingActive As Boolean
            Get
                Return Width > 0
            End Get
        End Property
    End Class

    Partial Public Class IndependentTag
        ''' <summary>What an element tag shows: the tagged element's Mark.</summary>
        Public ReadOnly Property TagText As String
            Get
                Dim tagged = mDoc.GetElement(GetTaggedLocalElementIds().FirstOrDefault())
                If tagged Is Nothing Then Return ""
                Dim mark = tagged.Parameter(BuiltInParameter.ALL_MODEL_MARK)
                Return If(mark Is Nothing, "", mark.AsString())
            End Get
        End Property
    End Class

    Partial Public Class FamilyInstance
        ''' <summary>New on the phase it was created in (PHASE_CREATED), else existing.</summary>
        Public Function GetPhaseStatus(phaseId As ElementId) As ElementOnPhaseStatus
            Dim created = Parameter(BuiltInParameter.PHASE_CREATED)
            If created IsNot Nothing AndAlso created.AsElementId() = phaseId Then Return ElementOnPhaseStatus.[New]
            Return ElementOnPhaseStatus.Existing
        End Function
        ''' <summary>The room or space at the instance's point (the stand-in keeps one set of rooms for all phases).</summary>
        Public ReadOnly Property Room(phase As Phase) As Autodesk.Revit.DB.Architecture.Room
            Get
                Return Room
            End Get
        End Property
        Public ReadOnly Property FromRoom(phase As Phase) As Autodesk.Revit.DB.Architecture.Room
            Get
                Return Room
            End Get
        End Property
        Public ReadOnly Property Space(phase As Phase) As Autodesk.Revit.DB.Mechanical.Space
            Get
                Return Space
            End Get
        End Property
        ''' <summary>Turns the facing round, which makes the instance a mirror image (or undoes one).</summary>
        Public Sub flipFacing()
            _FacingFlipped = Not _FacingFlipped
            _Mirrored = Not _Mirrored
        End Sub
    End Class

    Partial Public Class View
        Public ReadOnly Property IsAssemblyView As Boolean
            Get
                Return False
            End Get
        End Property
    End Class

End Namespace

Namespace Autodesk.Revit.DB.Architecture
    Partial Public Class RoomTag
        ''' <summary>What a room tag shows: the room's name.</summary>
        Public ReadOnly Property TagText As String
            Get
                Dim r = Room
                Return If(r Is Nothing, "", r.Name)
            End Get
        End Property
    End Class
End Namespace

Namespace Autodesk.Revit.DB.Electrical
    Partial Public Class PanelScheduleSheetInstance
        ''' <summary>The panel schedule view that this sheet instance shows (the model's first, as the stand-in keeps no link).</summary>
        Public Function GetSchedule() As PanelScheduleView
            Return mDoc.Elements.Values.OfType(Of PanelScheduleView)().FirstOrDefault()
        End Function
    End Class
End Namespace
