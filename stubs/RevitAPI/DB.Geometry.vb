' Stand-in for the host API's geometry (Autodesk.Revit.DB): curves (lines, arcs and the other kinds by
' their end points), transforms, outlines, geometry options and the geometry an element gives (its box as
' one solid with twelve edges), references.
Namespace Autodesk.Revit.DB

    ''' <summary>
    ''' Curves are held only by their two end points, transforms by an origin and three basis
    ''' vectors, and an element's geometry by box-shaped solids whose twelve edges are built from
    ''' the box's eight corners. Bounding boxes of geometry are the axis-aligned box around those
    ''' edge end points, moved first by a transform where one is given. References carry an element
    ''' id and, once taken through a link instance, the linked element's id as well.
    ''' </summary>
    Public Enum ViewDetailLevel
        Undefined = 0
        Coarse = 1
        Medium = 2
        Fine = 3
    End Enum

    Public Class GeometryObject
        Friend Sub New()
        End Sub
    End Class

    ''' <summary>A curve kept by its two end points (every kind here is measured as the straight segment between them).</summary>
    Public MustInherit Class Curve
        Inherits GeometryObject
        Friend mP0 As XYZ
        Friend mP1 As XYZ
        Friend Sub New(p0 As XYZ, p1 As XYZ)
            mP0 = p0 : mP1 = p1
        End Sub
        Public Function GetEndPoint(index As Integer) As XYZ
            Return If(index = 0, mP0, mP1)
        End Function
        ''' <summary>
        ''' Always true here, while the public API also has unbound curves.
        ''' </summary>
        Public ReadOnly Property IsBound As Boolean
            Get
                Return True
            End Get
        End Property
        ''' <summary>
        ''' Every curve kind, arcs and ellipses included, is measured as the straight distance
        ''' between its end points, while the public API gives the true length along the curve.
        ''' </summary>
        Public Overridable ReadOnly Property Length As Double
            Get
                Return mP0.DistanceTo(mP1)
            End Get
        End Property
        Public ReadOnly Property ApproximateLength As Double
            Get
                Return Length
            End Get
        End Property
        ''' <summary>
        ''' Only the end points move, so an arc's or ellipse's Center and Normal stay as they were
        ''' on the copy, whereas the public API transforms the whole curve.
        ''' </summary>
        Public Function CreateTransformed(transform As Transform) As Curve
            Dim c = DirectCast(MemberwiseClone(), Curve)
            c.mP0 = transform.OfPoint(mP0) : c.mP1 = transform.OfPoint(mP1)
            Return c
        End Function
    End Class

    Public Class Line
        Inherits Curve
        Friend Sub New(p0 As XYZ, p1 As XYZ)
            MyBase.New(p0, p1)
        End Sub
        Public Shared Function CreateBound(endpoint1 As XYZ, endpoint2 As XYZ) As Line
            If endpoint1.DistanceTo(endpoint2) < 0.0026 Then Throw New Autodesk.Revit.Exceptions.ArgumentsInconsistentException("The points are too close to each other.")
            Return New Line(endpoint1, endpoint2)
        End Function
        Public ReadOnly Property Direction As XYZ
            Get
                Return (mP1 - mP0).Normalize()
            End Get
        End Property
        Public ReadOnly Property Origin As XYZ
            Get
                Return mP0
            End Get
        End Property
    End Class

    Public Class Arc
        Inherits Curve
        Friend Sub New(p0 As XYZ, p1 As XYZ)
            MyBase.New(p0, p1)
        End Sub
        Public Property Center As XYZ = XYZ.Zero
        Public Property Radius As Double
        Public Property Normal As XYZ = XYZ.BasisZ
    End Class

    Public Class Ellipse
        Inherits Curve
        Friend Sub New(p0 As XYZ, p1 As XYZ)
            MyBase.New(p0, p1)
        End Sub
        Public Property Center As XYZ = XYZ.Zero
        Public Property RadiusX As Double
        Public Property RadiusY As Double
        Public Property Normal As XYZ = XYZ.BasisZ
    End Class

    Public Class NurbSpline
        Inherits Curve
        Friend Sub New(p0 As XYZ, p1 As XYZ)
            MyBase.New(p0, p1)
        End Sub
    End Class

    Public Class HermiteSpline
        Inherits Curve
        Friend Sub New(p0 As XYZ, p1 As XYZ)
            MyBase.New(p0, p1)
        End Sub
    End Class

    Public Class CurveLoop
        Implements IEnumerable(Of Curve)
        Private ReadOnly mCurves As New List(Of Curve)
        Public Sub Append(curve As Curve)
            mCurves.Add(curve)
        End Sub
        Public Function GetEnumerator() As IEnumerator(Of Curve) Implements IEnumerable(Of Curve).GetEnumerator
            Return mCurves.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mCurves.GetEnumerator()
        End Function
    End Class

    ''' <summary>A rotation (basis vectors) and a translation (origin).</summary>
    Public Class Transform
        Public Property Origin As XYZ = XYZ.Zero
        Public Property BasisX As XYZ = XYZ.BasisX
        Public Property BasisY As XYZ = XYZ.BasisY
        Public Property BasisZ As XYZ = XYZ.BasisZ

        Public Sub New(source As Transform)
            Origin = source.Origin : BasisX = source.BasisX : BasisY = source.BasisY : BasisZ = source.BasisZ
        End Sub
        Private Sub New()
        End Sub

        Public Shared ReadOnly Property Identity As Transform
            Get
                Return New Transform()
            End Get
        End Property
        Public Shared Function CreateTranslation(vector As XYZ) As Transform
            Return New Transform() With {.Origin = vector}
        End Function
        ''' <summary>A rotation about an axis through a point (angle in radians, right-handed).</summary>
        Public Shared Function CreateRotationAtPoint(axis As XYZ, angle As Double, origin As XYZ) As Transform
            Dim u = axis.Normalize()
            Dim c = Math.Cos(angle), s = Math.Sin(angle)
            Dim rot = Function(v As XYZ) v * c + u.CrossProduct(v) * s + u * (u.DotProduct(v) * (1 - c))
            Dim t As New Transform() With {.BasisX = rot(XYZ.BasisX), .BasisY = rot(XYZ.BasisY), .BasisZ = rot(XYZ.BasisZ)}
            t.Origin = origin - t.OfVector(origin)
            Return t
        End Function
        Public Shared Function CreateRotation(axis As XYZ, angle As Double) As Transform
            Return CreateRotationAtPoint(axis, angle, XYZ.Zero)
        End Function
        Public Function OfVector(v As XYZ) As XYZ
            Return BasisX * v.X + BasisY * v.Y + BasisZ * v.Z
        End Function
        Public Function OfPoint(p As XYZ) As XYZ
            Return Origin + OfVector(p)
        End Function
        Public Function Multiply(right As Transform) As Transform
            Return New Transform() With {.Origin = OfPoint(right.Origin), .BasisX = OfVector(right.BasisX), .BasisY = OfVector(right.BasisY), .BasisZ = OfVector(right.BasisZ)}
        End Function
        Public Shared Operator *(left As Transform, right As Transform) As Transform
            Return left.Multiply(right)
        End Operator
        ''' <summary>The inverse of a rigid transform (orthonormal basis).</summary>
        Public ReadOnly Property Inverse As Transform
            Get
                Dim t As New Transform() With {
                    .BasisX = New XYZ(BasisX.X, BasisY.X, BasisZ.X),
                    .BasisY = New XYZ(BasisX.Y, BasisY.Y, BasisZ.Y),
                    .BasisZ = New XYZ(BasisX.Z, BasisY.Z, BasisZ.Z)}
                t.Origin = XYZ.Zero - t.OfVector(Origin)
                Return t
            End Get
        End Property
    End Class

    Public Class Outline
        Public Sub New(minimumPoint As XYZ, maximumPoint As XYZ)
            Me.MinimumPoint = minimumPoint
            Me.MaximumPoint = maximumPoint
        End Sub
        Public Property MinimumPoint As XYZ
        Public Property MaximumPoint As XYZ
        Public Function Contains(point As XYZ, tolerance As Double) As Boolean
            Return point.X >= MinimumPoint.X - tolerance AndAlso point.Y >= MinimumPoint.Y - tolerance AndAlso point.Z >= MinimumPoint.Z - tolerance AndAlso
                   point.X <= MaximumPoint.X + tolerance AndAlso point.Y <= MaximumPoint.Y + tolerance AndAlso point.Z <= MaximumPoint.Z + tolerance
        End Function
    End Class

    ''' <summary>A 2D point (sheet outlines).</summary>
    Public Class UV
        Public Sub New(u As Double, v As Double)
            Me.U = u : Me.V = v
        End Sub
        Public ReadOnly Property U As Double
        Public ReadOnly Property V As Double
    End Class

    Public Class BoundingBoxUV
        Public Sub New(minU As Double, minV As Double, maxU As Double, maxV As Double)
            Min = New UV(minU, minV) : Max = New UV(maxU, maxV)
        End Sub
        Public Property Min As UV
        Public Property Max As UV
    End Class

    ''' <summary>An origin and three axes.</summary>
    Public Class Frame
        Public Property Origin As XYZ = XYZ.Zero
        Public Property BasisX As XYZ = XYZ.BasisX
        Public Property BasisY As XYZ = XYZ.BasisY
        Public Property BasisZ As XYZ = XYZ.BasisZ
    End Class

    Public Class Plane
        Inherits GeometryObject
        Private Sub New()
        End Sub
        Public Shared Function Create(frame As Frame) As Plane
            Return New Plane() With {.Normal = frame.BasisZ, .Origin = frame.Origin}
        End Function
        Public Property Origin As XYZ = XYZ.Zero
        Public Property Normal As XYZ = XYZ.BasisZ
    End Class

    Public Class Options
        Public Property ComputeReferences As Boolean
        Public Property DetailLevel As ViewDetailLevel = ViewDetailLevel.Medium
        Public Property IncludeNonVisibleObjects As Boolean
        Public Property View As View
    End Class

    Public Class Edge
        Inherits GeometryObject
        Private ReadOnly mCurve As Curve
        Friend Sub New(curve As Curve)
            mCurve = curve
        End Sub
        Public Function AsCurve() As Curve
            Return mCurve
        End Function
    End Class

    Public Class EdgeArray
        Implements IEnumerable
        Friend ReadOnly mEdges As New List(Of Edge)
        Public ReadOnly Property Size As Integer
            Get
                Return mEdges.Count
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mEdges.GetEnumerator()
        End Function
    End Class

    ''' <summary>A box-shaped solid: its twelve edges.</summary>
    Public Class Solid
        Inherits GeometryObject
        Private ReadOnly mEdges As New EdgeArray
        Friend Sub New(box As BoundingBoxXYZ)
            Dim mn = box.Min, mx = box.Max
            Dim c(7) As XYZ
            For i = 0 To 7
                c(i) = New XYZ(If((i And 1) = 0, mn.X, mx.X), If((i And 2) = 0, mn.Y, mx.Y), If((i And 4) = 0, mn.Z, mx.Z))
            Next
            For i = 0 To 7
                For Each bit In {1, 2, 4}
                    If (i And bit) = 0 Then mEdges.mEdges.Add(New Edge(New Line(c(i), c(i Or bit))))
                Next
            Next
        End Sub
        Public ReadOnly Property Edges As EdgeArray
            Get
                Return mEdges
            End Get
        End Property
        ''' <summary>The element whose box this is and the box (for the faces).</summary>
        Friend mElement As Element
        Friend mBox As BoundingBoxXYZ
        Public ReadOnly Property Faces As FaceArray
            Get
                Dim a As New FaceArray
                For i = 0 To 5
                    a.mFaces.Add(PlanarFace.OfBox(mElement, mBox, i))
                Next
                Return a
            End Get
        End Property
        ''' <summary>
        ''' Always zero here, while the public API gives the solid's real volume.
        ''' </summary>
        Public ReadOnly Property Volume As Double
            Get
                Return 0
            End Get
        End Property
    End Class

    Public Class GeometryElement
        Inherits GeometryObject
        Implements IEnumerable(Of GeometryObject)
        Friend ReadOnly mObjects As New List(Of GeometryObject)
        Friend Sub New()
        End Sub
        Public Function GetEnumerator() As IEnumerator(Of GeometryObject) Implements IEnumerable(Of GeometryObject).GetEnumerator
            Return mObjects.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mObjects.GetEnumerator()
        End Function
        ''' <summary>The box around the solids' corners (Nothing when there are none).</summary>
        Public Function GetBoundingBox() As BoundingBoxXYZ
            Return BoxAround(Corners(mObjects.OfType(Of Solid)(), Transform.Identity))
        End Function
        ''' <summary>The geometry moved by the transform: each solid becomes the box around its moved corners.</summary>
        Public Function GetTransformed(transform As Transform) As GeometryElement
            ' Objects that are not solids are dropped, and each solid becomes the axis-aligned box
            ' around its moved corners, so a rotated box grows, whereas the public API moves the
            ' geometry exactly.
            Dim moved As New GeometryElement
            For Each o In mObjects.OfType(Of Solid)()
                moved.mObjects.Add(New Solid(BoxAround(Corners({o}, transform))))
            Next
            Return moved
        End Function
        Private Shared Function Corners(solids As IEnumerable(Of Solid), transform As Transform) As List(Of XYZ)
            Return solids.SelectMany(Function(o) o.Edges.mEdges).SelectMany(Function(e) {e.AsCurve().GetEndPoint(0), e.AsCurve().GetEndPoint(1)}).Select(Function(p) transform.OfPoint(p)).ToList()
        End Function
        Private Shared Function BoxAround(pts As List(Of XYZ)) As BoundingBoxXYZ
            If pts.Count = 0 Then Return Nothing
            Return New BoundingBoxXYZ With {.Min = New XYZ(pts.Min(Function(p) p.X), pts.Min(Function(p) p.Y), pts.Min(Function(p) p.Z)),
                                            .Max = New XYZ(pts.Max(Function(p) p.X), pts.Max(Function(p) p.Y), pts.Max(Function(p) p.Z))}
        End Function
    End Class

    ''' <summary>The geometry of a placed family or link: its own geometry moved by its transform.</summary>
    Public Class GeometryInstance
        Inherits GeometryObject
        Private ReadOnly mSymbolGeometry As GeometryElement
        Private ReadOnly mTransform As Transform
        Friend Sub New(symbolGeometry As GeometryElement, transform As Transform)
            mSymbolGeometry = symbolGeometry
            mTransform = transform
        End Sub
        Public ReadOnly Property Transform As Transform
            Get
                Return mTransform
            End Get
        End Property
        Public Function GetInstanceGeometry() As GeometryElement
            ' The stored geometry comes back without the transform applied, unlike the public API,
            ' which gives it already moved into the instance's place.
            Return mSymbolGeometry
        End Function
    End Class

    Public Enum ElementReferenceType
        REFERENCE_TYPE_NONE = 0
        REFERENCE_TYPE_LINEAR = 1
        REFERENCE_TYPE_SURFACE = 2
        REFERENCE_TYPE_FOREIGN = 3
        REFERENCE_TYPE_INSTANCE = 4
        REFERENCE_TYPE_CUT_EDGE = 5
        REFERENCE_TYPE_MESH = 6
    End Enum

    ''' <summary>A reference to an element (or to an element in a linked model: LinkedElementId).</summary>
    Public Class Reference
        Public Sub New(element As Element)
            ElementId = element.Id
        End Sub
        Public Property ElementId As ElementId
        Public Property LinkedElementId As ElementId = ElementId.InvalidElementId
        Public Property GlobalPoint As XYZ
        Public Property ElementReferenceType As ElementReferenceType = ElementReferenceType.REFERENCE_TYPE_NONE
        ''' <summary>Where on the face a ray met it (ReferenceIntersector).</summary>
        Public Property UVPoint As UV
        ''' <summary>The face of the element's box (see DB.RayCast.vb), -1 for none.</summary>
        Friend FaceIndex As Integer = -1
        ''' <summary>This reference (to an element of a linked model) taken through the link instance.</summary>
        Public Function CreateLinkReference(linkInstance As RevitLinkInstance) As Reference
            Dim r = DirectCast(MemberwiseClone(), Reference)
            r.LinkedElementId = ElementId
            r.ElementId = linkInstance.Id
            Return r
        End Function
    End Class

End Namespace
