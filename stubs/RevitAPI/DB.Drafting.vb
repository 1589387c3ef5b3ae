' Stand-in for the host API's drafting members (DraftXL): drafting views, text notes and their types,
' detail line styles (line subcategories), filled regions and their types, per-view graphic overrides,
' detail draw order, arcs, element type duplication, the open views of a document and the host's
' file-open dialog. Written from the add-ins' calls.
Imports Autodesk.Revit.DB

Namespace Autodesk.Revit.DB

    Public Class Color
        Public Sub New(red As Byte, green As Byte, blue As Byte)
            Me.Red = red : Me.Green = green : Me.Blue = blue
        End Sub
        Public ReadOnly Property Red As Byte
        Public ReadOnly Property Green As Byte
        Public ReadOnly Property Blue As Byte
    End Class

    ''' <summary>How one element is shown in one view (View.SetElementOverrides).</summary>
    Public Class OverrideGraphicSettings
        Public ReadOnly Property ProjectionLineColor As Color
        Public ReadOnly Property SurfaceForegroundPatternColor As Color
        Public ReadOnly Property Halftone As Boolean
        Public Function SetProjectionLineColor(color As Color) As OverrideGraphicSettings
            _ProjectionLineColor = color
            Return Me
        End Function
        Public Function SetSurfaceForegroundPatternColor(color As Color) As OverrideGraphicSettings
            _SurfaceForegroundPatternColor = color
            Return Me
        End Function
        Public Function SetHalftone(halftone As Boolean) As OverrideGraphicSettings
            _Halftone = halftone
            Return Me
        End Function
    End Class

    Partial Public Class View
        Friend mOverrides As New Dictionary(Of ElementId, OverrideGraphicSettings)
        ''' <summary>Detail elements sent to the back, backmost first.</summary>
        Friend mBackOrder As New List(Of ElementId)
        Public Sub SetElementOverrides(elementId As ElementId, overrideGraphicSettings As OverrideGraphicSettings)
            mDoc.Touch(Me)
            mOverrides = New Dictionary(Of ElementId, OverrideGraphicSettings)(mOverrides)
            mOverrides(elementId) = overrideGraphicSettings ' a second override of the element replaces the first
        End Sub
        Public Function GetElementOverrides(elementId As ElementId) As OverrideGraphicSettings
            Dim o As OverrideGraphicSettings = Nothing
            Return If(mOverrides.TryGetValue(elementId, o), o, New OverrideGraphicSettings())
        End Function
    End Class

    Partial Public Class ViewDrafting
        ''' <summary>A new drafting view of the given (drafting) view type, named "Drafting N".</summary>
        Public Shared Function Create(document As Document, viewFamilyTypeId As ElementId) As ViewDrafting
            Dim t = TryCast(document.GetElement(viewFamilyTypeId), ViewFamilyType)
            If t Is Nothing OrElse t.ViewFamily <> ViewFamily.Drafting Then Throw New Autodesk.Revit.Exceptions.ArgumentException("The id is not a drafting view type's.")
            Dim n = 1
            While document.Elements.Values.OfType(Of View)().Any(Function(e) e.mName = "Drafting " & n)
                n += 1
            End While
            Return DirectCast(document.AddElement(New ViewDrafting With {.mTypeId = viewFamilyTypeId, .mCategory = BuiltInCategory.OST_Views, .mName = "Drafting " & n}), ViewDrafting)
        End Function
    End Class

    Public NotInheritable Class DetailElementOrderUtils
        Private Sub New()
        End Sub
        Public Shared Sub SendToBack(document As Document, view As View, detailElementId As ElementId)
            If document.GetElement(detailElementId) Is Nothing Then Throw New Autodesk.Revit.Exceptions.ArgumentException("The element does not exist.")
            document.Touch(view)
            view.mBackOrder = New List(Of ElementId)(view.mBackOrder.Where(Function(i) i <> detailElementId))
            view.mBackOrder.Insert(0, detailElementId)
        End Sub
    End Class

    Partial Public Class ElementType
        ''' <summary>A copy of the type under a new name (which no other type of its class may have).</summary>
        Public Function Duplicate(name As String) As ElementType
            If mDoc.Elements.Values.OfType(Of ElementType)().Any(Function(e) e.GetType() Is Me.GetType() AndAlso e.mName = name) Then Throw New Autodesk.Revit.Exceptions.ArgumentException("The name """ & name & """ is already in use.")
            Dim c = DirectCast(CopyInto(mDoc), ElementType)
            c.mName = name
            Dim tt = TryCast(c, TextNoteType)
            If tt IsNot Nothing Then tt.AddTextParameters()
            Return c
        End Function
    End Class

    ''' <summary>A text type: its font, size (feet) and styles are parameters (added when missing).</summary>
    Public Class TextNoteType
        Inherits ElementType
        Friend Sub New()
        End Sub
        Friend Sub AddTextParameters()
            For Each p In {Tuple.Create(BuiltInParameter.TEXT_FONT, StorageType.String, CObj("Arial")), Tuple.Create(BuiltInParameter.TEXT_SIZE, StorageType.Double, CObj(3 / 32 / 12)),
                           Tuple.Create(BuiltInParameter.TEXT_WIDTH_SCALE, StorageType.Double, CObj(1.0)), Tuple.Create(BuiltInParameter.TEXT_TAB_SIZE, StorageType.Double, CObj(0.5 / 12)),
                           Tuple.Create(BuiltInParameter.TEXT_BACKGROUND, StorageType.Integer, CObj(1)), Tuple.Create(BuiltInParameter.LEADER_ARROWHEAD, StorageType.Integer, CObj(0)),
                           Tuple.Create(BuiltInParameter.TEXT_STYLE_BOLD, StorageType.Integer, CObj(0)), Tuple.Create(BuiltInParameter.TEXT_STYLE_ITALIC, StorageType.Integer, CObj(0)),
                           Tuple.Create(BuiltInParameter.TEXT_STYLE_UNDERLINE, StorageType.Integer, CObj(0))}
                If Parameter(p.Item1) Is Nothing Then AddParameter(p.Item1.ToString(), p.Item1, p.Item2, p.Item3, False)
            Next
        End Sub
    End Class

    Public Enum HorizontalTextAlignment
        Left = 0
        Center = 1
        Right = 2
    End Enum

    Public Class TextNoteOptions
        Public Property TypeId As ElementId = ElementId.InvalidElementId
        Public Property Rotation As Double
        Public Property KeepRotatedTextReadable As Boolean = True
        Public Property HorizontalAlignment As HorizontalTextAlignment
    End Class

    Partial Public Class TextNote
        Friend mWidth As Double
        Public ReadOnly Property Width As Double
            Get
                Return mWidth
            End Get
        End Property
        Public Property HorizontalAlignment As HorizontalTextAlignment
        ''' <summary>
        ''' A note in the view at the point (its top, at the left, middle or right of the box by alignment),
        ''' width in feet. Its box is as wide, and as high as its lines in the type's size at the view's scale.
        ''' </summary>
        Public Shared Function Create(document As Document, viewId As ElementId, position As XYZ, width As Double, text As String, options As TextNoteOptions) As TextNote
            Dim view = TryCast(document.GetElement(viewId), View)
            If view Is Nothing Then Throw New Autodesk.Revit.Exceptions.ArgumentException("The view does not exist.")
            If TypeOf document.GetElement(options.TypeId) IsNot TextNoteType Then Throw New Autodesk.Revit.Exceptions.ArgumentException("The id is not a text type's.")
            Dim n = DirectCast(document.AddElement(New TextNote With {.mText = text, .mTypeId = options.TypeId, .mOwnerViewId = viewId, .mCategory = BuiltInCategory.OST_TextNotes,
                .mName = "Text", .mWidth = width, .HorizontalAlignment = options.HorizontalAlignment, .mLocation = New LocationPoint(position, options.Rotation)}), TextNote)
            Dim size = document.GetElement(options.TypeId).Parameter(BuiltInParameter.TEXT_SIZE)
            Dim h = text.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None).Length * If(size Is Nothing, 3 / 32 / 12, size.AsDouble()) * 1.5 * view.Scale
            Dim left = position.X - width * CInt(options.HorizontalAlignment) / 2
            n.mBox = New BoundingBoxXYZ With {.Min = New XYZ(left, position.Y - h, position.Z), .Max = New XYZ(left + width, position.Y, position.Z)}
            n.AddParameter("Keep Readable", BuiltInParameter.TEXT_NOTE_KEEP_READABLE, StorageType.Integer, 1, False)
            Return n
        End Function
    End Class

    Public Class FilledRegionType
        Inherits ElementType
        Friend Sub New()
        End Sub
    End Class

    Public Class FillPatternElement
        Inherits Element
        Friend Sub New()
        End Sub
        Public Function GetFillPattern() As FillPattern
            Return New FillPattern With {.IsSolidFill = mName IsNot Nothing AndAlso mName.IndexOf("Solid fill", StringComparison.OrdinalIgnoreCase) >= 0}
        End Function
    End Class

    ''' <summary>A pattern's definition; the host's solid fill is the pattern named "Solid fill".</summary>
    Public Class FillPattern
        Public Property IsSolidFill As Boolean
    End Class

    Partial Public Class FilledRegion
        Friend mBoundaries As New List(Of CurveLoop)
        Friend mLineStyleId As ElementId = ElementId.InvalidElementId
        ''' <summary>A filled region of the type in the view, bounded by the loops.</summary>
        Public Shared Function Create(document As Document, typeId As ElementId, viewId As ElementId, boundaries As IList(Of CurveLoop)) As FilledRegion
            If TypeOf document.GetElement(typeId) IsNot FilledRegionType Then Throw New Autodesk.Revit.Exceptions.ArgumentException("The id is not a filled region type's.")
            If boundaries Is Nothing OrElse boundaries.Count = 0 Then Throw New Autodesk.Revit.Exceptions.ArgumentException("The region has no boundary.")
            Dim pts = boundaries.SelectMany(Function(l) l.SelectMany(Function(c) {c.GetEndPoint(0), c.GetEndPoint(1)})).ToList()
            Return DirectCast(document.AddElement(New FilledRegion With {.mTypeId = typeId, .mOwnerViewId = viewId, .mCategory = BuiltInCategory.OST_DetailComponents,
                .mName = "Filled region", .mBoundaries = boundaries.ToList(), .mBox = New BoundingBoxXYZ With {
                    .Min = New XYZ(pts.Min(Function(p) p.X), pts.Min(Function(p) p.Y), 0), .Max = New XYZ(pts.Max(Function(p) p.X), pts.Max(Function(p) p.Y), 0)}}), FilledRegion)
        End Function
        Public Function GetBoundaries() As IList(Of CurveLoop)
            Return mBoundaries.ToList()
        End Function
        Public Sub SetLineStyleId(lineStyleId As ElementId)
            mDoc.Touch(Me)
            mLineStyleId = lineStyleId
        End Sub
    End Class

    Partial Public Class Categories
        ''' <summary>Categories(bic): the built-in category (without it VB would index the enumeration).</summary>
        Default Public ReadOnly Property ByBuiltInCategory(bic As BuiltInCategory) As Category
            Get
                Return mDoc.GetCategory(bic)
            End Get
        End Property
        ''' <summary>A new subcategory of the category (a line style for the Lines category).</summary>
        Public Function NewSubcategory(parentCategory As Category, name As String) As Category
            mDoc.CheckModifiable()
            If parentCategory.SubCategories.Contains(name) Then Throw New Autodesk.Revit.Exceptions.ArgumentException("The name """ & name & """ is already in use.")
            Dim c As New Category(parentCategory.BuiltInCategory, name) With {.Parent = parentCategory}
            parentCategory.SubCategories.mItems.Add(c)
            Return c
        End Function
    End Class

    Partial Public Class Category
        Private ReadOnly mLineWeights As New Dictionary(Of GraphicsStyleType, Integer)
        Public Sub SetLineWeight(lineWeight As Integer, graphicsStyleType As GraphicsStyleType)
            mLineWeights(graphicsStyleType) = lineWeight
        End Sub
        Public Function GetLineWeight(graphicsStyleType As GraphicsStyleType) As Integer?
            Dim w As Integer
            If mLineWeights.TryGetValue(graphicsStyleType, w) Then Return w
            Return Nothing
        End Function
    End Class

    Partial Public Class Arc
        ''' <summary>The arc through the three points (ends and a point on it).</summary>
        Public Shared Function Create(end0 As XYZ, end1 As XYZ, pointOnArc As XYZ) As Arc
            Dim a = end1 - end0, b = pointOnArc - end0
            Dim n = a.CrossProduct(b)
            If n.GetLength() < 0.000000001 Then Throw New Autodesk.Revit.Exceptions.ArgumentException("The points are on one line.")
            Dim center = end0 + (b.CrossProduct(n) * a.DotProduct(a) + n.CrossProduct(a) * b.DotProduct(b)) / (2 * n.DotProduct(n))
            Return New Arc(end0, end1) With {.Center = center, .Radius = center.DistanceTo(end0), .Normal = n.Normalize()}
        End Function
        ''' <summary>The arc about the center from startAngle to endAngle (radians) in the plane of the axes.</summary>
        Public Shared Function Create(center As XYZ, radius As Double, startAngle As Double, endAngle As Double, xAxis As XYZ, yAxis As XYZ) As Arc
            Dim p = Function(t As Double) center + xAxis * (radius * Math.Cos(t)) + yAxis * (radius * Math.Sin(t))
            Return New Arc(p(startAngle), p(endAngle)) With {.Center = center, .Radius = radius, .Normal = xAxis.CrossProduct(yAxis)}
        End Function
    End Class

End Namespace

Namespace Autodesk.Revit.Creation

    ''' <summary>What creates elements in a document (Document.Create).</summary>
    Public MustInherit Class ItemFactoryBase
        Public Function NewDetailCurve(view As View, geometryCurve As Curve) As DetailCurve
            Return DirectCast(Me, Document).NewDetailCurve(view, geometryCurve)
        End Function
    End Class

    Partial Public Class Document
        Inherits ItemFactoryBase
    End Class

End Namespace

Namespace Autodesk.Revit.UI

    ''' <summary>A view open in the host's window (here the document's active view).</summary>
    Public Class UIView
        Private ReadOnly mDoc As Document
        Friend Sub New(doc As Document, viewId As ElementId)
            mDoc = doc : Me.ViewId = viewId
        End Sub
        Public ReadOnly Property ViewId As ElementId
        ''' <summary>Shows the whole view: here it clears the elements shown by ShowElements.</summary>
        Public Sub ZoomToFit()
            mDoc.ShownIds.Clear()
        End Sub
    End Class

    Partial Public Class UIDocument
        Public Function GetOpenUIViews() As IList(Of UIView)
            Return New List(Of UIView) From {New UIView(Document, Document.ActiveView.Id)}
        End Function
    End Class

    Public Enum ItemSelectionDialogResult
        Canceled = 0
        Confirmed = 1
        Failed = 2
    End Enum

    ''' <summary>The host's file-open dialog (a WinForms one here).</summary>
    Public Class FileOpenDialog
        Private ReadOnly mFilter As String
        Private mFileName As String
        Public Sub New(filter As String)
            mFilter = filter
        End Sub
        Public Property Title As String = "Open"
        Public Function Show() As ItemSelectionDialogResult
            Using d As New System.Windows.Forms.OpenFileDialog With {.Filter = mFilter, .Title = Title}
                If d.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Return ItemSelectionDialogResult.Canceled
                mFileName = d.FileName
            End Using
            Return ItemSelectionDialogResult.Confirmed
        End Function
        Public Function GetSelectedModelPath() As ModelPath
            Return New ModelPath(mFileName, False)
        End Function
    End Class

End Namespace
