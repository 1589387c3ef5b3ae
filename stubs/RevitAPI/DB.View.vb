' Stand-in for the host API's views (Autodesk.Revit.DB): View and the view classes the model holds.
Namespace Autodesk.Revit.DB

    Public Enum ViewType
        Undefined = 0
        FloorPlan = 1
        CeilingPlan = 2
        Elevation = 3
        ThreeD = 4
        Schedule = 5
        DrawingSheet = 6
        Section = 7
        DraftingView = 8
        EngineeringPlan = 9
        AreaPlan = 10
        Legend = 11
        Detail = 12
        ColumnSchedule = 13
        PanelSchedule = 14
        CostReport = 15
        LoadsReport = 16
        PresureLossReport = 17
        Report = 18
        Internal = 19
        ProjectBrowser = 20
        SystemBrowser = 21
        Rendering = 22
        Walkthrough = 23
    End Enum

    Public Enum ViewFamily
        Invalid = 0
        ThreeDimensional = 1
        Walkthrough = 2
        ImageView = 3
        Schedule = 4
        CostReport = 5
        Elevation = 6
        Section = 7
        Detail = 8
        FloorPlan = 9
        CeilingPlan = 10
        AreaPlan = 11
        StructuralPlan = 12
        Drafting = 13
        Legend = 14
        Sheet = 15
    End Enum

    Public Enum DisplayStyle
        Undefined = 0
        Wireframe = 1
        HLR = 2
        Shading = 3
        ShadingWithEdges = 4
        Rendering = 5
        Realistic = 6
        FlatColors = 7
        RealisticWithEdges = 8
    End Enum

    Public Enum ViewDiscipline
        Architectural = 1
        Structural = 2
        Mechanical = 4
        Electrical = 8
        Plumbing = 16
        Coordination = 4095
    End Enum

    Public Enum WorksetVisibility
        Visible = 0
        Hidden = 1
        UseGlobalSetting = 2
    End Enum

    Public Enum PlanViewPlane
        Undefined = -1
        TopClipPlane = 0
        CutPlane = 1
        BottomClipPlane = 2
        UnderlayBottom = 3
        ViewDepthPlane = 4
    End Enum

    ''' <summary>A plan's view range: the offset of each plane, all on the plan's level.</summary>
    Public Class PlanViewRange
        Friend ReadOnly Offsets As New Dictionary(Of PlanViewPlane, Double)
        Friend mLevelId As ElementId
        Friend Sub New(levelId As ElementId)
            mLevelId = levelId
            Offsets(PlanViewPlane.TopClipPlane) = 7.5
            Offsets(PlanViewPlane.CutPlane) = 4
            Offsets(PlanViewPlane.BottomClipPlane) = 0
            Offsets(PlanViewPlane.ViewDepthPlane) = 0
        End Sub
        ''' <summary>
        ''' This stub gives the plan's level for every plane, whatever plane is asked for, whereas
        ''' in Revit each plane of the view range keeps its own level.
        ''' </summary>
        Public Function GetLevelId(plane As PlanViewPlane) As ElementId
            Return mLevelId
        End Function
        Public Function GetOffset(plane As PlanViewPlane) As Double
            Dim d As Double
            Offsets.TryGetValue(plane, d)
            Return d
        End Function
    End Class

    ''' <summary>A view type (family and name); new 3D, plan and drafting views are made from one.</summary>
    Public Class ViewFamilyType
        Inherits ElementType
        Friend mViewFamily As ViewFamily
        Friend Sub New()
        End Sub
        Public ReadOnly Property ViewFamily As ViewFamily
            Get
                Return mViewFamily
            End Get
        End Property
        Friend Overrides Sub ReadXml(x As Xml.Linq.XElement)
            MyBase.ReadXml(x)
            Dim t = CStr(x.Attribute("viewFamily"))
            If t IsNot Nothing Then mViewFamily = CType([Enum].Parse(GetType(ViewFamily), t), ViewFamily)
        End Sub
        Friend Overrides Sub WriteXml(x As Xml.Linq.XElement)
            MyBase.WriteXml(x)
            x.SetAttributeValue("viewFamily", mViewFamily.ToString())
        End Sub
    End Class

    Public Class View
        Inherits Element
        Friend mViewType As ViewType
        Friend Sub New()
        End Sub
        Public ReadOnly Property ViewType As ViewType
            Get
                Return mViewType
            End Get
        End Property
        Public ReadOnly Property IsTemplate As Boolean
            Get
                Return mIsTemplate
            End Get
        End Property
        Friend mHidden As New HashSet(Of ElementId)
        Friend mWorksetVisibility As New Dictionary(Of Integer, WorksetVisibility)
        Friend mCropBox As BoundingBoxXYZ
        Friend mSketchPlaneId As ElementId = ElementId.InvalidElementId
        Public Property RightDirection As XYZ = XYZ.BasisX
        Public Property UpDirection As XYZ = XYZ.BasisY
        Public Property ViewDirection As XYZ = XYZ.BasisZ
        Public Property Origin As XYZ = XYZ.Zero
        Public Property Scale As Integer = 96
        Public Property CropBoxActive As Boolean
        Public Property DisplayStyle As DisplayStyle = DisplayStyle.HLR
        Public Property DetailLevel As ViewDetailLevel = ViewDetailLevel.Medium
        Public Property Discipline As ViewDiscipline = ViewDiscipline.Coordination
        Public Property ViewTemplateId As ElementId = ElementId.InvalidElementId
        ''' <summary>The crop box (the view's extent; Nothing until set).</summary>
        Public Property CropBox As BoundingBoxXYZ
            Get
                Return If(mCropBox Is Nothing, Nothing, mCropBox.Copy())
            End Get
            Set(value As BoundingBoxXYZ)
                mDoc.Touch(Me)
                mCropBox = value.Copy()
            End Set
        End Property
        Public Property SketchPlane As SketchPlane
            Get
                Return TryCast(mDoc.GetElement(mSketchPlaneId), SketchPlane)
            End Get
            Set(value As SketchPlane)
                mDoc.Touch(Me)
                mSketchPlaneId = If(value Is Nothing, ElementId.InvalidElementId, value.Id)
            End Set
        End Property
        ''' <summary>
        ''' The body is empty in this stub, whereas in Revit this shows the active work plane in the
        ''' view.
        ''' </summary>
        Public Sub ShowActiveWorkPlane()
        End Sub
        Public Sub SetCategoryHidden(categoryId As ElementId, hide As Boolean)
            mDoc.Touch(Me)
            mHidden = New HashSet(Of ElementId)(mHidden) ' a new set, so a roll-back keeps the old one
            If hide Then mHidden.Add(categoryId) Else mHidden.Remove(categoryId)
        End Sub
        Public Function GetCategoryHidden(categoryId As ElementId) As Boolean
            Return mHidden.Contains(categoryId)
        End Function
        Public Sub SetWorksetVisibility(worksetId As WorksetId, visible As WorksetVisibility)
            mDoc.Touch(Me)
            mWorksetVisibility = New Dictionary(Of Integer, WorksetVisibility)(mWorksetVisibility) ' kept apart for a roll-back
            mWorksetVisibility(worksetId.IntegerValue) = visible
        End Sub
        Public Function GetWorksetVisibility(worksetId As WorksetId) As WorksetVisibility
            Dim v As WorksetVisibility = WorksetVisibility.UseGlobalSetting
            mWorksetVisibility.TryGetValue(worksetId.IntegerValue, v)
            Return v
        End Function
        ''' <summary>The level a plan view is made on (Nothing for other views).</summary>
        Public ReadOnly Property GenLevel As Level
            Get
                Return TryCast(mDoc.GetElement(mLevelId), Level)
            End Get
        End Property
        Friend Overrides Sub ReadXml(x As Xml.Linq.XElement)
            Dim t = CStr(x.Attribute("viewType"))
            If t IsNot Nothing Then mViewType = CType([Enum].Parse(GetType(ViewType), t), ViewType)
            mIsTemplate = ModelFile.IsTrue(x.Attribute("template"))
            mPrimaryViewId = ModelFile.ParseId(CStr(x.Attribute("primary")))
            If x.Attribute("scale") IsNot Nothing Then Scale = Integer.Parse(x.Attribute("scale").Value, Globalization.CultureInfo.InvariantCulture)
            ViewTemplateId = ModelFile.ParseId(CStr(x.Attribute("viewTemplate")))
        End Sub
        Friend Overrides Sub WriteXml(x As Xml.Linq.XElement)
            x.SetAttributeValue("viewType", mViewType.ToString())
            If mIsTemplate Then x.SetAttributeValue("template", "true")
            If mPrimaryViewId <> ElementId.InvalidElementId Then x.SetAttributeValue("primary", mPrimaryViewId.ToString())
            x.SetAttributeValue("scale", Scale)
            If ViewTemplateId <> ElementId.InvalidElementId Then x.SetAttributeValue("viewTemplate", ViewTemplateId.ToString())
        End Sub
    End Class

    Public Class ViewPlan
        Inherits View
        Friend mViewRange As PlanViewRange
        Friend Sub New()
            mViewType = ViewType.FloorPlan
        End Sub
        Public Function GetViewRange() As PlanViewRange
            If mViewRange Is Nothing Then mViewRange = New PlanViewRange(mLevelId)
            Return mViewRange
        End Function
    End Class

    Public Class View3D
        Inherits View
        Friend mSectionBox As BoundingBoxXYZ
        Friend Sub New()
            mViewType = ViewType.ThreeD
        End Sub
        ''' <summary>A new isometric 3D view of the given view type, named "{3D}" (with a number when taken).</summary>
        Public Shared Function CreateIsometric(document As Document, viewFamilyTypeId As ElementId) As View3D
            If TypeOf document.GetElement(viewFamilyTypeId) IsNot ViewFamilyType Then Throw New Autodesk.Revit.Exceptions.ArgumentException("The id is not a view type's.")
            Dim v As New View3D With {.mTypeId = viewFamilyTypeId, .mCategory = BuiltInCategory.OST_Views, .ViewDirection = New XYZ(-1, 1, -1).Normalize()}
            Dim name = "{3D}"
            Dim n = 1
            While document.Elements.Values.OfType(Of View)().Any(Function(e) e.mName = name)
                n += 1
                name = "{3D} " & n
            End While
            v.mName = name
            document.AddElement(v)
            Return v
        End Function
        Public Sub SetSectionBox(boundingBox As BoundingBoxXYZ)
            mDoc.Touch(Me)
            mSectionBox = boundingBox.Copy()
        End Sub
        Public Function GetSectionBox() As BoundingBoxXYZ
            Return If(mSectionBox Is Nothing, New BoundingBoxXYZ With {.Enabled = False}, mSectionBox.Copy())
        End Function
        Friend Overrides Sub ReadXml(x As Xml.Linq.XElement)
            MyBase.ReadXml(x)
            Dim mn = CStr(x.Attribute("sectionBoxMin")), mx = CStr(x.Attribute("sectionBoxMax"))
            If mn IsNot Nothing AndAlso mx IsNot Nothing Then mSectionBox = New BoundingBoxXYZ With {.Min = ModelFile.ParsePoint(mn), .Max = ModelFile.ParsePoint(mx)}
        End Sub
        Friend Overrides Sub WriteXml(x As Xml.Linq.XElement)
            MyBase.WriteXml(x)
            If mSectionBox IsNot Nothing Then
                x.SetAttributeValue("sectionBoxMin", ModelFile.FormatPoint(mSectionBox.Transform.OfPoint(mSectionBox.Min)))
                x.SetAttributeValue("sectionBoxMax", ModelFile.FormatPoint(mSectionBox.Transform.OfPoint(mSectionBox.Max)))
            End If
        End Sub
    End Class

    Public Class ViewSection
        Inherits View
        Friend Sub New()
            mViewType = ViewType.Section
        End Sub
    End Class

    Public Class ViewDrafting
        Inherits View
        Friend Sub New()
            mViewType = ViewType.DraftingView
        End Sub
    End Class

    Public Class ViewSheet
        Inherits View
        Friend Sub New()
            mViewType = ViewType.DrawingSheet
        End Sub
        Public Property SheetNumber As String
            Get
                Return TextOf(Parameter(BuiltInParameter.SHEET_NUMBER))
            End Get
            Set(value As String)
                If String.IsNullOrEmpty(value) OrElse mDoc.Elements.Values.OfType(Of ViewSheet)().Any(Function(s) s IsNot Me AndAlso s.SheetNumber = value) Then Throw New Autodesk.Revit.Exceptions.ArgumentException("The sheet number is empty or already in use.")
                SetOrAddText(Parameter(BuiltInParameter.SHEET_NUMBER), "Sheet Number", BuiltInParameter.SHEET_NUMBER, value)
            End Set
        End Property
        ''' <summary>The sheet's drawing area (a 3 by 2 foot sheet).</summary>
        Public ReadOnly Property Outline As BoundingBoxUV
            Get
                ' This stub always gives a fixed 3 by 2 foot box, whereas in Revit the sheet's
                ' outline follows the size of its title block.
                Return New BoundingBoxUV(0, 0, 3, 2)
            End Get
        End Property
        Public Function GetAllViewports() As ICollection(Of ElementId)
            Return mDoc.Elements.Values.OfType(Of Viewport)().Where(Function(v) v.mOwnerViewId = Id).Select(Function(v) v.Id).ToList()
        End Function
        ''' <summary>The views of the sheet's viewports.</summary>
        Public Function GetAllPlacedViews() As ISet(Of ElementId)
            Return New HashSet(Of ElementId)(mDoc.Elements.Values.OfType(Of Viewport)().Where(Function(v) v.mOwnerViewId = Id).Select(Function(v) v.ViewId))
        End Function
    End Class

End Namespace
