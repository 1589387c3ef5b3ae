' Stand-in for the host API's sheets, dependent views, revisions, printing and image export, base points
' and worksets' table (Autodesk.Revit.DB), as Project Setup calls them. Model file: a View's template="true"
' makes it a view template, primary (an id) makes it a dependent of that view; ViewSheet placeholder="true"
' and revisions (ids, space-separated: its additional revisions); Revision sequence and description;
' ProjectLocation eastWest, northSouth, elevation and angle; BasePoint (category OST_ProjectBasePoint or
' OST_SharedBasePoint) keeps its values as BASEPOINT_* parameters.
Imports Autodesk.Revit.DB

Namespace Autodesk.Revit.DB

    Public Enum ViewDuplicateOption
        Duplicate = 0
        AsDependent = 1
        WithDetailing = 2
    End Enum

    Partial Public Class View
        Friend mIsTemplate As Boolean
        Friend mPrimaryViewId As ElementId = ElementId.InvalidElementId
        Friend mAnnotationsHidden As Boolean
        Friend mCropShape As IList(Of CurveLoop)
        ''' <summary>The annotation crop's offsets from the crop: bottom, top, left, right (feet on paper).</summary>
        Friend mAnnotationCropOffsets As Double() = {0.0208, 0.0208, 0.0208, 0.0208}
        ''' <summary>A view's name is not empty, and unique among the views of its type (templates apart).</summary>
        Public Overrides Property Name As String
            Get
                Return mName
            End Get
            Set(value As String)
                ' Only an empty name or a name already used by a view of the same type is refused
                ' in this stub; Revit also refuses view names holding characters it prohibits,
                ' such as braces, square brackets, colons or backslashes.
                If value = "" Then Throw New Autodesk.Revit.Exceptions.ArgumentException("The name can't be empty.")
                If TypeOf Me IsNot ViewSheet AndAlso mDoc.Elements.Values.OfType(Of View)().Any(Function(v) v IsNot Me AndAlso v.mViewType = mViewType AndAlso v.mIsTemplate = mIsTemplate AndAlso v.mName = value) Then Throw New Autodesk.Revit.Exceptions.ArgumentException("The name """ & value & """ is already in use.")
                MyBase.Name = value
            End Set
        End Property
        ''' <summary>A copy of the view (a dependent of it, or with its own detail elements copied too).</summary>
        Public Function Duplicate(duplicateOption As ViewDuplicateOption) As ElementId
            If mIsTemplate OrElse TypeOf Me Is ViewSheet Then Throw New Autodesk.Revit.Exceptions.InvalidOperationException("The view can't be duplicated.")
            Dim label = If(duplicateOption = ViewDuplicateOption.AsDependent, " - Dependent ", " Copy ")
            Dim n = 1
            While mDoc.Elements.Values.OfType(Of View)().Any(Function(e) e.mName = mName & label & n)
                n += 1
            End While
            Dim c = DirectCast(CopyInto(mDoc), View)
            c.mName = mName & label & n
            If duplicateOption = ViewDuplicateOption.AsDependent Then c.mPrimaryViewId = Id
            If duplicateOption = ViewDuplicateOption.WithDetailing Then
                For Each el In mDoc.Elements.Values.Where(Function(e) e.mOwnerViewId = Id AndAlso TypeOf e IsNot Viewport).ToList()
                    el.CopyInto(mDoc).mOwnerViewId = c.Id
                Next
            End If
            Return c.Id
        End Function
        Public Function GetPrimaryViewId() As ElementId
            Return mPrimaryViewId
        End Function
        Public Function GetDependentViewIds() As ICollection(Of ElementId)
            Return mDoc.Elements.Values.OfType(Of View)().Where(Function(v) v.mPrimaryViewId = Id).Select(Function(v) v.Id).ToList()
        End Function
        Public Function GetCropRegionShapeManager() As ViewCropRegionShapeManager
            Return New ViewCropRegionShapeManager(Me)
        End Function
        ''' <summary>Takes the template's scale, detail level, display style and discipline.</summary>
        Public Sub ApplyViewTemplateParameters(viewTemplate As View)
            ' Unlike Revit, whose ApplyViewTemplateParameters applies every parameter the template
            ' controls (visibility and graphic overrides among them), this stub copies only these
            ' four values.
            mDoc.Touch(Me)
            Scale = viewTemplate.Scale : DetailLevel = viewTemplate.DetailLevel : DisplayStyle = viewTemplate.DisplayStyle : Discipline = viewTemplate.Discipline
        End Sub
        Public Property AreAnnotationCategoriesHidden As Boolean
            Get
                Return mAnnotationsHidden
            End Get
            Set(value As Boolean)
                mDoc.Touch(Me)
                mAnnotationsHidden = value
            End Set
        End Property
        ''' <summary>Views that print: not templates, schedules' browsers or internal views.</summary>
        Public ReadOnly Property CanBePrinted As Boolean
            Get
                Return Not mIsTemplate AndAlso mViewType <> ViewType.Internal AndAlso mViewType <> ViewType.ProjectBrowser AndAlso mViewType <> ViewType.SystemBrowser AndAlso mViewType <> ViewType.Undefined
            End Get
        End Property
    End Class

    ''' <summary>A view's crop shape (Nothing until set: the rectangle of its crop box) and its annotation crop offsets.</summary>
    Public Class ViewCropRegionShapeManager
        Private ReadOnly mView As View
        Friend Sub New(view As View)
            mView = view
        End Sub
        Public ReadOnly Property ShapeSet As Boolean
            Get
                Return mView.mCropShape IsNot Nothing
            End Get
        End Property
        Public ReadOnly Property CanHaveAnnotationCrop As Boolean
            Get
                Return TypeOf mView Is ViewPlan OrElse TypeOf mView Is ViewSection
            End Get
        End Property
        Public Property BottomAnnotationCropOffset As Double
            Get
                Return mView.mAnnotationCropOffsets(0)
            End Get
            Set(value As Double)
                mView.Document.Touch(mView)
                mView.mAnnotationCropOffsets(0) = value
            End Set
        End Property
        Public Property TopAnnotationCropOffset As Double
            Get
                Return mView.mAnnotationCropOffsets(1)
            End Get
            Set(value As Double)
                mView.Document.Touch(mView)
                mView.mAnnotationCropOffsets(1) = value
            End Set
        End Property
        Public Property LeftAnnotationCropOffset As Double
            Get
                Return mView.mAnnotationCropOffsets(2)
            End Get
            Set(value As Double)
                mView.Document.Touch(mView)
                mView.mAnnotationCropOffsets(2) = value
            End Set
        End Property
        Public Property RightAnnotationCropOffset As Double
            Get
                Return mView.mAnnotationCropOffsets(3)
            End Get
            Set(value As Double)
                mView.Document.Touch(mView)
                mView.mAnnotationCropOffsets(3) = value
            End Set
        End Property
        Public Function GetCropShape() As IList(Of CurveLoop)
            If mView.mCropShape IsNot Nothing Then Return mView.mCropShape
            Dim b = mView.mCropBox
            Dim l As New CurveLoop
            If b IsNot Nothing Then
                For Each c In b.PlanOutline(0)
                    l.Append(c)
                Next
            End If
            Return New List(Of CurveLoop) From {l}
        End Function
        ''' <summary>Sets the shape; the crop box becomes the shape's extent.</summary>
        Public Sub SetCropShape(boundary As CurveLoop)
            ' This stub accepts any loop and rebuilds the crop box from the curve end points
            ' without checking them. Revit throws for a boundary that is not a valid crop shape,
            ' such as an open or self-intersecting loop, and IsCropRegionShapeValid reports this
            ' in advance.
            mView.Document.Touch(mView)
            mView.mCropShape = New List(Of CurveLoop) From {boundary}
            Dim pts = boundary.SelectMany(Function(c) {c.GetEndPoint(0), c.GetEndPoint(1)}).ToList()
            mView.mCropBox = New BoundingBoxXYZ With {.Min = New XYZ(pts.Min(Function(p) p.X), pts.Min(Function(p) p.Y), 0), .Max = New XYZ(pts.Max(Function(p) p.X), pts.Max(Function(p) p.Y), 0)}
            mView.CropBoxActive = True
        End Sub
    End Class

    Partial Public Class CurveLoop
        Public Sub Transform(transform As Transform)
            For i = 0 To mCurves.Count - 1
                mCurves(i) = mCurves(i).CreateTransformed(transform)
            Next
        End Sub
    End Class

    Partial Public Class ViewPlan
        ''' <summary>A new plan of the plan view type on the level, named after the level (with a number when taken), with no scope box and no title on sheet.</summary>
        Public Shared Function Create(document As Document, viewFamilyTypeId As ElementId, levelId As ElementId) As ViewPlan
            Dim t = TryCast(document.GetElement(viewFamilyTypeId), ViewFamilyType)
            Dim level = TryCast(document.GetElement(levelId), Level)
            If t Is Nothing OrElse level Is Nothing Then Throw New Autodesk.Revit.Exceptions.ArgumentException("The view type or level is not valid.")
            Dim kind = If(t.ViewFamily = ViewFamily.CeilingPlan, ViewType.CeilingPlan, If(t.ViewFamily = ViewFamily.AreaPlan, ViewType.AreaPlan, If(t.ViewFamily = ViewFamily.StructuralPlan, ViewType.EngineeringPlan, ViewType.FloorPlan)))
            If t.ViewFamily <> ViewFamily.FloorPlan AndAlso kind = ViewType.FloorPlan Then Throw New Autodesk.Revit.Exceptions.ArgumentException("The id is not a plan view type's.")
            Dim name = level.mName
            Dim n = 1
            While document.Elements.Values.OfType(Of View)().Any(Function(e) e.mName = name)
                n += 1
                name = level.mName & "(" & n & ")"
            End While
            Dim v = DirectCast(document.AddElement(New ViewPlan With {.mViewType = kind, .mTypeId = viewFamilyTypeId, .mLevelId = levelId, .mCategory = BuiltInCategory.OST_Views, .mName = name}), ViewPlan)
            v.AddParameter("Scope Box", BuiltInParameter.VIEWER_VOLUME_OF_INTEREST_CROP, StorageType.ElementId, ElementId.InvalidElementId, False)
            v.AddParameter("Title on Sheet", BuiltInParameter.VIEW_DESCRIPTION, StorageType.String, "", False)
            Return v
        End Function
    End Class

    Partial Public Class ViewSheet
        Friend mPlaceholder As Boolean
        Friend mAdditionalRevisions As New List(Of ElementId)
        ''' <summary>A new sheet with an instance of the title block type on it, numbered after the last sheet.</summary>
        Public Shared Function Create(document As Document, titleBlockTypeId As ElementId) As ViewSheet
            ' This stub accepts the id of any FamilySymbol. Revit throws unless the id is
            ' InvalidElementId or the id of a title block type.
            If titleBlockTypeId <> ElementId.InvalidElementId AndAlso TypeOf document.GetElement(titleBlockTypeId) IsNot FamilySymbol Then Throw New Autodesk.Revit.Exceptions.ArgumentException("The id is not a title block type's.")
            Dim s = NewSheet(document, False)
            If titleBlockTypeId <> ElementId.InvalidElementId Then s.AddTitleBlock(titleBlockTypeId)
            Return s
        End Function
        Public Shared Function CreatePlaceholder(document As Document) As ViewSheet
            Return NewSheet(document, True)
        End Function
        Private Shared Function NewSheet(document As Document, placeholder As Boolean) As ViewSheet
            Dim n = document.Elements.Values.OfType(Of ViewSheet)().Count() + 1
            While document.Elements.Values.OfType(Of ViewSheet)().Any(Function(e) e.SheetNumber = CStr(n))
                n += 1
            End While
            Dim s = DirectCast(document.AddElement(New ViewSheet With {.mCategory = BuiltInCategory.OST_Sheets, .mName = "Unnamed", .mPlaceholder = placeholder}), ViewSheet)
            s.AddParameter("Sheet Number", BuiltInParameter.SHEET_NUMBER, StorageType.String, CStr(n), False)
            s.AddParameter("Appears In Sheet List", BuiltInParameter.SHEET_SCHEDULED, StorageType.Integer, 1, False)
            Return s
        End Function
        Private Sub AddTitleBlock(typeId As ElementId)
            mDoc.AddElement(New FamilyInstance With {.mTypeId = typeId, .mCategory = BuiltInCategory.OST_TitleBlocks, .mName = mDoc.GetElement(typeId).mName, .mOwnerViewId = Id})
        End Sub
        ''' <summary>A sheet the model lists but that has no drawing (no title block, no views).</summary>
        Public ReadOnly Property IsPlaceholder As Boolean
            Get
                Return mPlaceholder
            End Get
        End Property
        Public Sub ConvertToRealSheet(titleBlockTypeId As ElementId)
            If Not mPlaceholder Then Throw New Autodesk.Revit.Exceptions.InvalidOperationException("The sheet is not a placeholder.")
            mDoc.Touch(Me)
            mPlaceholder = False
            If titleBlockTypeId IsNot Nothing AndAlso titleBlockTypeId <> ElementId.InvalidElementId Then AddTitleBlock(titleBlockTypeId)
        End Sub
        ''' <summary>
        ''' This is always InvalidElementId in this stub, whereas in Revit an assembly's sheet
        ''' returns the assembly instance's id.
        ''' </summary>
        Public ReadOnly Property AssociatedAssemblyInstanceId As ElementId = ElementId.InvalidElementId
        Public Function GetAdditionalRevisionIds() As IList(Of ElementId)
            Return New List(Of ElementId)(mAdditionalRevisions)
        End Function
        Public Sub SetAdditionalRevisionIds(projectRevisionIds As ICollection(Of ElementId))
            If projectRevisionIds.Any(Function(i) TypeOf mDoc.GetElement(i) IsNot Revision) Then Throw New Autodesk.Revit.Exceptions.ArgumentException("An id is not a revision's.")
            mDoc.Touch(Me)
            mAdditionalRevisions = projectRevisionIds.Distinct().ToList()
        End Sub
        ''' <summary>The sheet's revisions in sequence (its additional ones: clouds carry none here).</summary>
        Public Function GetAllRevisionIds() As IList(Of ElementId)
            Return mAdditionalRevisions.Select(Function(i) TryCast(mDoc.GetElement(i), Revision)).Where(Function(r) r IsNot Nothing).OrderBy(Function(r) r.SequenceNumber).Select(Function(r) r.Id).ToList()
        End Function
        Friend Overrides Sub ReadXml(x As Xml.Linq.XElement)
            MyBase.ReadXml(x)
            mPlaceholder = ModelFile.IsTrue(x.Attribute("placeholder"))
            mAdditionalRevisions = ModelFile.ParseIds(CStr(x.Attribute("revisions")))
        End Sub
        Friend Overrides Sub WriteXml(x As Xml.Linq.XElement)
            MyBase.WriteXml(x)
            If mPlaceholder Then x.SetAttributeValue("placeholder", "true")
            If mAdditionalRevisions.Count > 0 Then x.SetAttributeValue("revisions", ModelFile.FormatIds(mAdditionalRevisions))
        End Sub
    End Class

    Partial Public Class Viewport
        ''' <summary>The title's offset from the viewport's box corner, and its line length.</summary>
        Public Property LabelOffset As XYZ = XYZ.Zero
        Public Property LabelLineLength As Double = 0.25
    End Class

    Public Enum RevisionNumbering
        PerSheet = 0
        PerProject = 1
    End Enum

    ''' <summary>A revision of the project: its sequence number (its order) and description.</summary>
    Public Class Revision
        Inherits Element
        Friend Sub New()
        End Sub
        Public Property SequenceNumber As Integer
        Public Property Description As String = ""
        Public Shared Function GetAllRevisionIds(document As Document) As IList(Of ElementId)
            Return document.Elements.Values.OfType(Of Revision)().OrderBy(Function(r) r.SequenceNumber).Select(Function(r) r.Id).ToList()
        End Function
        Friend Overrides Sub ReadXml(x As Xml.Linq.XElement)
            SequenceNumber = CInt(ModelFile.ParseDouble(CStr(x.Attribute("sequence"))))
            Description = If(CStr(x.Attribute("description")), "")
        End Sub
        Friend Overrides Sub WriteXml(x As Xml.Linq.XElement)
            x.SetAttributeValue("sequence", SequenceNumber)
            x.SetAttributeValue("description", Description)
        End Sub
    End Class

    Public Class RevisionSettings
        Inherits Element
        Friend Sub New()
        End Sub
        Public Property RevisionNumbering As RevisionNumbering = RevisionNumbering.PerProject
        Public Shared Function GetRevisionSettings(document As Document) As RevisionSettings
            Return If(document.Elements.Values.OfType(Of RevisionSettings)().FirstOrDefault(), New RevisionSettings With {.mDoc = document})
        End Function
    End Class

    ''' <summary>The project base point or the survey point; its values are its BASEPOINT_* parameters.</summary>
    Public Class BasePoint
        Inherits Element
        Friend Sub New()
        End Sub
        Public ReadOnly Property SharedPosition As XYZ
            Get
                Dim v = Function(bip As BuiltInParameter) If(Parameter(bip) Is Nothing, 0, Parameter(bip).AsDouble())
                Return New XYZ(v(BuiltInParameter.BASEPOINT_EASTWEST_PARAM), v(BuiltInParameter.BASEPOINT_NORTHSOUTH_PARAM), v(BuiltInParameter.BASEPOINT_ELEVATION_PARAM))
            End Get
        End Property
    End Class

    Public Class ProjectPosition
        Public Sub New(eastWest As Double, northSouth As Double, elevation As Double, angle As Double)
            Me.EastWest = eastWest : Me.NorthSouth = northSouth : Me.Elevation = elevation : Me.Angle = angle
        End Sub
        Public Property EastWest As Double
        Public Property NorthSouth As Double
        Public Property Elevation As Double
        Public Property Angle As Double
    End Class

    Partial Public Class ProjectLocation
        Friend mPosition As New ProjectPosition(0, 0, 0, 0)
        ''' <summary>The shared position of the model's origin (the same at every point here).</summary>
        Public Function GetProjectPosition(point As XYZ) As ProjectPosition
            Return New ProjectPosition(mPosition.EastWest, mPosition.NorthSouth, mPosition.Elevation, mPosition.Angle)
        End Function
        Friend Overrides Sub ReadXml(x As Xml.Linq.XElement)
            mPosition = New ProjectPosition(ModelFile.ParseDouble(CStr(x.Attribute("eastWest"))), ModelFile.ParseDouble(CStr(x.Attribute("northSouth"))), ModelFile.ParseDouble(CStr(x.Attribute("elevation"))), ModelFile.ParseDouble(CStr(x.Attribute("angle"))))
        End Sub
        Friend Overrides Sub WriteXml(x As Xml.Linq.XElement)
            x.SetAttributeValue("eastWest", ModelFile.FormatDouble(mPosition.EastWest))
            x.SetAttributeValue("northSouth", ModelFile.FormatDouble(mPosition.NorthSouth))
            x.SetAttributeValue("elevation", ModelFile.FormatDouble(mPosition.Elevation))
            x.SetAttributeValue("angle", ModelFile.FormatDouble(mPosition.Angle))
        End Sub
    End Class

    ''' <summary>Views (sheets) by insertion.</summary>
    Public Class ViewSet
        Implements IEnumerable
        Friend ReadOnly mViews As New List(Of View)
        Public Function Insert(item As View) As Boolean
            If mViews.Contains(item) Then Return False
            mViews.Add(item)
            Return True
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mViews.GetEnumerator()
        End Function
    End Class

    Public Enum PrintRange
        Current = 0
        Visible = 1
        [Select] = 2
    End Enum

    ''' <summary>A saved set of views to print (an element of the model, named).</summary>
    Public Class ViewSheetSet
        Inherits Element
        Friend Sub New()
        End Sub
        Public Property Views As New ViewSet
    End Class

    Public Class ViewSheetSetting
        Private ReadOnly mDoc As Document
        Friend Sub New(doc As Document)
            mDoc = doc
        End Sub
        Public ReadOnly Property CurrentViewSheetSet As New ViewSheetSet
        ''' <summary>Saves the current set under the name (a new ViewSheetSet element; the name must be new).</summary>
        Public Function SaveAs(newName As String) As Boolean
            If mDoc.Elements.Values.OfType(Of ViewSheetSet)().Any(Function(e) e.mName = newName) Then Throw New Autodesk.Revit.Exceptions.InvalidOperationException("The name is already in use.")
            Dim s = New ViewSheetSet With {.mName = newName}
            s.Views.mViews.AddRange(CurrentViewSheetSet.Views.mViews)
            mDoc.AddElement(s)
            Return True
        End Function
    End Class

    Public Class PrintManager
        Friend Sub New(doc As Document)
            ViewSheetSetting = New ViewSheetSetting(doc)
        End Sub
        Public Property PrintRange As PrintRange = PrintRange.Current
        Public ReadOnly Property ViewSheetSetting As ViewSheetSetting
    End Class

    Public Enum ImageFileType
        BMP = 0
        JPEGLossless = 1
        JPEGMedium = 2
        JPEGSmallest = 3
        PNG = 4
        TARGA = 5
        TIFF = 6
    End Enum
    Public Enum ZoomFitType
        FitToPage = 0
        Zoom = 1
    End Enum
    Public Enum FitDirectionType
        Horizontal = 0
        Vertical = 1
    End Enum
    Public Enum ExportRange
        CurrentView = 0
        VisibleRegionOfCurrentView = 1
        SetOfViews = 2
    End Enum
    Public Enum ImageResolution
        DPI_72 = 0
        DPI_150 = 1
        DPI_300 = 2
        DPI_600 = 3
    End Enum

    Public Class ImageExportOptions
        Public Property ShadowViewsFileType As ImageFileType
        Public Property HLRandWFViewsFileType As ImageFileType
        Public Property ZoomType As ZoomFitType
        Public Property FitDirection As FitDirectionType
        Public Property ExportRange As ExportRange
        Public Property ShouldCreateWebSite As Boolean
        Public Property ImageResolution As ImageResolution
        Public Property PixelSize As Integer = 512
        Public Property FilePath As String = ""
        Friend mViewIds As New List(Of ElementId)
        Public Sub SetViewsAndSheets(viewsToExport As IList(Of ElementId))
            mViewIds = New List(Of ElementId)(viewsToExport)
        End Sub
    End Class

    Partial Public Class Document
        ''' <summary>The GUID of the central model (a model's own, kept while it is open).</summary>
        Public ReadOnly Property WorksharingCentralGUID As Guid
            Get
                If mCentralGuid = Guid.Empty Then mCentralGuid = Guid.NewGuid()
                Return mCentralGuid
            End Get
        End Property
        Friend mCentralGuid As Guid
        Public ReadOnly Property PrintManager As PrintManager
            Get
                ' Each read builds a new PrintManager, so its ViewSheetSetting and
                ' CurrentViewSheetSet are new as well. A PrintRange or view set given through one
                ' read is lost on the next, unlike Revit, which keeps the document's print
                ' settings for the session. Hold the returned object in a variable while you
                ' configure and save a set.
                Return New PrintManager(Me)
            End Get
        End Property
        ''' <summary>Writes one blank PNG per view, named "FilePath - ViewType - view name.png".</summary>
        Public Sub ExportImage(options As ImageExportOptions)
            ' Only the view list, FilePath and PixelSize are read. ExportRange, the file types,
            ' the resolution and the fit settings are ignored, and the height is three quarters of
            ' the width (PixelSize 512 gives 512 by 384). Revit renders the views in the chosen
            ' format and honours ExportRange, exporting just the active view for CurrentView.
            For Each i In options.mViewIds
                Dim v = TryCast(GetElement(i), View)
                If v Is Nothing Then Continue For
                Using bmp As New System.Drawing.Bitmap(options.PixelSize, CInt(options.PixelSize * 3 / 4))
                    bmp.Save(options.FilePath & " - " & v.ViewType.ToString() & " - " & v.Name.Replace("*", "-").Replace(".", "-") & ".png", System.Drawing.Imaging.ImageFormat.Png)
                End Using
            Next
        End Sub
    End Class

    Partial Public Class Workset
        ''' <summary>A new user workset of the model.</summary>
        Public Shared Function Create(document As Document, name As String) As Workset
            ' Only modifiability and name uniqueness are checked in this stub. Revit throws when
            ' the document is not workshared. The new id is one above the highest existing workset
            ' id, so with worksets 1 to 4 it is 5.
            document.CheckModifiable()
            If Not WorksetTable.IsWorksetNameUnique(document, name) Then Throw New Autodesk.Revit.Exceptions.ArgumentException("The name is already in use.")
            Dim w As New Workset(document.Worksets.Max(Function(x) x.Id.IntegerValue) + 1, name, WorksetKind.UserWorkset)
            document.Worksets.Add(w)
            Return w
        End Function
    End Class

    Public NotInheritable Class WorksetTable
        Private Sub New()
        End Sub
        Public Shared Function IsWorksetNameUnique(document As Document, name As String) As Boolean
            Return Not document.Worksets.Any(Function(w) w.Name = name)
        End Function
        Public Shared Sub RenameWorkset(document As Document, worksetId As WorksetId, name As String)
            document.CheckModifiable()
            If Not IsWorksetNameUnique(document, name) Then Throw New Autodesk.Revit.Exceptions.ArgumentException("The name is already in use.")
            document.Worksets.First(Function(w) w.Id.Equals(worksetId)).Name = name
        End Sub
    End Class

    ''' <summary>Whether each workset is shown in new views by default (kept by the document).</summary>
    Public Class WorksetDefaultVisibilitySettings
        Private ReadOnly mDoc As Document
        Private Sub New(doc As Document)
            mDoc = doc
        End Sub
        Public Shared Function GetWorksetDefaultVisibilitySettings(document As Document) As WorksetDefaultVisibilitySettings
            Return New WorksetDefaultVisibilitySettings(document)
        End Function
        Public Sub SetWorksetVisibility(worksetId As WorksetId, visible As Boolean)
            mDoc.CheckModifiable()
            If visible Then mDoc.HiddenWorksets.Remove(worksetId.IntegerValue) Else mDoc.HiddenWorksets.Add(worksetId.IntegerValue)
        End Sub
    End Class

    Partial Public Class Document
        Friend ReadOnly HiddenWorksets As New HashSet(Of Integer)
    End Class

    Partial Public Class SpatialElement
        ''' <summary>The level its top is measured from (Nothing: its own level), and the offsets of its base and top.</summary>
        Public Property UpperLimit As Level
        Public Property BaseOffset As Double
        Public Property LimitOffset As Double = 10
    End Class

End Namespace

Namespace Autodesk.Revit.DB.Mechanical

    Public Enum OccupancyUnit
        People = 0
        AreaperPerson = 1
    End Enum

    Public Enum BaseLoadOn
        kActualValue = 0
        kDefaultValue = 1
    End Enum

    ''' <summary>The space's engineering values (kept as given).</summary>
    Partial Public Class Space
        Public Property CeilingReflectance As Double
        Public Property ConditionType As Integer
        Public Property DesignCoolingLoad As Double
        Public Property DesignExhaustAirflow As Double
        Public Property DesignHVACLoadperArea As Double
        Public Property DesignOtherLoadperArea As Double
        Public Property DesignReturnAirflow As Double
        Public Property DesignSupplyAirflow As Double
        Public Property FloorReflectance As Double
        Public Property LightingCalculationWorkplane As Double
        Public Property ReturnAirflow As Integer
        Public Property SpaceType As Integer
        Public Property WallReflectance As Double
        Public Property LightingLoadUnit As BaseLoadOn
        Public Property OccupancyUnit As OccupancyUnit
        Public Property AreaperPerson As Double
        Public Property NumberofPeople As Double
        Public Property PowerLoadUnit As BaseLoadOn
        Public Property DesignPowerLoad As Double
        Public Property BaseHeatLoadOn As BaseLoadOn
        Public Property LatentHeatGainperPerson As Double
        Public Property SensibleHeatGainperPerson As Double
    End Class

End Namespace

Namespace Autodesk.Revit.Creation

    Partial Public Class Document
        Public Function NewSpace(level As Level, phase As Phase, point As UV) As Autodesk.Revit.DB.Mechanical.Space
            ' The phase is ignored in this stub and the space is placed only by level and point,
            ' while Revit places the new space in the given phase.
            Return NewSpace(level, point)
        End Function
        ''' <summary>Spaces on the level in every room of the level that holds none yet.</summary>
        Public Function NewSpaces2(level As Level, phase As Phase, view As View) As ICollection(Of ElementId)
            ' Unlike Revit, which makes spaces in every enclosed region of the level in the phase
            ' and tags them when given a plan view, this stub makes spaces only at the centres of
            ' the level's rooms' boxes. It ignores both the phase and the view, and it adds no
            ' tags. A room whose box centre already lies in a space is skipped, and a new space
            ' without a box gets a copy of the room's box.
            Dim made As New List(Of ElementId)
            For Each r In mDoc.Elements.Values.OfType(Of Autodesk.Revit.DB.Architecture.Room)().Where(Function(e) e.mLevelId = level.Id AndAlso e.mBox IsNot Nothing).ToList()
                Dim c = (r.mBox.Min + r.mBox.Max) / 2
                If mDoc.GetSpaceAtPoint(c) IsNot Nothing Then Continue For
                Dim s = NewSpace(level, New UV(c.X, c.Y))
                If s.mBox Is Nothing Then s.mBox = r.mBox.Copy()
                made.Add(s.Id)
            Next
            Return made
        End Function
        ''' <summary>A room on the phase that is placed nowhere (no level, no extent).</summary>
        Public Function NewRoom(phase As Phase) As Autodesk.Revit.DB.Architecture.Room
            Dim r As New Autodesk.Revit.DB.Architecture.Room With {.mName = "Room", .mCategory = BuiltInCategory.OST_Rooms}
            mDoc.AddElement(r)
            r.AddParameter("Number", BuiltInParameter.ROOM_NUMBER, StorageType.String, CStr(mDoc.Elements.Values.OfType(Of Autodesk.Revit.DB.Architecture.Room)().Count()), False)
            If phase IsNot Nothing Then r.AddParameter("Phase", BuiltInParameter.ROOM_PHASE, StorageType.ElementId, phase.Id, False)
            Return r
        End Function
    End Class

End Namespace

Namespace Autodesk.Revit.UI

    Public Enum PostableCommand
        ScopeBox = 1
    End Enum

    Public Class RevitCommandId
        Private Sub New()
        End Sub
        Public ReadOnly Property Name As String
        Public Shared Function LookupPostableCommandId(postableCommand As PostableCommand) As RevitCommandId
            Return New RevitCommandId With {._Name = postableCommand.ToString()}
        End Function
    End Class

    Partial Public Class UIApplication
        ''' <summary>Commands posted to run once the add-in's command returns (the host lists them).</summary>
        Friend Shared ReadOnly PostedCommands As New List(Of String)
        Public Sub PostCommand(commandId As RevitCommandId)
            PostedCommands.Add(commandId.Name)
        End Sub
    End Class

End Namespace
