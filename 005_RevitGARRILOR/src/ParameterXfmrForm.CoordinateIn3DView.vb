' Builds one or more coordination 3D views in the active Revit document that pick out a set of
' elements by colour, transparency and section box. The focus is either the form's
' ElementsToModifyList or, when a list of ids is passed in, those ids. The categories of the focus
' stay at normal display while other categories are ghosted. A SetBoundingBoxSelector dialog
' decides whether the section box wraps the selected elements, spans chosen levels or is left
' unset, and whether one view is made per chosen level. All view creation and override work runs
' inside one transaction that is committed once at the end, after which the last view built
' becomes active, while cancelling the dialog leaves before anything is committed.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

Partial Public Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' ListOFElementIDsToHighlight selects the mode. When it is Nothing, the elements of
    ''' ElementsToModifyList are painted red. Otherwise the passed ids are painted and the
    ''' categories of ElementsToModifyList only get a lighter tint. The method reads and writes
    ''' MyApp, MyDoc, HTMLShortName, ElementsToModifyList, ListOfLevels and FinishedInitializing
    ''' from the rest of the form.
    ''' </summary>
    Private Sub CoordinateIn3DView(ByVal ListOFElementIDsToHighlight As List(Of ElementId))

        Dim UIDoc As UIDocument = MyApp.ActiveUIDocument
        ' The name depends only on HTMLShortName and the Revit user name, so a rerun replaces the
        ' earlier view of that name instead of adding another copy.
        Dim NewViewName As String = "Coordinate_Elements_" & HTMLShortName & "_" & MyApp.Application.Username.ToString
        ' If the user is looking at a view with that name, the first other open view is activated,
        ' because a view with this name is deleted further down before the new view takes the
        ' name. A failure to switch is ignored.
        If MyDoc.ActiveView.Name = NewViewName Then
            For Each OpenUIView As Autodesk.Revit.UI.UIView In UIDoc.GetOpenUIViews
                If OpenUIView.ViewId <> MyDoc.ActiveView.Id Then
                    Try
                        UIDoc.ActiveView = MyDoc.GetElement(OpenUIView.ViewId)
                    Catch ex As Exception

                    End Try
                    Exit For
                End If
            Next
        End If

        ' ListOfCategories holds the categories kept at normal display, and ListOfElementIDs
        ' collects every id involved. ListOfCategoriesToExclude is filled only in highlight mode
        ' and holds the categories of ElementsToModifyList, which get a lighter tint. The Contains
        ' checks keep each category list free of duplicates, and elements without a category add
        ' no category.
        Dim ListOfCategories As New List(Of ElementId)
        Dim ListOfElementIDs As New List(Of ElementId)
        Dim ListOfCategoriesToExclude As New List(Of ElementId)
        If ListOFElementIDsToHighlight Is Nothing Then
            For Each CurrentElement As Element In ElementsToModifyList
                ListOfElementIDs.Add(CurrentElement.Id)
                If CurrentElement.Category IsNot Nothing Then
                    If ListOfCategories.Contains(CurrentElement.Category.Id) = False Then
                        ListOfCategories.Add(CurrentElement.Category.Id)
                    End If
                End If
            Next
        Else
            ' In highlight mode ElementsToModifyList only supplies tinted categories and ids; the
            ' categories kept at normal display come from the highlight ids below.
            For Each CurrentElement As Element In ElementsToModifyList
                ListOfElementIDs.Add(CurrentElement.Id)
                If CurrentElement.Category IsNot Nothing Then
                    If ListOfCategoriesToExclude.Contains(CurrentElement.Category.Id) = False Then
                        ListOfCategoriesToExclude.Add(CurrentElement.Category.Id)
                    End If
                End If
            Next
            ' An id that no longer resolves to an element is still added to ListOfElementIDs but
            ' adds no category.
            For Each CurrentElementId As ElementId In ListOFElementIDsToHighlight
                ListOfElementIDs.Add(CurrentElementId)
                Dim CurrentElement As Element = MyDoc.GetElement(CurrentElementId)
                If CurrentElement IsNot Nothing Then
                    If CurrentElement.Category IsNot Nothing Then
                        If ListOfCategories.Contains(CurrentElement.Category.Id) = False Then
                            ListOfCategories.Add(CurrentElement.Category.Id)
                        End If
                    End If
                End If
            Next
        End If

        ' ExcludeOverride marks the focus elements: red projection lines at weight 4 and a dark
        ' red fill on surfaces and cuts, opaque and not halftone.
        Dim ExcludeOverride As New OverrideGraphicSettings
        Dim ExcludeProjectionLineColor As New Color(255, 0, 0)
        ExcludeOverride.SetProjectionLineColor(ExcludeProjectionLineColor)
        ExcludeOverride.SetProjectionLineWeight(4)
        Dim FillPatt As Element
        Try
            ' Picks the first fill pattern whose name contains "Solid". If none matches, First
            ' throws and the first fill pattern of any name is used instead.
            FillPatt = (From q As Element In New FilteredElementCollector(MyDoc).OfClass(GetType(FillPatternElement)) Where q.Name.Contains("Solid")).First
        Catch ex As Exception
            FillPatt = (From q As Element In New FilteredElementCollector(MyDoc).OfClass(GetType(FillPatternElement))).First
        End Try
        ExcludeOverride.SetHalftone(False)
        ExcludeOverride.SetSurfaceTransparency(0)
        ExcludeOverride.SetSurfaceForegroundPatternId(FillPatt.Id)
        ExcludeOverride.SetSurfaceForegroundPatternColor(New Color(122, 0, 0))
        ExcludeOverride.SetCutForegroundPatternId(FillPatt.Id)
        ExcludeOverride.SetCutForegroundPatternColor(New Color(122, 0, 0))

        ' CategoryOverride ghosts unrelated categories: thin halftone lines, 99 percent surface
        ' transparency, and surface and cut patterns hidden.
        Dim CategoryOverride As New OverrideGraphicSettings
        CategoryOverride.SetProjectionLineWeight(1)
        CategoryOverride.SetCutLineWeight(1)
        CategoryOverride.SetHalftone(True)
        CategoryOverride.SetSurfaceTransparency(99)
        CategoryOverride.SetSurfaceForegroundPatternVisible(False)
        CategoryOverride.SetCutForegroundPatternVisible(False)

        ' ElementOverride fades the context: halftone, thin lines and 50 percent transparency,
        ' with patterns left as they are.
        Dim ElementOverride As New OverrideGraphicSettings
        ElementOverride.SetProjectionLineWeight(1)
        ElementOverride.SetCutLineWeight(1)
        ElementOverride.SetHalftone(True)
        ElementOverride.SetSurfaceTransparency(50)

        ' ClashOverride is halftone at 50 percent transparency, but surfaces and cuts are filled
        ' purple with the same pattern that ExcludeOverride uses.
        Dim ClashOverride As New OverrideGraphicSettings
        ClashOverride.SetProjectionLineWeight(1)
        ClashOverride.SetCutLineWeight(1)
        ClashOverride.SetHalftone(True)
        ClashOverride.SetSurfaceTransparency(50)
        ClashOverride.SetSurfaceForegroundPatternVisible(True)
        ClashOverride.SetSurfaceForegroundPatternColor(New Color(128, 0, 255))
        ClashOverride.SetSurfaceForegroundPatternId(FillPatt.Id)
        ClashOverride.SetCutForegroundPatternVisible(True)
        ClashOverride.SetCutForegroundPatternColor(New Color(128, 0, 255))
        ClashOverride.SetCutForegroundPatternId(FillPatt.Id)

        ' One Transaction object is reused. It is started inside the loop below and committed
        ' once, so every view made by the per-level repeat belongs to the same undo step.
        Using NewTransaction As New Transaction(MyDoc, "Create view")
            Dim FormLoopingInt As Integer = 4

            Dim FilColl As New FilteredElementCollector(MyDoc)
            Dim ViewFamilyTypeSet As ICollection(Of Element) = FilColl.OfClass(GetType(ViewFamilyType)).ToElements
            Dim ThreeDType As ViewFamilyType
            Dim ThreeDTypeId As ElementId
            ' Takes the first view family type whose family is three-dimensional; its id is what
            ' CreateIsometric needs below.
            For Each CurrentElement As Element In ViewFamilyTypeSet
                Dim CurrentViewFamilyType As ViewFamilyType = TryCast(CurrentElement, ViewFamilyType)
                If CurrentViewFamilyType.ViewFamily = ViewFamily.ThreeDimensional Then
                    ThreeDTypeId = CurrentViewFamilyType.Id
                    ThreeDType = CurrentViewFamilyType
                    Exit For
                End If
            Next

            Dim GeneralTool As New GeneralTools
            ' Refills the form-level ListOfLevels with every level element; it feeds the dialog
            ' list and the elevation lookups.
            ListOfLevels = GeneralTool.GetElementSetFromCategory(MyDoc, BuiltInCategory.OST_Levels)

            ' This loop body either leaves the method on cancel or commits and then exits the
            ' loop, so it runs at most once.
            For Each currentLevelElement In ListOfLevels
                ' When the active view is 3D, the first open non-3D view is activated. The
                ' level-based extents and the grid-line box further down are measured in
                ' MyDoc.ActiveView.
                If MyDoc.ActiveView.ViewType = ViewType.ThreeD Then
                    For Each OpenUIView As Autodesk.Revit.UI.UIView In UIDoc.GetOpenUIViews
                        Dim CURRENTitEM As View = MyDoc.GetElement(OpenUIView.ViewId)
                        If CURRENTitEM.ViewType <> ViewType.ThreeD Then
                            Try
                                UIDoc.ActiveView = MyDoc.GetElement(OpenUIView.ViewId)
                            Catch ex As Exception

                            End Try
                            Exit For
                        End If
                    Next
                End If
                Dim CurrentLevel As Level = TryCast(currentLevelElement, Level)

                ' The transaction is started before the dialog opens. On cancel, leaving the Using
                ' block disposes the still-started transaction, which rolls it back.
                NewTransaction.Start()
                Dim LevelLoopingInt As Integer = 0
                Dim CurrentLevelName As String = ""
                ' The dialog is filled with every level name, in ListOfLevels order.
                Dim SetBoundingBoxSelectorForm As New SetBoundingBoxSelector
                For Each ThisLevel As Element In ListOfLevels
                    Dim TempLevel As Level = TryCast(ThisLevel, Level)
                    Dim LevelName As String = TempLevel.Name
                    SetBoundingBoxSelectorForm.ListBoxLevel.Items.Add(LevelName)
                Next
                ' With a non-empty highlight list, the dialog title shows the count and the None
                ' option is preset instead of the selected-items option.
                If ListOFElementIDsToHighlight IsNot Nothing Then
                    If ListOFElementIDsToHighlight.Count > 0 Then
                        SetBoundingBoxSelectorForm.Text = ListOFElementIDsToHighlight.Count & " Clashing Elements Found in Current Model.  View in 3D:"
                        SetBoundingBoxSelectorForm.RadioButtonNone.Checked = True
                        SetBoundingBoxSelectorForm.RadioButtonSelectedItems.Checked = False
                    End If
                End If
                SetBoundingBoxSelectorForm.ShowDialog()
                If SetBoundingBoxSelectorForm.StatusCancel = True Then
                    ' Cancel clears FinishedInitializing and leaves the method without creating a
                    ' view.
                    FinishedInitializing = False
                    SetBoundingBoxSelectorForm.Dispose()
                    Exit Sub
                Else
' The GoTo below jumps back here. In one-view-per-level mode, each pass builds another view for
' the next chosen level inside the same transaction.
OneViewPerLevelLoopBegin:
                    ' Takes the entry of FinalListOfSelectedValues at position LevelLoopingInt.
                    ' For example, with selections L1, L2 and L3 the passes use L1, then L2, then
                    ' L3, because LevelLoopingInt is raised in the level branch below. Outside
                    ' this mode CurrentLevelName stays empty and the view gets the bare name.
                    If SetBoundingBoxSelectorForm.LevelsChecked = True And SetBoundingBoxSelectorForm.OneViewPerLevelChecked = True Then
                        Dim LoopingInt As Integer = 0
                        For Each SelectedValue As String In SetBoundingBoxSelectorForm.FinalListOfSelectedValues
                            If LoopingInt = LevelLoopingInt Then
                                CurrentLevelName = SelectedValue
                            End If
                            LoopingInt += 1
                        Next
                    End If
                    Dim NewViewName2 As String = NewViewName
                    If CurrentLevelName <> "" Then
                        NewViewName2 = NewViewName & " - " & CurrentLevelName
                    End If

                    Dim the3dView As View3D = View3D.CreateIsometric(MyDoc, ThreeDTypeId)

                    ' In a workshared file the view type is checked out first; a non-empty
                    ' returned set makes it editable, and any failure leaves it not editable. A
                    ' file that is not workshared is always treated as editable.
                    Dim ViewLocked As Boolean = False
                    Dim NewElementType As Element = MyDoc.GetElement(the3dView.GetTypeId())
                    Dim CheckoutElementIdList As New List(Of ElementId)
                    CheckoutElementIdList.Add(NewElementType.Id)
                    Dim ViewTypeEditable As Boolean = False
                    If MyDoc.IsWorkshared = True Then
                        Try
                            Dim CheckedOutElementSet As ICollection(Of ElementId) = WorksharingUtils.CheckoutElements(MyDoc, CheckoutElementIdList)
                            If CheckedOutElementSet.Count > 0 Then
                                ViewTypeEditable = True
                            Else
                                'Can't edit the view
                            End If
                        Catch ex As Exception
                            'Can't edit the view
                        End Try
                    Else
                        ViewTypeEditable = True
                    End If
                    Dim ViewLockedParameter As Parameter
                    If ViewTypeEditable = True Then
                        ' Reads the view type's built-in parameter with this id. When its value is
                        ' 1 and it is writable, it is set to 0, and the new view is deleted and
                        ' created again so that the fresh view is made while the value is 0.
                        ' ViewLocked records that the value must be set back to 1 later.
                        ViewLockedParameter = NewElementType.Parameter(CType(-1008211, BuiltInParameter))
                        If ViewLockedParameter IsNot Nothing Then
                            If ViewLockedParameter.AsInteger = 1 Then
                                If ViewLockedParameter.IsReadOnly = False Then
                                    ViewLocked = True
                                    ViewLockedParameter.Set(0)
                                    MyDoc.Delete(the3dView.Id)
                                    the3dView = View3D.CreateIsometric(MyDoc, ThreeDTypeId)
                                End If
                            End If
                        End If
                    End If

                    Try
                        ' A failure to set Fine detail is reported in a message box and does not
                        ' stop the run.
                        the3dView.DetailLevel = ViewDetailLevel.Fine
                    Catch ex As Exception
                        MsgBox("Unable to set detail level.", vbOKOnly, "Detail Level cannot be modified")
                    End Try

                    ' Deletes the first existing 3D view already named NewViewName2, so the rename
                    ' below can take that name; Revit requires view names to be unique.
                    Dim PreExistingViews As ElementSet = GeneralTool.GetElementSetFromCategory(MyDoc, BuiltInCategory.OST_Views)
                    For Each PreExistingView As Element In PreExistingViews
                        Dim iView3D As View3D = TryCast(PreExistingView, View3D)
                        If iView3D IsNot Nothing Then
                            If iView3D.Name = NewViewName2 Then
                                MyDoc.Delete(PreExistingView.Id)
                                Exit For
                            End If
                        End If
                    Next

                    the3dView.Name = NewViewName2
                    Dim worksetCollector As FilteredWorksetCollector = New FilteredWorksetCollector(MyDoc)
                    ' Every workset is made visible in the new view, so workset settings cannot
                    ' hide a focus element.
                    For Each ws As Workset In worksetCollector
                        the3dView.SetWorksetVisibility(ws.Id, WorksetVisibility.Visible)
                    Next

                    the3dView.Discipline = ViewDiscipline.Coordination
                    the3dView.DisplayStyle = DisplayStyle.ShadingWithEdges
                    ' Hides, in the new view, the category of the first element found under this
                    ' built-in category id, if the document has one; errors are ignored.
                    Try
                        Dim FilColl3 As New FilteredElementCollector(MyDoc)
                        Dim DimensionElement As Element = FilColl3.OfCategory(CType(-2006000, BuiltInCategory)).FirstElement
                        If DimensionElement IsNot Nothing Then
                            the3dView.SetCategoryHidden(DimensionElement.Category.Id, True)
                        End If
                    Catch ex As Exception

                    End Try
                    ' Restores the type parameter that was cleared above, so the value 0 lasts
                    ' only while this view is being set up.
                    If ViewLocked = True Then
                        ViewLockedParameter.Set(1)
                    End If


                    ' Every category and subcategory outside ListOfCategories that allows
                    ' visibility control in this view is queued for CategoryOverride. The
                    ' top-level categories whose ids appear in the list below are also queued in
                    ' ListOfElementIDsToTurnOff, which therefore holds category ids, for
                    ' ClashOverride. An error on any category only skips that category.
                    Dim ListOfElementIDsToTurnOff As New List(Of ElementId)
                    Dim ListOfModifiedCategoriesToChange As New List(Of ElementId)
                    For Each eCategory As Category In MyDoc.Settings.Categories
                        Try
                            If ListOfCategories.Contains(eCategory.Id) = False Then
                                If eCategory.AllowsVisibilityControl(the3dView) Then
                                    ListOfModifiedCategoriesToChange.Add(eCategory.Id)
                                    If eCategory.Id.IntegerValue = -2001320 Or eCategory.Id.IntegerValue = -2001330 Or eCategory.Id.IntegerValue = -2001327 Or eCategory.Id.IntegerValue = -2001336 Or eCategory.Id.IntegerValue = -2009030 Or eCategory.Id.IntegerValue = -2001300 Or eCategory.Id.IntegerValue = -2009000 Then
                                        ListOfElementIDsToTurnOff.Add(eCategory.Id)
                                    End If
                                End If
                            End If
                            For Each iSubCategory As Category In eCategory.SubCategories
                                Try
                                    If ListOfCategories.Contains(iSubCategory.Id) = False Then
                                        If iSubCategory.AllowsVisibilityControl(the3dView) = True Then
                                            ListOfModifiedCategoriesToChange.Add(iSubCategory.Id)
                                        End If
                                    End If
                                Catch ex As Exception
                                    Dim DoNothing As String = ""
                                End Try

                            Next
                        Catch ex As Exception
                            Dim DoNothing As String = ""
                        End Try
                    Next

                    ' The order matters. CategoryOverride is applied first, then ElementOverride
                    ' for the tinted categories, then ClashOverride, and each later call replaces
                    ' the earlier setting on the same category. A tinted category that is also in
                    ' ListOfCategories is left untouched.
                    For Each iCategoryId As ElementId In ListOfModifiedCategoriesToChange
                        Try
                            the3dView.SetCategoryOverrides(iCategoryId, CategoryOverride)
                        Catch ex As Exception
                            Dim DoNothing As String = ""
                        End Try
                    Next


                    For Each iCategoryId As ElementId In ListOfCategoriesToExclude
                        Try
                            If ListOfCategories.Contains(iCategoryId) = False Then
                                the3dView.SetCategoryOverrides(iCategoryId, ElementOverride)
                            End If
                        Catch ex As Exception
                            Dim DoNothing As String = ""
                        End Try
                    Next

                    For Each iCategoryId As ElementId In ListOfElementIDsToTurnOff
                        Try
                            the3dView.SetCategoryOverrides(iCategoryId, ClashOverride)
                        Catch ex As Exception
                            Dim DoNothing As String = ""
                        End Try
                    Next


                    'Set Exclude elements override
                    Dim Filter As ElementCategoryFilter = Nothing
                    ' LogicalOrFilter takes two filters, so the chain is seeded with the first
                    ' category's filter paired with itself and then grows by one OR node for each
                    ' category. For categories A and B this gives Or(Or(Or(A,A),A),B).
                    Dim MultiFilter As LogicalOrFilter = Nothing
                    For Each iCategoryId As ElementId In ListOfCategories
                        Try
                            Filter = New ElementCategoryFilter(iCategoryId)
                            If MultiFilter Is Nothing Then
                                MultiFilter = New LogicalOrFilter(Filter, Filter)
                            End If
                            MultiFilter = New LogicalOrFilter(MultiFilter, Filter)
                        Catch ex As Exception
                            Dim DoNothing As String = ""
                        End Try
                    Next
                    ' The collector is limited to elements visible in the new view. If
                    ' ListOfCategories is empty, no filter is built and the list stays empty.
                    Dim FiltColl As New FilteredElementCollector(MyDoc, the3dView.Id)
                    Dim ListOfElementsDeactivatedByCategory As New List(Of Element)

                    If MultiFilter IsNot Nothing Then
                        ListOfElementsDeactivatedByCategory = FiltColl.WherePasses(MultiFilter).ToElements
                    End If

                    ' Every element in the kept categories gets ElementOverride first. The focus
                    ' elements below get ExcludeOverride afterwards, which replaces it for them.
                    For Each iElement As Element In ListOfElementsDeactivatedByCategory
                        the3dView.SetElementOverrides(iElement.Id, ElementOverride)
                    Next

                    ' In default mode every element of ElementsToModifyList is painted. In
                    ' highlight mode only highlight ids that resolve to an element whose document
                    ' path equals MyDoc's are painted, so ids from other documents are skipped.
                    If ListOFElementIDsToHighlight Is Nothing Then
                        For Each iElementId As ElementId In ListOfElementIDs
                            the3dView.SetElementOverrides(iElementId, ExcludeOverride)
                        Next
                    Else
                        For Each iElementId As ElementId In ListOFElementIDsToHighlight
                            Dim iElement As Element = MyDoc.GetElement(iElementId)
                            If iElement IsNot Nothing Then
                                If iElement.Document.PathName = MyDoc.PathName Then
                                    the3dView.SetElementOverrides(iElement.Id, ExcludeOverride)
                                End If
                            End If
                        Next
                    End If


                    ' the3dViewBoundingBox is filled only by the two section-box options; when
                    ' neither is checked, no section box is set.
                    Dim the3dViewBoundingBox As New BoundingBoxXYZ
                    ' The box is the union of the view-space bounding boxes of the valid,
                    ' categorised elements of ElementsToModifyList. For example, boxes
                    ' (0,0,0)-(5,5,3) and (2,-1,1)-(8,4,6) give (0,-1,0)-(8,5,6). If no element
                    ' yields a box, every bound stays 0, and a failure of SetSectionBox is
                    ' ignored.
                    If SetBoundingBoxSelectorForm.SelectedChecked = True Then
                        Dim FirstTime As Boolean = True
                        Dim MinX As Double
                        Dim MinY As Double
                        Dim MinZ As Double
                        Dim MaxX As Double
                        Dim MaxY As Double
                        Dim MaxZ As Double
                        For Each iElement In ElementsToModifyList
                            If iElement.IsValidObject = False Then
                                Continue For
                            End If
                            If iElement.Category Is Nothing Then
                                Continue For
                            End If
                            Dim iBoundingBox As BoundingBoxXYZ = iElement.BoundingBox(the3dView)
                            If iBoundingBox Is Nothing Then
                                Continue For
                            End If
                            If FirstTime = True Then
                                MinX = iBoundingBox.Min.X
                                MaxX = iBoundingBox.Max.X
                                MinY = iBoundingBox.Min.Y
                                MaxY = iBoundingBox.Max.Y
                                MinZ = iBoundingBox.Min.Z
                                MaxZ = iBoundingBox.Max.Z
                                FirstTime = False
                            Else
                                If iBoundingBox.Max.X > MaxX Then MaxX = iBoundingBox.Max.X
                                If iBoundingBox.Min.X < MinX Then MinX = iBoundingBox.Min.X
                                If iBoundingBox.Max.Y > MaxY Then MaxY = iBoundingBox.Max.Y
                                If iBoundingBox.Min.Y < MinY Then MinY = iBoundingBox.Min.Y
                                If iBoundingBox.Max.Z > MaxZ Then MaxZ = iBoundingBox.Max.Z
                                If iBoundingBox.Min.Z < MinZ Then MinZ = iBoundingBox.Min.Z
                            End If
                        Next
                        the3dViewBoundingBox.Min = New XYZ(MinX, MinY, MinZ)
                        the3dViewBoundingBox.Max = New XYZ(MaxX, MaxY, MaxZ)
                        Try
                            the3dView.SetSectionBox(the3dViewBoundingBox)
                        Catch ex As Exception
                            Dim DOnothing As String = ""
                        End Try

                    ElseIf SetBoundingBoxSelectorForm.LevelsChecked = True Then
                        ' Reads the bounding box of the first grid element in the active view, if
                        ' any, to widen the plan extents below. A failure leaves it Nothing.
                        Dim ListOfGridLinesOriginal As ElementSet = GeneralTool.GetElementSetFromCategory(MyDoc, CType(-2001352, BuiltInCategory))
                        Dim HomePageGridLineBoundingBox As BoundingBoxXYZ = Nothing
                        For Each HomePageGirdLine As Element In ListOfGridLinesOriginal
                            Try
                                HomePageGridLineBoundingBox = HomePageGirdLine.BoundingBox(MyDoc.ActiveView)
                            Catch ex As Exception

                            End Try
                            Exit For
                        Next


                        ' ListOfLevels2 collects the level elements whose names match the choice.
                        ' In one-view-per-level mode that is just CurrentLevelName, and
                        ' LevelLoopingInt is advanced as well; otherwise it is every selected
                        ' name, taking the first level with that name.
                        Dim ListOfLevels2 As New List(Of Element)
                        If SetBoundingBoxSelectorForm.OneViewPerLevelChecked = True Then
                            LevelLoopingInt += 1
                            For Each CurrentElement As Element In ListOfLevels
                                Dim Level2 As Level = TryCast(CurrentElement, Level)
                                Dim Levelname As String = Level2.Name
                                If CurrentLevelName = Levelname Then
                                    ListOfLevels2.Add(CurrentElement)
                                    Exit For
                                End If
                            Next
                        Else
                            For Each SelectedValue As String In SetBoundingBoxSelectorForm.FinalListOfSelectedValues
                                For Each CurrentElement As Element In ListOfLevels
                                    Dim Level2 As Level = TryCast(CurrentElement, Level)
                                    Dim Levelname As String = Level2.Name
                                    If SelectedValue = Levelname Then
                                        ListOfLevels2.Add(CurrentElement)
                                        Exit For
                                    End If
                                Next
                            Next
                        End If

                        ' The defaults are XY from -100 to 300 and Z from 0 to 20, in Revit
                        ' internal units (feet).
                        Dim FirstTime As Boolean = True
                        Dim MinZ As Double = 0
                        Dim MaxZ As Double = 20
                        Dim MinX2 As Double = -100
                        Dim MaxX2 As Double = 300
                        Dim MinY2 As Double = -100
                        Dim MaxY2 As Double = 300
                        ' Only a floor, ceiling, area or engineering plan as the active view
                        ' replaces the default XY extents. It is replaced with the union of the
                        ' boxes of every categorised element visible in that view. The grid box
                        ' widens the extents only when it is merged with the first element's box.
                        If MyDoc.ActiveView.ViewType <> ViewType.FloorPlan And MyDoc.ActiveView.ViewType <> ViewType.CeilingPlan And MyDoc.ActiveView.ViewType <> ViewType.AreaPlan And MyDoc.ActiveView.ViewType <> ViewType.EngineeringPlan Then
                        Else
                            Dim FilteredColl As New FilteredElementCollector(MyDoc, MyDoc.ActiveView.Id)
                            Dim ListClasses As IList = FilteredColl.ToElements
                            For Each TempElement As Element In ListClasses
                                If TempElement.Category Is Nothing Then
                                    Continue For
                                End If
                                Dim iBoundingBox As BoundingBoxXYZ = TempElement.BoundingBox(MyDoc.ActiveView)
                                If iBoundingBox Is Nothing Then
                                    Continue For
                                End If
                                If FirstTime = True Then
                                    MinX2 = iBoundingBox.Min.X
                                    MaxX2 = iBoundingBox.Max.X
                                    MinY2 = iBoundingBox.Min.Y
                                    MaxY2 = iBoundingBox.Max.Y
                                    If HomePageGridLineBoundingBox IsNot Nothing Then
                                        If HomePageGridLineBoundingBox.Min.X < MinX2 Then MinX2 = HomePageGridLineBoundingBox.Min.X
                                        If HomePageGridLineBoundingBox.Min.Y < MinY2 Then MinY2 = HomePageGridLineBoundingBox.Min.Y
                                        If HomePageGridLineBoundingBox.Max.X > MaxX2 Then MaxX2 = HomePageGridLineBoundingBox.Max.X
                                        If HomePageGridLineBoundingBox.Max.Y > MaxY2 Then MaxY2 = HomePageGridLineBoundingBox.Max.Y
                                    End If
                                    FirstTime = False
                                Else
                                    If iBoundingBox.Max.X > MaxX2 Then MaxX2 = iBoundingBox.Max.X
                                    If iBoundingBox.Min.X < MinX2 Then MinX2 = iBoundingBox.Min.X
                                    If iBoundingBox.Max.Y > MaxY2 Then MaxY2 = iBoundingBox.Max.Y
                                    If iBoundingBox.Min.Y < MinY2 Then MinY2 = iBoundingBox.Min.Y
                                End If
                            Next

                        End If

                        ' The bottom of the Z range is the lowest chosen level. The top is at
                        ' least 8 above the first chosen level, raised to the next level above
                        ' each chosen level, or to 12 above a chosen level that has no level above
                        ' it. For example, a level at 10 with the next level at 22 gives 10 to 22,
                        ' and a lone top level at 30 gives 30 to 42. If no level matched, Z keeps
                        ' its defaults of 0 to 20.
                        FirstTime = True
                        For Each TempElement As Element In ListOfLevels2
                            Dim Level2 As Level = TryCast(TempElement, Level)
                            If FirstTime = True Then
                                MinZ = Level2.ProjectElevation
                                MaxZ = Level2.ProjectElevation + 8
                                FirstTime = False
                            End If
                            If Level2.ProjectElevation < MinZ Then MinZ = Level2.ProjectElevation
                            Dim NearLevel As Level = Nothing
                            Dim NearDif As Double = -1
                            For Each CurrentElement As Element In ListOfLevels
                                Dim Level3 As Level = TryCast(CurrentElement, Level)
                                If Level3.ProjectElevation > Level2.ProjectElevation Then
                                    If NearDif = -1 Then
                                        NearLevel = Level3
                                        NearDif = Level3.ProjectElevation - Level2.ProjectElevation
                                    Else
                                        If Level3.ProjectElevation - Level2.ProjectElevation < NearDif Then
                                            NearLevel = Level3
                                            NearDif = Level3.ProjectElevation - Level2.ProjectElevation
                                        End If
                                    End If
                                End If
                            Next
                            If NearLevel IsNot Nothing Then
                                If NearLevel.ProjectElevation > MaxZ Then MaxZ = NearLevel.ProjectElevation
                            Else
                                If Level2.ProjectElevation + 12 > MaxZ Then MaxZ = Level2.ProjectElevation + 12
                            End If

                        Next
                        the3dViewBoundingBox.Min = New XYZ(MinX2, MinY2, MinZ)
                        the3dViewBoundingBox.Max = New XYZ(MaxX2, MaxY2, MaxZ)
                        Try
                            the3dView.SetSectionBox(the3dViewBoundingBox)
                        Catch ex As Exception
                            Dim DOnothing As String = ""
                        End Try
                    Else
                        'Do Nothing
                    End If


                    ' Repeats the view build until LevelLoopingInt has covered every selected
                    ' level. Within this mode, LevelLoopingInt is advanced only in the level
                    ' branch above.
                    If SetBoundingBoxSelectorForm.LevelsChecked = True And SetBoundingBoxSelectorForm.OneViewPerLevelChecked = True Then
                        If LevelLoopingInt < SetBoundingBoxSelectorForm.FinalListOfSelectedValues.Count Then
                            GoTo OneViewPerLevelLoopBegin
                        End If
                    End If

                    ' Commits all views at once, activates the last one built and closes the
                    ' dialog form. The Exit For then ends the wrapper loop.
                    NewTransaction.Commit()
                    UIDoc.ActiveView = the3dView
                    SetBoundingBoxSelectorForm.Dispose()
                    Exit For
                End If

            Next
        End Using
    End Sub
End Class
