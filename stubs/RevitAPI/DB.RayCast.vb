' Stand-in for the host API's ray casting (Autodesk.Revit.DB.ReferenceIntersector) and the faces of an
' element's geometry. An element's geometry is its box, so its faces are the box's six planar faces (in the
' order -X, +X, -Y, +Y, -Z, +Z); a ray cast in a 3D view meets the boxes of that view's document's elements
' (rooms and spaces are no geometry), each at the face where it enters the box, or where it leaves the box
' when it starts inside.
Namespace Autodesk.Revit.DB

    Public Enum FamilyPlacementType
        OneLevelBased = 0
        OneLevelBasedHosted = 1
        TwoLevelsBased = 2
        ViewBased = 3
        WorkPlaneBased = 4
        CurveBased = 5
        CurveBasedDetail = 6
        CurveDrivenStructural = 7
        Adaptive = 8
    End Enum

    ''' <summary>How a family's instances are placed (the Family element's "placement" value in the model file).</summary>
    Partial Public Class Family
        Friend mPlacement As FamilyPlacementType
        Public ReadOnly Property FamilyPlacementType As FamilyPlacementType
            Get
                Return mPlacement
            End Get
        End Property
        Friend Overrides Sub ReadXml(x As Xml.Linq.XElement)
            Dim p = CStr(x.Attribute("placement"))
            If p IsNot Nothing Then mPlacement = CType([Enum].Parse(GetType(FamilyPlacementType), p), FamilyPlacementType)
        End Sub
        Friend Overrides Sub WriteXml(x As Xml.Linq.XElement)
            x.SetAttributeValue("placement", mPlacement.ToString())
        End Sub
    End Class

    ''' <summary>A face of an element's box (Reference names the element and the face).</summary>
    Public Class Face
        Inherits GeometryObject
        Friend mNormal As XYZ
        Friend mOrigin As XYZ
        Friend Sub New()
        End Sub
        Public Property Reference As Reference
        ''' <summary>The face's frame at a point: BasisZ is the outward normal.</summary>
        Public Function ComputeDerivatives(point As UV) As Transform
            Dim t = Transform.Identity
            t.Origin = mOrigin
            t.BasisZ = mNormal
            Return t
        End Function
    End Class

    Public Class PlanarFace
        Inherits Face
        Friend Sub New()
        End Sub
        Public ReadOnly Property FaceNormal As XYZ
            Get
                Return mNormal
            End Get
        End Property
        Public ReadOnly Property Origin As XYZ
            Get
                Return mOrigin
            End Get
        End Property

        ''' <summary>Face i (0 to 5: -X, +X, -Y, +Y, -Z, +Z) of the element's box.</summary>
        Friend Shared Function OfBox(el As Element, box As BoundingBoxXYZ, i As Integer) As PlanarFace
            Dim axis = i \ 2, sign = If(i Mod 2 = 0, -1, 1)
            Dim n = New XYZ(If(axis = 0, sign, 0), If(axis = 1, sign, 0), If(axis = 2, sign, 0))
            Dim f As New PlanarFace With {.mNormal = n, .mOrigin = If(sign < 0, box.Min, box.Max)}
            f.Reference = New Reference(el) With {.FaceIndex = i, .ElementReferenceType = ElementReferenceType.REFERENCE_TYPE_SURFACE}
            Return f
        End Function
    End Class

    Public Class FaceArray
        Implements IEnumerable
        Friend ReadOnly mFaces As New List(Of Face)
        Public ReadOnly Property Size As Integer
            Get
                Return mFaces.Count
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mFaces.GetEnumerator()
        End Function
    End Class

    ''' <summary>A ray's hit: the reference (element, face, point) and its distance from the ray's origin.</summary>
    Public Class ReferenceWithContext
        Private ReadOnly mReference As Reference
        Friend Sub New(reference As Reference, proximity As Double)
            mReference = reference
            Me.Proximity = proximity
        End Sub
        Public Function GetReference() As Reference
            Return mReference
        End Function
        Public ReadOnly Property Proximity As Double
    End Class

    ''' <summary>Casts rays in a 3D view: every element box of the view's document that the ray meets, nearest first.</summary>
    Public Class ReferenceIntersector
        Private ReadOnly mView As View3D
        Public Sub New(view3d As View3D)
            If view3d Is Nothing Then Throw New Autodesk.Revit.Exceptions.ArgumentNullException("view3d")
            mView = view3d
        End Sub
        Public Function Find(origin As XYZ, direction As XYZ) As IList(Of ReferenceWithContext)
            Return FindIn(mView.Document, origin, direction)
        End Function
        Friend Shared Function FindIn(document As Document, origin As XYZ, direction As XYZ) As IList(Of ReferenceWithContext)
            Dim hits As New List(Of ReferenceWithContext)
            Dim d = direction.Normalize()
            For Each el In document.Elements.Values
                If el.mBox Is Nothing OrElse TypeOf el Is SpatialElement Then Continue For
                Dim tIn = Double.NegativeInfinity, tOut = Double.PositiveInfinity, faceIn = -1, faceOut = -1
                For axis = 0 To 2
                    Dim o = origin(axis), v = d(axis), mn = el.mBox.Min(axis), mx = el.mBox.Max(axis)
                    If Math.Abs(v) < 0.000000001 Then
                        If o < mn OrElse o > mx Then tOut = Double.NegativeInfinity
                        Continue For
                    End If
                    Dim t1 = (mn - o) / v, t2 = (mx - o) / v
                    ' Entering through the min face when going up the axis, the max face when going down.
                    Dim f1 = 2 * axis + If(v > 0, 0, 1), f2 = 2 * axis + If(v > 0, 1, 0)
                    If v < 0 Then
                        Dim s = t1 : t1 = t2 : t2 = s
                    End If
                    If t1 > tIn Then tIn = t1 : faceIn = f1
                    If t2 < tOut Then tOut = t2 : faceOut = f2
                Next
                If tIn > tOut OrElse tOut < 0.000000001 Then Continue For
                Dim t = If(tIn >= 0, tIn, tOut), face = If(tIn >= 0, faceIn, faceOut)
                Dim p = origin + d * t
                Dim axisOf = face \ 2
                Dim uv = New UV(p((axisOf + 1) Mod 3), p((axisOf + 2) Mod 3))
                Dim r As New Reference(el) With {.GlobalPoint = p, .UVPoint = uv, .FaceIndex = face, .ElementReferenceType = ElementReferenceType.REFERENCE_TYPE_SURFACE}
                hits.Add(New ReferenceWithContext(r, t))
            Next
            Return hits.OrderBy(Function(h) h.Proximity).ToList()
        End Function
    End Class

End Namespace

Namespace Autodesk.Revit.DB.Structure

    Public Enum StructuralType
        NonStructural = 0
        Beam = 1
        Brace = 2
        Column = 3
        Footing = 4
        UnknownFraming = 5
    End Enum

End Namespace
