' Stand-in for the host API's linear elements made between two points (or through points): walls, ducts, flex
' ducts, pipes, flex pipes, cable trays, conduits, wires and railings, with their types and the system types
' (a system type's classification is read from the model file's "classification" attribute).
Namespace Autodesk.Revit.DB

    Public Enum MEPSystemClassification
        UndefinedSystemClassification = 0
        SupplyAir = 1
        ReturnAir = 2
        ExhaustAir = 3
        OtherAir = 4
        UndefinedPipeSystemClass = 5
        OtherPipe = 6
        SupplyHydronic = 7
        ReturnHydronic = 8
    End Enum

    ''' <summary>Makes the linear elements: a line from p1 to p2 (or through the points) on the level, of the type.</summary>
    Friend Module LinearElements
        Friend Function Add(Of T As Element)(doc As Document, el As T, category As BuiltInCategory, typeId As ElementId, levelId As ElementId, points As IList(Of XYZ)) As T
            el.mCategory = category
            el.mTypeId = typeId
            el.mLevelId = levelId
            Dim type = doc.GetElement(typeId)
            el.mName = If(type Is Nothing, DB.Category.ShownName(category), type.Name)
            el.mLocation = New LocationCurve(Line.CreateBound(points(0), points(points.Count - 1)))
            doc.AddElement(el)
            Return el
        End Function
    End Module

    Public Class MEPSystemType
        Inherits ElementType
        Friend mClassification As MEPSystemClassification
        Friend Sub New()
        End Sub
        Public ReadOnly Property SystemClassification As MEPSystemClassification
            Get
                Return mClassification
            End Get
        End Property
        Friend Overrides Sub ReadXml(x As Xml.Linq.XElement)
            MyBase.ReadXml(x)
            Dim c = CStr(x.Attribute("classification"))
            If c IsNot Nothing Then mClassification = CType([Enum].Parse(GetType(MEPSystemClassification), c), MEPSystemClassification)
        End Sub
        Friend Overrides Sub WriteXml(x As Xml.Linq.XElement)
            MyBase.WriteXml(x)
            x.SetAttributeValue("classification", mClassification.ToString())
        End Sub
    End Class

    Partial Public Class Wall
        ''' <summary>A wall along the curve on the level, of the first wall type (no width when there is none).</summary>
        Public Shared Function Create(document As Document, curve As Curve, levelId As ElementId, structural As Boolean) As Wall
            ' This takes the first wall type found, not the document's default wall type as Revit
            ' does, and the structural argument is ignored.
            Dim type = document.Elements.Values.OfType(Of WallType)().FirstOrDefault()
            Dim w = LinearElements.Add(document, New Wall, BuiltInCategory.OST_Walls, If(type Is Nothing, ElementId.InvalidElementId, type.Id), levelId, {curve.GetEndPoint(0), curve.GetEndPoint(1)})
            Dim h = w.Width / 2, p0 = curve.GetEndPoint(0), p1 = curve.GetEndPoint(1)
            Dim side = New XYZ(p1.Y - p0.Y, p0.X - p1.X, 0).Normalize() * h
            Dim pts = {p0 + side, p0 - side, p1 + side, p1 - side}
            Dim level = TryCast(document.GetElement(levelId), Level)
            Dim z = If(level Is Nothing, p0.Z, level.mElevation)
            w.mBox = New BoundingBoxXYZ With {.Min = New XYZ(pts.Min(Function(p) p.X), pts.Min(Function(p) p.Y), z), .Max = New XYZ(pts.Max(Function(p) p.X), pts.Max(Function(p) p.Y), z + 10)}
            Return w
        End Function
    End Class

End Namespace

Namespace Autodesk.Revit.DB.Mechanical

    Public Class MechanicalSystemType
        Inherits MEPSystemType
        Friend Sub New()
        End Sub
    End Class

    Public Class DuctType
        Inherits ElementType
        Friend Sub New()
        End Sub
    End Class

    Public Class FlexDuctType
        Inherits ElementType
        Friend Sub New()
        End Sub
    End Class

    Public Class Duct
        Inherits MEPCurve
        Friend Sub New()
        End Sub
        ''' <summary>
        ''' The systemTypeId argument is ignored, so the duct gets no system type. Revit assigns the
        ''' new duct to the given system type.
        ''' </summary>
        Public Shared Function Create(document As Document, systemTypeId As ElementId, ductTypeId As ElementId, levelId As ElementId, startPoint As XYZ, endPoint As XYZ) As Duct
            Return LinearElements.Add(document, New Duct, BuiltInCategory.OST_DuctCurves, ductTypeId, levelId, {startPoint, endPoint})
        End Function
        Public Shared Function CreatePlaceholder(document As Document, systemTypeId As ElementId, ductTypeId As ElementId, levelId As ElementId, startPoint As XYZ, endPoint As XYZ) As Duct
            Return LinearElements.Add(document, New Duct, BuiltInCategory.OST_PlaceHolderDucts, ductTypeId, levelId, {startPoint, endPoint})
        End Function
    End Class

    Public Class FlexDuct
        Inherits Element
        Friend Sub New()
        End Sub
        ''' <summary>
        ''' The tangents are ignored here, and the location is a straight line from the first point
        ''' to the last. The category is OST_DuctCurves, not OST_FlexDuctCurves as in Revit.
        ''' </summary>
        Public Shared Function Create(document As Document, systemTypeId As ElementId, ductTypeId As ElementId, levelId As ElementId, startTangent As XYZ, endTangent As XYZ, points As IList(Of XYZ)) As FlexDuct
            Return LinearElements.Add(document, New FlexDuct, BuiltInCategory.OST_DuctCurves, ductTypeId, levelId, points)
        End Function
    End Class

End Namespace

Namespace Autodesk.Revit.DB.Plumbing

    Public Class PipingSystemType
        Inherits MEPSystemType
        Friend Sub New()
        End Sub
    End Class

    Public Class PipeType
        Inherits ElementType
        Friend Sub New()
        End Sub
    End Class

    Public Class FlexPipeType
        Inherits ElementType
        Friend Sub New()
        End Sub
    End Class

    Public Class Pipe
        Inherits MEPCurve
        Friend Sub New()
        End Sub
        Public Shared Function Create(document As Document, systemTypeId As ElementId, pipeTypeId As ElementId, levelId As ElementId, startPoint As XYZ, endPoint As XYZ) As Pipe
            Return LinearElements.Add(document, New Pipe, BuiltInCategory.OST_PipeCurves, pipeTypeId, levelId, {startPoint, endPoint})
        End Function
        Public Shared Function CreatePlaceholder(document As Document, systemTypeId As ElementId, pipeTypeId As ElementId, levelId As ElementId, startPoint As XYZ, endPoint As XYZ) As Pipe
            Return LinearElements.Add(document, New Pipe, BuiltInCategory.OST_PlaceHolderPipes, pipeTypeId, levelId, {startPoint, endPoint})
        End Function
    End Class

    Public Class FlexPipe
        Inherits Element
        Friend Sub New()
        End Sub
        ''' <summary>
        ''' The tangents are ignored here, and the location is a straight line from the first point
        ''' to the last. The category is OST_PipeCurves, not OST_FlexPipeCurves as in Revit.
        ''' </summary>
        Public Shared Function Create(document As Document, systemTypeId As ElementId, pipeTypeId As ElementId, levelId As ElementId, startTangent As XYZ, endTangent As XYZ, points As IList(Of XYZ)) As FlexPipe
            Return LinearElements.Add(document, New FlexPipe, BuiltInCategory.OST_PipeCurves, pipeTypeId, levelId, points)
        End Function
    End Class

End Namespace

Namespace Autodesk.Revit.DB.Electrical

    Public Class WireType
        Inherits ElementType
        Friend Sub New()
        End Sub
    End Class

    Public Class ConduitType
        Inherits ElementType
        Friend Sub New()
        End Sub
    End Class

    Public Class CableTrayType
        Inherits ElementType
        Friend Sub New()
        End Sub
    End Class

    Partial Public Class Conduit
        Public Shared Function Create(document As Document, conduitTypeId As ElementId, startPoint As XYZ, endPoint As XYZ, levelId As ElementId) As Conduit
            Return LinearElements.Add(document, New Conduit, BuiltInCategory.OST_Conduit, conduitTypeId, levelId, {startPoint, endPoint})
        End Function
    End Class

    Partial Public Class Wire
        ''' <summary>A wire in the view through the points (its ends joined to nothing here).</summary>
        Public Shared Function Create(document As Document, wireTypeId As ElementId, viewId As ElementId, wiringType As WiringType, vertexPoints As IList(Of XYZ), startConnectorTo As Connector, endConnectorTo As Connector) As Wire
            Return DirectCast(document.AddElement(New Wire With {.mName = "Wire", .mCategory = BuiltInCategory.OST_Wire, .mTypeId = wireTypeId, .mOwnerViewId = viewId, .mVertices = New List(Of XYZ)(vertexPoints)}), Wire)
        End Function
    End Class

    Public Class CableTray
        Inherits MEPCurve
        Friend Sub New()
        End Sub
        Public Shared Function Create(document As Document, cableTrayType As ElementId, startPoint As XYZ, endPoint As XYZ, levelId As ElementId) As CableTray
            Return LinearElements.Add(document, New CableTray, BuiltInCategory.OST_CableTray, cableTrayType, levelId, {startPoint, endPoint})
        End Function
    End Class

End Namespace

Namespace Autodesk.Revit.DB.Architecture

    Public Class RailingType
        Inherits ElementType
        Friend Sub New()
        End Sub
    End Class

    Public Class Railing
        Inherits Element
        Friend Sub New()
        End Sub
        Public Shared Function Create(document As Document, curveLoop As CurveLoop, railingTypeId As ElementId, baseLevelId As ElementId) As Railing
            ' Only the first curve of the loop is used, so the railing covers that one segment. In
            ' Revit the railing follows the whole path.
            Dim c = curveLoop.First()
            Return LinearElements.Add(document, New Railing, BuiltInCategory.OST_StairsRailing, railingTypeId, baseLevelId, {c.GetEndPoint(0), c.GetEndPoint(1)})
        End Function
    End Class

End Namespace
