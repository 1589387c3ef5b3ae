' Stand-in for the host API's members that the ParameterXfmr tools (005: the Parameter Transformer's Excel, transform,
' purge and clash jobs, Display Clashes, RF Automation) call (Autodesk.Revit.DB): connectors and fittings, element
' filters by box and solid, graphic overrides, temporary view modes, revision clouds, worksharing and PDF options.
Imports System.Runtime.CompilerServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Electrical

Namespace Autodesk.Revit.DB

    ''' <summary>Element.get_Parameter(bip): the accessor form of the Parameter(bip) property.</summary>
    Public Module ParameterAccessor
        <Extension>
        Public Function get_Parameter(el As Element, parameterId As BuiltInParameter) As Parameter
            Return el.Parameter(parameterId)
        End Function
        ''' <summary>The shared parameter of that GUID.</summary>
        <Extension>
        Public Function get_Parameter(el As Element, parameterGuid As Guid) As Parameter
            Return el.mParams.FirstOrDefault(Function(p) p.Definition.mGuid = parameterGuid)
        End Function
    End Module

    Partial Public Class Connector
        ''' <summary>Where the connector is: the curve's end, or the owner's location point.</summary>
        Public ReadOnly Property Origin As XYZ
            Get
                Dim lc = TryCast(Owner.Location, LocationCurve)
                If lc IsNot Nothing Then Return lc.Curve.GetEndPoint(Math.Max(mEnd, 0))
                Dim lp = TryCast(Owner.Location, LocationPoint)
                Return If(lp Is Nothing, XYZ.Zero, lp.Point)
            End Get
        End Property
        Public ReadOnly Property CoordinateSystem As Transform
            Get
                Dim t = Transform.Identity
                t.Origin = Origin
                Return t
            End Get
        End Property
        ''' <summary>Joins the two owners: recorded on both as the elements at that end.</summary>
        Public Sub ConnectTo(connector As Connector)
            Joined.Add(connector)
            connector.Joined.Add(Me)
        End Sub
        Friend ReadOnly Joined As New List(Of Connector)
    End Class

    Public Class ConnectorSetIterator
        Inherits ItemSetIterator(Of Connector)
        Friend Sub New(items As List(Of Connector))
            MyBase.New(items)
        End Sub
    End Class

    Partial Public Class ConnectorSet
        Public Function ForwardIterator() As ConnectorSetIterator
            Return New ConnectorSetIterator(mItems)
        End Function
    End Class

    Public Class ElementArray
        Inherits List(Of Element)
    End Class

    Partial Public Class LocationCurve
        ''' <summary>The other linear elements whose ends meet this curve's end (0 start, 1 end).</summary>
        Public Function ElementsAtJoin(index As Integer) As ElementArray
            Dim a As New ElementArray
            Dim p = Curve.GetEndPoint(index)
            a.Add(Owner)
            For Each el In Owner.Document.Elements.Values
                Dim lc = TryCast(el.Location, LocationCurve)
                If el IsNot Owner AndAlso lc IsNot Nothing AndAlso (lc.Curve.GetEndPoint(0).IsAlmostEqualTo(p) OrElse lc.Curve.GetEndPoint(1).IsAlmostEqualTo(p)) Then a.Add(el)
            Next
            Return a
        End Function
    End Class

    Public Enum SetComparisonResult
        Overlap = 8
        Subset = 4
        Superset = 2
        Disjoint = 1
        Equal = 16
        BothEmpty = 32
        LeftEmpty = 64
        RightEmpty = 128
    End Enum

    Partial Public MustInherit Class Curve
        ''' <summary>Whether two lines meet (Overlap) or not (Disjoint).</summary>
        Public Function Intersect(curve As Curve) As SetComparisonResult
            Dim a0 = GetEndPoint(0), a1 = GetEndPoint(1), b0 = curve.GetEndPoint(0), b1 = curve.GetEndPoint(1)
            Dim d = (a1.X - a0.X) * (b1.Y - b0.Y) - (a1.Y - a0.Y) * (b1.X - b0.X)
            ' Lines are intersected in the XY plane only, with Z ignored, and parallel or
            ' collinear lines always give Disjoint; the Revit API intersects in 3D and reports
            ' coincident or overlapping curves as Equal, Subset or Superset.
            If Math.Abs(d) < 0.000000001 Then Return SetComparisonResult.Disjoint
            Dim t = ((b0.X - a0.X) * (b1.Y - b0.Y) - (b0.Y - a0.Y) * (b1.X - b0.X)) / d
            Dim u = ((b0.X - a0.X) * (a1.Y - a0.Y) - (b0.Y - a0.Y) * (a1.X - a0.X)) / d
            Return If(t >= 0 AndAlso t <= 1 AndAlso u >= 0 AndAlso u <= 1, SetComparisonResult.Overlap, SetComparisonResult.Disjoint)
        End Function
    End Class

    Partial Public Class XYZ
        ''' <summary>The angle (0 to 2π) from this vector to the other, both projected on the plane, counterclockwise about its normal.</summary>
        Public Function AngleOnPlaneTo(right As XYZ, normal As XYZ) As Double
            Dim a = Math.Atan2(normal.DotProduct(CrossProduct(right)), DotProduct(right) - DotProduct(normal) * right.DotProduct(normal))
            Return If(a < 0, a + 2 * Math.PI, a)
        End Function
    End Class

    Partial Public Class Face
        Public Function GetBoundingBox() As BoundingBoxUV
            ' Every face gives the fixed unit box from 0,0 to 1,1 in this stub, unlike the Revit
            ' API, which returns the face's own parameter range.
            Return New BoundingBoxUV(0, 0, 1, 1)
        End Function
    End Class

    Partial Public Class Solid
        Public Function GetBoundingBox() As BoundingBoxXYZ
            Return mBox
        End Function
        Public ReadOnly Property GraphicsStyleId As ElementId = ElementId.InvalidElementId
    End Class

    Partial Public Class EdgeArray
        Public ReadOnly Property IsEmpty As Boolean
            Get
                Return mEdges.Count = 0
            End Get
        End Property
    End Class

    Public NotInheritable Class SolidUtils
        ''' <summary>The solid's box moved by the transform's origin.</summary>
        Public Shared Function CreateTransformed(solid As Solid, transform As Transform) As Solid
            ' Only the transform's origin is applied, so rotation and scale are ignored, unlike
            ' the Revit API, which applies the whole transform to the solid's geometry.
            Dim b As New BoundingBoxXYZ With {.Min = solid.mBox.Min + transform.Origin, .Max = solid.mBox.Max + transform.Origin}
            Return New Solid(b) With {.mElement = solid.mElement, .mBox = b}
        End Function
    End Class

    ''' <summary>Elements whose box meets the outline.</summary>
    Public Class BoundingBoxIntersectsFilter
        Inherits ElementFilter
        Private ReadOnly mOutline As Outline
        Public Sub New(outline As Outline)
            mOutline = outline
        End Sub
        Friend Overrides Function Passes(el As Element) As Boolean
            Dim b = el.mBox
            Return b IsNot Nothing AndAlso b.Min.X <= mOutline.MaximumPoint.X AndAlso b.Max.X >= mOutline.MinimumPoint.X AndAlso
                b.Min.Y <= mOutline.MaximumPoint.Y AndAlso b.Max.Y >= mOutline.MinimumPoint.Y AndAlso b.Min.Z <= mOutline.MaximumPoint.Z AndAlso b.Max.Z >= mOutline.MinimumPoint.Z
        End Function
    End Class

    ''' <summary>Elements whose box overlaps the solid's box (other than the solid's own element).</summary>
    Public Class ElementIntersectsSolidFilter
        Inherits ElementFilter
        Private ReadOnly mSolid As Solid
        Public Sub New(solid As Solid)
            mSolid = solid
        End Sub
        Friend Overrides Function Passes(el As Element) As Boolean
            Dim b = el.mBox, s = mSolid.mBox
            ' The test compares bounding boxes with strict inequalities, so boxes that only touch
            ' do not pass; the Revit API tests the element's real geometry against the solid.
            Return b IsNot Nothing AndAlso el IsNot mSolid.mElement AndAlso b.Min.X < s.Max.X AndAlso b.Max.X > s.Min.X AndAlso
                b.Min.Y < s.Max.Y AndAlso b.Max.Y > s.Min.Y AndAlso b.Min.Z < s.Max.Z AndAlso b.Max.Z > s.Min.Z
        End Function
    End Class

    Partial Public Class GraphicsStyle
        Public ReadOnly Property GraphicsStyleCategory As Category
            Get
                Return Category
            End Get
        End Property
    End Class

    Partial Public Class Category
        Public Function AllowsVisibilityControl(view As View) As Boolean
            ' Always True here, whereas the Revit API returns False for categories whose
            ' visibility cannot be controlled in the view.
            Return True
        End Function
    End Class

    Partial Public Class OverrideGraphicSettings
        Friend mValues As New Dictionary(Of String, Object)
        Private Function SetValue(name As String, value As Object) As OverrideGraphicSettings
            mValues(name) = value
            Return Me
        End Function
        Public Function SetCutForegroundPatternColor(color As Color) As OverrideGraphicSettings
            Return SetValue("CutForegroundPatternColor", color)
        End Function
        Public Function SetCutForegroundPatternId(fillPatternId As ElementId) As OverrideGraphicSettings
            Return SetValue("CutForegroundPatternId", fillPatternId)
        End Function
        Public Function SetCutForegroundPatternVisible(fillPatternVisible As Boolean) As OverrideGraphicSettings
            Return SetValue("CutForegroundPatternVisible", fillPatternVisible)
        End Function
        Public Function SetCutLineWeight(lineWeight As Integer) As OverrideGraphicSettings
            Return SetValue("CutLineWeight", lineWeight)
        End Function
        Public Function SetProjectionLineWeight(lineWeight As Integer) As OverrideGraphicSettings
            Return SetValue("ProjectionLineWeight", lineWeight)
        End Function
        Public Function SetSurfaceForegroundPatternId(fillPatternId As ElementId) As OverrideGraphicSettings
            Return SetValue("SurfaceForegroundPatternId", fillPatternId)
        End Function
        Public Function SetSurfaceForegroundPatternVisible(fillPatternVisible As Boolean) As OverrideGraphicSettings
            Return SetValue("SurfaceForegroundPatternVisible", fillPatternVisible)
        End Function
        Public Function SetSurfaceTransparency(transparency As Integer) As OverrideGraphicSettings
            Return SetValue("SurfaceTransparency", transparency)
        End Function
    End Class

    Public Enum TemporaryViewMode
        TemporaryHideIsolate = 1
        RevealHiddenElements = 2
        TemporaryViewProperties = 3
        WorksharingDisplay = 4
    End Enum

    Partial Public Class View
        ''' <summary>The template shown in temporary view properties mode (invalid when the mode is off).</summary>
        Public ReadOnly Property TemporaryTemplateId As ElementId = ElementId.InvalidElementId
        Friend ReadOnly mCategoryOverrides As New Dictionary(Of ElementId, OverrideGraphicSettings)
        Public Function EnableTemporaryViewPropertiesMode(viewTemplateId As ElementId) As Boolean
            _TemporaryTemplateId = viewTemplateId
            Return True
        End Function
        Public Sub DisableTemporaryViewMode(mode As TemporaryViewMode)
            ' Only TemporaryViewProperties is undone; the other modes are ignored here, while the
            ' Revit API turns off whichever mode is passed.
            If mode = TemporaryViewMode.TemporaryViewProperties Then _TemporaryTemplateId = ElementId.InvalidElementId
        End Sub
        Public Sub SetCategoryOverrides(categoryId As ElementId, overrideGraphicSettings As OverrideGraphicSettings)
            mCategoryOverrides(categoryId) = overrideGraphicSettings
        End Sub
    End Class

    Partial Public Class RevisionCloud
        Public Shared Function Create(document As Document, view As View, revisionId As ElementId, curves As IList(Of Curve)) As RevisionCloud
            ' The curves and revisionId are ignored, so the cloud has no shape or revision; the
            ' Revit API builds the cloud from them and checks them.
            Return DirectCast(document.AddElement(New RevisionCloud With {.mCategory = BuiltInCategory.OST_RevisionClouds, .mOwnerViewId = view.Id, .mName = "Revision Cloud"}), RevisionCloud)
        End Function
    End Class

    Partial Public Class Floor
        Public Shared Function Create(document As Document, profile As IList(Of CurveLoop), floorTypeId As ElementId, levelId As ElementId) As Floor
            ' The profile is ignored, so the floor has no boundary or box, unlike the Revit API,
            ' which builds the floor's geometry from the curve loops.
            Dim f As New Floor With {.mCategory = BuiltInCategory.OST_Floors, .mTypeId = floorTypeId, .mLevelId = levelId, .mName = "Floor"}
            Return DirectCast(document.AddElement(f), Floor)
        End Function
    End Class

    Partial Public Class Panel
        Public ReadOnly Property Transform As Transform
            Get
                Dim t = Transform.Identity
                Dim lp = TryCast(mLocation, LocationPoint)
                If lp IsNot Nothing Then t.Origin = lp.Point
                Return t
            End Get
        End Property
    End Class

    Partial Public Class ScheduleSheetInstance
        Public ReadOnly Property Point As XYZ
            Get
                Dim lp = TryCast(mLocation, LocationPoint)
                Return If(lp Is Nothing, XYZ.Zero, lp.Point)
            End Get
        End Property
    End Class

    Partial Public Class ScheduleField
        Public ReadOnly Property HasSchedulableField As Boolean
            Get
                Return True
            End Get
        End Property
    End Class

    Public Class DefinitionBindingMap
        Inherits BindingMap
        Friend Sub New(doc As Document)
            MyBase.New(doc)
        End Sub
    End Class

    Partial Public Class TextNote
        ''' <summary>A note without a set width.</summary>
        Public Shared Function Create(document As Document, viewId As ElementId, position As XYZ, text As String, options As TextNoteOptions) As TextNote
            Return Create(document, viewId, position, 0, text, options)
        End Function
    End Class

    Partial Public Class Document
        ''' <summary>Loads the family file; family is the family of that name once loaded.</summary>
        Public Function LoadFamily(filename As String, familyLoadOptions As IFamilyLoadOptions, ByRef family As Family) As Boolean
            ' The load options are ignored, so no overwrite callback is ever asked, unlike the
            ' Revit API when the family is already in the model.
            Dim loaded = LoadFamily(filename)
            Dim name = IO.Path.GetFileNameWithoutExtension(filename)
            family = Elements.Values.OfType(Of Family)().FirstOrDefault(Function(f) f.mName = name)
            Return loaded
        End Function
        ''' <summary>Saves the model (the options' compacting does not apply to the stand-in's file).</summary>
        Public Sub Save(options As SaveOptions)
            Save()
        End Sub
        Public Sub SynchronizeWithCentral(transactOptions As TransactWithCentralOptions, syncOptions As SynchronizeWithCentralOptions)
            ' Both option sets are ignored and the model is only saved, with no exchange with a
            ' central model as the Revit API performs.
            Save()
        End Sub
    End Class

    Partial Public Class ViewSheetSet
        Public ReadOnly Property OrderedViewList As IList(Of View)
            Get
                Return Views.mViews.ToList()
            End Get
        End Property
    End Class

    ''' <summary>What Export writes to PDF: one file of all views (Combine, named FileName) or one per view.</summary>
    Public Class PDFExportOptions
        Public Property StopOnError As Boolean = True
        Public Property AlwaysUseRaster As Boolean
        Public Property ColorDepth As ColorDepthType = ColorDepthType.Color
        Public Property Combine As Boolean
        Public Property ExportQuality As PDFExportQualityType = PDFExportQualityType.DPI300
        Public Property FileName As String = ""
        Public Property HideCropBoundaries As Boolean
        Public Property HideReferencePlane As Boolean
        Public Property HideScopeBoxes As Boolean
        Public Property HideUnreferencedViewTags As Boolean
        Public Property MaskCoincidentLines As Boolean
        Public Property OriginOffsetX As Double
        Public Property OriginOffsetY As Double
        Public Property PaperFormat As ExportPaperFormat = ExportPaperFormat.Default
        Public Property PaperOrientation As PageOrientationType = PageOrientationType.Auto
        Public Property PaperPlacement As PaperPlacementType = PaperPlacementType.Center
        Public Property RasterQuality As RasterQualityType = RasterQualityType.High
        Public Property ReplaceHalftoneWithThinLines As Boolean
        Public Property ViewLinksInBlue As Boolean
        Public Property ZoomPercentage As Integer = 100
        Public Property ZoomType As ZoomType = ZoomType.FitToPage
    End Class

    Partial Public Class Document
        ''' <summary>
        ''' Prints the views to PDF in the folder: a page per view holding its sheet number and name (or view name).
        ''' </summary>
        Public Function Export(folder As String, viewIds As IList(Of ElementId), options As PDFExportOptions) As Boolean
            Dim views = viewIds.Select(Function(i) TryCast(GetElement(i), View)).Where(Function(v) v IsNot Nothing).ToList()
            If views.Count = 0 Then Throw New Autodesk.Revit.Exceptions.ArgumentException("No views to export.")
            ' Only Combine and FileName are used; every other option is ignored, and each page
            ' holds just a text line instead of the rendered view that the Revit API prints.
            IO.Directory.CreateDirectory(folder)
            If options.Combine Then
                WritePdf(IO.Path.Combine(folder, If(options.FileName = "", Title, options.FileName) & ".pdf"), views)
            Else
                For Each v In views
                    WritePdf(IO.Path.Combine(folder, v.Name & ".pdf"), {v})
                Next
            End If
            Return True
        End Function

        Private Shared Sub WritePdf(path As String, views As IEnumerable(Of View))
            Dim objs As New List(Of String) From {"<< /Type /Catalog /Pages 2 0 R >>", "", "<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica >>"}
            Dim kids As New List(Of String)
            For Each v In views
                Dim sheet = TryCast(v, ViewSheet)
                Dim text = If(sheet Is Nothing, v.Name, sheet.SheetNumber & " - " & sheet.Name).Replace("\", "\\").Replace("(", "\(").Replace(")", "\)")
                Dim content = "BT /F1 24 Tf 72 720 Td (" & text & ") Tj ET"
                objs.Add("<< /Length " & content.Length & " >>" & vbLf & "stream" & vbLf & content & vbLf & "endstream")
                objs.Add("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 1224 792] /Resources << /Font << /F1 3 0 R >> >> /Contents " & objs.Count & " 0 R >>")
                kids.Add(objs.Count & " 0 R")
            Next
            objs(1) = "<< /Type /Pages /Kids [" & String.Join(" ", kids) & "] /Count " & kids.Count & " >>"
            Dim sb As New Text.StringBuilder("%PDF-1.4" & vbLf)
            Dim offsets As New List(Of Integer)
            For i = 0 To objs.Count - 1
                offsets.Add(sb.Length)
                sb.Append((i + 1) & " 0 obj" & vbLf & objs(i) & vbLf & "endobj" & vbLf)
            Next
            Dim xref = sb.Length
            sb.Append("xref" & vbLf & "0 " & (objs.Count + 1) & vbLf & "0000000000 65535 f " & vbLf)
            For Each o In offsets
                sb.Append(o.ToString("0000000000") & " 00000 n " & vbLf)
            Next
            sb.Append("trailer" & vbLf & "<< /Size " & (objs.Count + 1) & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & xref & vbLf & "%%EOF" & vbLf)
            IO.File.WriteAllText(path, sb.ToString(), Text.Encoding.ASCII)
        End Sub
    End Class

    Partial Public Class Settings
        Public ReadOnly Property ElectricalSetting As New Autodesk.Revit.DB.Electrical.ElectricalSetting
    End Class

    Public Class SaveOptions
    End Class
    Public Class TransactWithCentralOptions
    End Class
    Public Class RelinquishOptions
        Public Sub New(relinquishEverything As Boolean)
        End Sub
        Public Property StandardWorksets As Boolean
        Public Property ViewWorksets As Boolean
        Public Property FamilyWorksets As Boolean
        Public Property UserWorksets As Boolean
        Public Property CheckedOutElements As Boolean
    End Class
    Public Class SynchronizeWithCentralOptions
        ''' <summary>
        ''' Has an empty body: the relinquish options are dropped and have no effect on
        ''' SynchronizeWithCentral.
        ''' </summary>
        Public Sub SetRelinquishOptions(options As RelinquishOptions)
        End Sub
    End Class
    Public Enum WorksetConfigurationOption
        OpenAllWorksets = 0
        CloseAllWorksets = 1
        OpenLastViewed = 2
    End Enum
    Public Class WorksetConfiguration
        Public Sub New()
        End Sub
        Public Sub New([option] As WorksetConfigurationOption)
        End Sub
    End Class
    Partial Public Class OpenOptions
        ''' <summary>
        ''' Has an empty body, so the workset configuration never changes how a model opens, unlike
        ''' the Revit API.
        ''' </summary>
        Public Sub SetOpenWorksetsConfiguration(config As WorksetConfiguration)
        End Sub
    End Class

    Public Interface IOpenFromCloudCallback
    End Interface
    Public Class DefaultOpenFromCloudCallback
        Implements IOpenFromCloudCallback
    End Class

    ''' <summary>A model file's facts, read from its header without opening it.</summary>
    Public Class BasicFileInfo
        Public Shared Function Extract(file As String) As BasicFileInfo
            ' The file is never read: CentralPath is the path passed in, IsCentral and
            ' IsWorkshared are always False and Format is fixed, unlike the Revit API, which reads
            ' the file header.
            Return New BasicFileInfo With {.CentralPath = file}
        End Function
        Public Property CentralPath As String = ""
        Public ReadOnly Property IsCentral As Boolean
        Public ReadOnly Property IsWorkshared As Boolean
        Public ReadOnly Property Format As String = "2025"
    End Class

    Partial Public NotInheritable Class WorksharingUtils
        Public Shared Sub CreateNewLocal(sourcePath As ModelPath, targetPath As ModelPath)
            IO.File.Copy(ModelPathUtils.ConvertModelPathToUserVisiblePath(sourcePath), ModelPathUtils.ConvertModelPathToUserVisiblePath(targetPath), True)
        End Sub
        Public Shared Function RelinquishOwnership(document As Document, generalCategories As RelinquishOptions, options As TransactWithCentralOptions) As Object
            ' Does nothing and returns Nothing, where the Revit API relinquishes ownership and
            ' returns the items it released.
            Return Nothing
        End Function
    End Class

    Partial Public NotInheritable Class ModelPathUtils
        Public Shared ReadOnly Property CloudRegionUS As String = "US"
        Public Shared Function ConvertCloudGUIDsToCloudPath(region As String, projectGuid As Guid, modelGuid As Guid) As ModelPath
            Return ConvertUserVisiblePathToModelPath("cloud://" & region & "/" & projectGuid.ToString() & "/" & modelGuid.ToString())
        End Function
    End Class

    Public Enum ExportPaperFormat
        [Default] = 0
        ARCH_E1 = 1
        ANSI_A = 2
        ANSI_B = 3
        ANSI_C = 4
        ANSI_D = 5
        ANSI_E = 6
    End Enum
    Public Enum PDFExportQualityType
        DPI72 = 72
        DPI150 = 150
        DPI300 = 300
        DPI600 = 600
        DPI1200 = 1200
        DPI2400 = 2400
    End Enum
    Public Enum PaperPlacementType
        Center = 0
        LowerLeft = 1
        Margins = 2
    End Enum
    Public Enum PageOrientationType
        Portrait = 0
        Landscape = 1
        Auto = 2
    End Enum
    Public Enum RasterQualityType
        Low = 0
        Medium = 1
        High = 2
        Presentation = 3
    End Enum
    Public Enum ColorDepthType
        BlackLine = 0
        GrayScale = 1
        Color = 2
    End Enum
    Public Enum ZoomType
        FitToPage = 0
        Zoom = 1
    End Enum

End Namespace

Namespace Autodesk.Revit.Creation
    Partial Public Class Document
        ''' <summary>Joins two or more linear elements' connectors: recorded on the connectors, the fitting is a family instance at the join.</summary>
        Private Function NewFitting(name As String, ParamArray connectors() As Connector) As FamilyInstance
            For i = 1 To connectors.Length - 1
                connectors(0).ConnectTo(connectors(i))
            Next
            ' No routing preferences or geometry are consulted and the fitting is always in the
            ' duct fitting category, even for pipes; the Revit API picks a matching fitting family
            ' and throws when none fits.
            Dim fi As New FamilyInstance With {.mName = name, .mCategory = BuiltInCategory.OST_DuctFitting, .mLocation = New LocationPoint(connectors(0).Origin, 0)}
            Return DirectCast(mDoc.AddElement(fi), FamilyInstance)
        End Function
        Public Function NewElbowFitting(connector1 As Connector, connector2 As Connector) As FamilyInstance
            Return NewFitting("Elbow", connector1, connector2)
        End Function
        Public Function NewTeeFitting(connector1 As Connector, connector2 As Connector, connector3 As Connector) As FamilyInstance
            Return NewFitting("Tee", connector1, connector2, connector3)
        End Function
        Public Function NewCrossFitting(connector1 As Connector, connector2 As Connector, connector3 As Connector, connector4 As Connector) As FamilyInstance
            Return NewFitting("Cross", connector1, connector2, connector3, connector4)
        End Function
        Public Function NewTransitionFitting(connector1 As Connector, connector2 As Connector) As FamilyInstance
            Return NewFitting("Transition", connector1, connector2)
        End Function
        Friend Function NewModelCurve(geometryCurve As Curve, sketchPlane As SketchPlane) As ModelCurve
            Return DirectCast(mDoc.AddElement(New ModelCurve With {.mName = "Model Lines", .mCategory = BuiltInCategory.OST_Lines, .mLocation = New LocationCurve(geometryCurve)}), ModelCurve)
        End Function
        ''' <summary>At the point, in the view (view-based families).</summary>
        Public Function NewFamilyInstance(location As XYZ, symbol As FamilySymbol, specView As View) As FamilyInstance
            ' specView is ignored, so the instance does not belong to the view as a view-based
            ' instance does in the Revit API.
            Return NewFamilyInstance(location, symbol, Autodesk.Revit.DB.Structure.StructuralType.NonStructural)
        End Function
        ''' <summary>Along the line, in the view (line-based detail families).</summary>
        Public Function NewFamilyInstance(line As Line, symbol As FamilySymbol, specView As View) As FamilyInstance
            Return NewFamilyInstance(line, symbol, CType(Nothing, Level), Autodesk.Revit.DB.Structure.StructuralType.NonStructural)
        End Function
        ''' <summary>A room at the point on the level.</summary>
        Public Function NewRoom(level As Level, point As UV) As Autodesk.Revit.DB.Architecture.Room
            Dim r = NewRoom(CType(Nothing, Phase))
            r.mLevelId = level.Id
            r.mLocation = New LocationPoint(New XYZ(point.U, point.V, level.Elevation), 0)
            r.mLocation.Owner = r
            Return r
        End Function
    End Class
    Partial Public MustInherit Class ItemFactoryBase
        Public Function NewModelCurve(geometryCurve As Curve, sketchPlane As SketchPlane) As ModelCurve
            Return DirectCast(Me, Document).NewModelCurve(geometryCurve, sketchPlane)
        End Function
    End Class
End Namespace


Namespace Autodesk.Revit.DB.Mechanical
    ''' <summary>Placeholders are ducts and pipes of the placeholder categories.</summary>
    Partial Public Class Duct
        Public ReadOnly Property IsPlaceholder As Boolean
            Get
                Return mCategory = BuiltInCategory.OST_PlaceHolderDucts
            End Get
        End Property
    End Class
End Namespace

Namespace Autodesk.Revit.DB.Plumbing
    Partial Public Class Pipe
        Public ReadOnly Property IsPlaceholder As Boolean
            Get
                Return mCategory = BuiltInCategory.OST_PlaceHolderPipes
            End Get
        End Property
    End Class
End Namespace

Namespace Autodesk.Revit.DB.Electrical
    Partial Public Class PanelScheduleSheetInstance
        Public ReadOnly Property Origin As XYZ
            Get
                Dim lp = TryCast(mLocation, LocationPoint)
                Return If(lp Is Nothing, XYZ.Zero, lp.Point)
            End Get
        End Property
    End Class

    Partial Public Class ElectricalSystem
        ''' <summary>A new circuit of the elements (not yet on a panel).</summary>
        Public Shared Function Create(document As Document, elementIds As IList(Of ElementId), circuitType As ElectricalSystemType) As ElectricalSystem
            Dim es As New ElectricalSystem With {.mCategory = BuiltInCategory.OST_ElectricalCircuit, .mName = ""}
            es.mElementIds.AddRange(elementIds)
            Return DirectCast(document.AddElement(es), ElectricalSystem)
        End Function
        ''' <summary>Takes the circuit off its panel.</summary>
        Public Sub DisconnectPanel()
            mDoc.Touch(Me)
            mPanelId = ElementId.InvalidElementId
        End Sub
        Public ReadOnly Property IsEmpty As Boolean
            Get
                Return mElementIds.Count = 0
            End Get
        End Property
    End Class
    Public Enum CircuitSequence
        Numerical = 0
        OddThenEven = 1
        GroupedByPhase = 2
    End Enum
    Public Class ElectricalSetting
        Public Property CircuitSequence As CircuitSequence = CircuitSequence.Numerical
    End Class
    Public Class DistributionSysType
        Inherits ElementType
        Friend Sub New()
        End Sub
        Public ReadOnly Property VoltageLineToGround As VoltageType
    End Class
    Public Class VoltageType
        Inherits ElementType
        Friend Sub New()
        End Sub
        Public ReadOnly Property ActualValue As Double
    End Class
End Namespace
