' Rebuilds the form's view grids from the open Revit document. One grid lists parent plan views;
' the other is an editable table of every non-template view with its sheet, scope box, phase,
' viewport and title data. RefreshProjectViewsLists first fills the combo-box columns from
' document elements, then reads each view and collects the results in AllViewsToManage. When
' asked, it also measures each placed view's position on its sheet inside a transaction that is
' only ever rolled back. Finally it adds the grid rows, filtered by the two search boxes, while
' DoneInitializing is held False so change handlers do not treat listed values as user edits.
' Smaller helpers convert lengths between feet and the project's length unit and fill the
' linked-model and linked scope-box lists.
Imports Autodesk.Revit.DB


Partial Public Class ProjectSetup
    Inherits Form

#Region "Refresh lists methods"

    ''' <summary>
    ''' With ComputeViewportLocations False, the transaction and position calculation are skipped,
    ''' and placed views get "&lt;not computed&gt;" in their position and title columns. The
    ''' viewport type name is still read in that case. Parent-view selections made before the call
    ''' are reapplied by name after the grids are reloaded.
    ''' </summary>
    Private Sub RefreshProjectViewsLists(ComputeViewportLocations As Boolean)
        ' Paired with SetDataGridViewsBackToDynamic at the end of this method, so both grids stay
        ' in the static state while rows are cleared, added, reselected and sorted.
        SetDataGridViewstoStaticTemprorarily()

        Dim MyDocCategories = MyDoc.Settings.Categories
        ' Everything shown in the grids is reloaded from the document below, so the grids no
        ' longer hold unapplied edits and the flag is cleared.
        HaveAppliedChanges = False

        ' Selected parent-view names must be captured here, before the rows are cleared, so the
        ' same views can be selected again once the grid is rebuilt.
        Dim list_PreviousSelectedParentViews As New List(Of String)

        AllViewsToManage.Clear()

        ' Several selected cells in one row yield the same name; the Contains check keeps each
        ' name once, so selecting three cells of a row "Level 1" stores "Level 1" a single time.
        For Each ListedCell As DataGridViewCell In SelectParentViewsDataGridView.SelectedCells

            Dim ListedName As String = SelectParentViewsDataGridView.Rows(ListedCell.RowIndex).Cells(0).Value.ToString

            If list_PreviousSelectedParentViews.Contains(ListedName) = False Then
                list_PreviousSelectedParentViews.Add(ListedName)
            End If
        Next

        ' This alignment string is passed on to GetViewPositionOnSheetFromCrop. The first checked
        ' radio button in this order wins, and BottomLeft is used when none of the other eight is
        ' checked.
        Dim ViewportLabelAlign As String = ""
        If ViewportTopLeftRadioButton.Checked = True Then

            ViewportLabelAlign = "TopLeft"

        ElseIf ViewportTopCenterRadioButton.Checked Then

            ViewportLabelAlign = "TopCenter"

        ElseIf ViewportTopRightRadioButton.Checked Then

            ViewportLabelAlign = "TopRight"

        ElseIf ViewportMiddleLeftRadioButton.Checked Then

            ViewportLabelAlign = "MiddleLeft"

        ElseIf ViewportMiddleCenterRadioButton.Checked Then

            ViewportLabelAlign = "MiddleCenter"

        ElseIf ViewportMiddleRightRadioButton.Checked Then

            ViewportLabelAlign = "MiddleRight"

        ElseIf ViewportBottomCenterRadioButton.Checked Then

            ViewportLabelAlign = "BottomCenter"

        ElseIf ViewportBottomRightRadioButton.Checked Then

            ViewportLabelAlign = "BottomRight"

        Else
            'bottom left default
            ViewportLabelAlign = "BottomLeft"

        End If


        ' Elements of the Views category. Templates and non-View elements among them are skipped
        ' inside the loop, but each one still counts toward the progress bar.
        Dim ListOfViews = ReturnElementCollectionFromCategory(BuiltInCategory.OST_Views, MyDoc)

        ' Clearing rows raises grid events; with DoneInitializing False the handlers ignore them.
        DoneInitializing = False
        SelectParentViewsDataGridView.Rows.Clear()
        ManageViewsDataGridView.Rows.Clear()
        DoneInitializing = True


        ' Nothing converts to Color.Empty, returning both buttons to their default colour.
        ManageViewsDiscardButton.BackColor = Nothing
        ManageViewsApplyChangesButton.BackColor = Nothing

        Dim MyGeneralTools As New GeneralTools

        Dim datagrid_ScopeBoxParameter_Combobox As DataGridViewComboBoxColumn = TryCast(ManageViewsDataGridView.Columns("ManageViewsGridScopeBox"), DataGridViewComboBoxColumn)
        If datagrid_ScopeBoxParameter_Combobox IsNot Nothing Then
            datagrid_ScopeBoxParameter_Combobox.Items.Clear()
            ' The empty first item lets the column hold "", which is the value written for views
            ' without a scope box; a combo cell value that matches no item in its column is
            ' rejected by the grid.
            datagrid_ScopeBoxParameter_Combobox.Items.Add("")
            For Each ScopeBox In CurrentListOfScopeBoxes
                datagrid_ScopeBoxParameter_Combobox.Items.Add(ScopeBox)
            Next
        End If


        Dim datagrid_Phase_Combobox As DataGridViewComboBoxColumn = TryCast(ManageViewsDataGridView.Columns("ManageViewsGridPhase"), DataGridViewComboBoxColumn)
        If datagrid_Phase_Combobox IsNot Nothing Then
            datagrid_Phase_Combobox.Items.Clear()

            datagrid_Phase_Combobox.Items.Add("")

            ' Phase names for the phase column, again preceded by "" for views whose phase
            ' parameter is missing or empty.
            For Each Phase In ReturnElementCollectionFromCategory(BuiltInCategory.OST_Phases, MyDoc)
                datagrid_Phase_Combobox.Items.Add(Phase.Name)

            Next
        End If

        Dim datagrid_PhaseFilter_Combobox As DataGridViewComboBoxColumn = TryCast(ManageViewsDataGridView.Columns("ManageViewsGridPhaseFilter"), DataGridViewComboBoxColumn)

        If datagrid_PhaseFilter_Combobox IsNot Nothing Then
            datagrid_PhaseFilter_Combobox.Items.Clear()

            datagrid_PhaseFilter_Combobox.Items.Add("")

            ' Phase filters are found by their class, PhaseFilter, rather than by a category, and
            ' listed after an empty item.
            Dim Collector_PhaseFIlter As New FilteredElementCollector(MyDoc)
            Dim ClassFIlter_PhaseFilter = New ElementClassFilter(GetType(PhaseFilter), False)

            For Each Phase In Collector_PhaseFIlter.WherePasses(ClassFIlter_PhaseFilter).ToElements
                datagrid_PhaseFilter_Combobox.Items.Add(Phase.Name)
            Next
        End If


        ' The sheet-number column is bound through DataSource instead of Items, so the list is
        ' rebuilt from scratch on each refresh and needs no clearing.
        Dim datagrid_sheetnum_Combobox As DataGridViewComboBoxColumn = TryCast(ManageViewsDataGridView.Columns("ManageViewsGridSheetNum"), DataGridViewComboBoxColumn)
        If datagrid_sheetnum_Combobox IsNot Nothing Then

            Dim Collector_Sheets As New FilteredElementCollector(MyDoc)
            Dim ClassFilter_Sheet = New ElementClassFilter(GetType(ViewSheet), False)

            Dim AllSheets = Collector_Sheets.WherePasses(ClassFilter_Sheet).ToElements
            Dim Sheets As New List(Of String)
            For Each Sheet In AllSheets
                Dim SheetObject = TryCast(Sheet, ViewSheet)

                If SheetObject IsNot Nothing Then
                    Sheets.Add(SheetObject.SheetNumber)
                End If

            Next
            ' "" and "---" are added alongside the real sheet numbers because both are sheet
            ' values this code treats as "not on a sheet". After Sort, "" comes first.
            Sheets.Add("")
            Sheets.Add("---")

            Sheets.Sort()

            datagrid_sheetnum_Combobox.DataSource = Sheets
        End If


        Dim datagrid_ViewportType_Combobox As DataGridViewComboBoxColumn = TryCast(ManageViewsDataGridView.Columns("ManageViewsGridViewportType"), DataGridViewComboBoxColumn)
        If datagrid_ViewportType_Combobox IsNot Nothing Then
            datagrid_ViewportType_Combobox.Items.Clear()

            datagrid_ViewportType_Combobox.Items.Add("")

            ' Valid viewport types are read from the first Viewport found only, because of the
            ' Exit For. In a document with no viewports, the column keeps just the empty item.
            Dim Collector_ViewPortTypes = New FilteredElementCollector(MyDoc).OfClass(GetType(Viewport)).ToElements

            For Each ViewportType As Viewport In Collector_ViewPortTypes

                Dim ListOfViewportTypes As New List(Of ElementId)
                ' GetValidTypes returns type ids; each is resolved to an element for its name, and
                ' ids that resolve to Nothing are skipped.
                ListOfViewportTypes = ViewportType.GetValidTypes()
                For Each ElementId In ListOfViewportTypes
                    Dim ListedType = MyDoc.GetElement(ElementId)

                    If ListedType IsNot Nothing Then
                        datagrid_ViewportType_Combobox.Items.Add(ListedType.Name)
                    End If
                Next

                Exit For
            Next
        End If

        ProgressBottomLabel.Text = "Gathering View Data.."
        ' The maximum is the full element count, so the bar reaches its end when every element,
        ' including skipped ones, has been visited.
        ProgressBarBottom.Maximum = ListOfViews.Count
        ProgressBottomLabel.Visible = True
        ProgressBarBottom.Visible = True
        ProgressBottomLabel.Refresh()
        ProgressCancelButton.Visible = True
        ProgressBarBottom.Value = 0

        ' Sheets are collected once, before the loop, as non-type elements of the Sheets category;
        ' each placed view then looks up its sheet in this list by sheet number.
        Dim ClassCollector As New FilteredElementCollector(MyDoc)
        Dim ClassFilter As New ElementCategoryFilter(BuiltInCategory.OST_Sheets) 'Builtin category
        Dim ClassFilter2 As New ElementClassFilter(GetType(ElementType), True)  'Class
        Dim ClassFilterLogic As New LogicalAndFilter(ClassFilter, ClassFilter2)
        Dim SheetsCollector = ClassCollector.WherePasses(ClassFilterLogic).ToElements

        Dim PauseWhenViewReadingActive As Boolean = False

        For Each Element In ListOfViews
            ProgressBarBottom.Value = ProgressBarBottom.Value + 1

            ' Repainting only every 5th step keeps redraw work down while still showing progress.
            If ProgressBarBottom.Value Mod 5 = 0 Then
                ProgressBarBottom.Refresh()
            End If

            ' DoEvents lets pending clicks, including the cancel button, be processed so
            ' HasCancelled can change mid-loop. It runs every 100th element, or every 10th when
            ' the viewport-locations checkbox is ticked.
            Dim ApplicationDoEventsNumber = 100

            If ManageViewportLocationsCheckBox.Checked = True Then
                ApplicationDoEventsNumber = 10
            End If

            If ProgressBarBottom.Value Mod ApplicationDoEventsNumber = 0 Then
                Application.DoEvents()
            End If

            ' Cancelling stops the loop, but views already read stay in AllViewsToManage and are
            ' still listed in the grids below.
            If HasCancelled Then
                MsgBox("User Cancelled.", , "User Cancelled")
                ProgressCancelButton.Visible = False
                Exit For
            End If

            Dim ListedView = TryCast(Element, View)
            If ListedView IsNot Nothing Then
                If ListedView.IsTemplate Then
                    Continue For
                End If

                ' An exception anywhere in this block skips the rest of this view. If it happens
                ' before the view is added to AllViewsToManage, the view appears in neither grid;
                ' if it happens after, the view appears only in the manage grid.
                Try
                    Dim View_Name As String = ListedView.Name
                    ' Scale is an integer and is converted implicitly to its string form, e.g. 100
                    ' becomes "100".
                    Dim View_Scale As String = ListedView.Scale
                    Dim View_Level As String = ""
                    ' Reading GenLevel is guarded separately, so a failure there leaves the level
                    ' as "" without losing the rest of the view's data.
                    Try
                        If ListedView.GenLevel IsNot Nothing Then
                            View_Level = ListedView.GenLevel.Name
                        End If
                    Catch ex As Exception
                        Dim ViewLevelError = ""
                    End Try


                    Dim View_SheetNum As String = ""
                    ' A view not placed on a sheet keeps "" here, which skips the sheet-position
                    ' block below.
                    Dim View_SheetNumParameter = ListedView.Parameter(BuiltInParameter.VIEWPORT_SHEET_NUMBER)
                    If View_SheetNumParameter IsNot Nothing Then
                        View_SheetNum = View_SheetNumParameter.AsString
                    End If

                    Dim View_ScopeBox As String = ""
                    ' The scope box parameter holds an ElementId; it is resolved to an element and
                    ' then to a name. Each step is null-checked, so a missing parameter or element
                    ' yields "". Phase and phase filter below follow the same three-step pattern.
                    Dim View_ScopeBoxParameter = ListedView.Parameter(BuiltInParameter.VIEWER_VOLUME_OF_INTEREST_CROP)
                    Dim ElementIDParam As ElementId = Nothing
                    If View_ScopeBoxParameter IsNot Nothing Then
                        ElementIDParam = View_ScopeBoxParameter.AsElementId
                    End If
                    Dim ElementFromID As Element = Nothing
                    If ElementIDParam IsNot Nothing Then
                        ElementFromID = MyDoc.GetElement(ElementIDParam)
                    End If
                    If ElementFromID IsNot Nothing Then
                        View_ScopeBox = ElementFromID.Name
                    End If

                    Dim View_ViewType As String = ""
                    View_ViewType = ListedView.ViewType.ToString

                    Dim View_Phase As String = ""
                    Dim View_PhaseParameter = ListedView.Parameter(BuiltInParameter.VIEW_PHASE)
                    Dim ElementIDParam2 As ElementId = Nothing
                    If View_PhaseParameter IsNot Nothing Then
                        ElementIDParam2 = View_PhaseParameter.AsElementId
                    End If
                    Dim ElementFromID2 As Element = Nothing
                    If ElementIDParam2 IsNot Nothing Then
                        ElementFromID2 = MyDoc.GetElement(ElementIDParam2)
                    End If
                    If ElementFromID2 IsNot Nothing Then
                        View_Phase = ElementFromID2.Name
                    End If

                    Dim View_PhaseFilter As String = ""
                    Dim View_PhaseFilterParameter = ListedView.Parameter(BuiltInParameter.VIEW_PHASE_FILTER)
                    Dim ElementIDParam22 As ElementId = Nothing
                    If View_PhaseFilterParameter IsNot Nothing Then
                        ElementIDParam22 = View_PhaseFilterParameter.AsElementId
                    End If
                    Dim ElementFromID22 As Element = Nothing
                    If ElementIDParam22 IsNot Nothing Then
                        ElementFromID22 = MyDoc.GetElement(ElementIDParam22)
                    End If
                    If ElementFromID22 IsNot Nothing Then
                        View_PhaseFilter = ElementFromID22.Name
                    End If

                    ' These stay "" for views that are not on a sheet or whose viewport is not
                    ' found on that sheet.
                    Dim View_X As String = ""
                    Dim View_Y As String = ""
                    Dim View_ViewportType As String = ""
                    Dim ViewTitleLineLength = ""
                    Dim ViewTitleOffsetX = ""
                    Dim ViewTitleOffsetY = ""

                    ' "---" is treated like an empty sheet number, so only views with a real sheet
                    ' number are located on a sheet.
                    If View_SheetNum <> "" And View_SheetNum <> "---" Then
                        'Try getting the placement of the view in Y and X within the sheet
                        Dim SheetParameterForPositioning As ViewSheet = Nothing

                        'Set up variables in case we turn off annotations!
                        Dim ViewPrimaryID = ListedView.GetPrimaryViewId
                        ' An id value of -1 is Revit's invalid element id. It is used here to mean
                        ' "no template" and "no primary view".
                        Dim ElementIDInvalid = New ElementId(-1)

                        'Make transaction for turning annotations off
                        Dim Trans As New Transaction(MyDoc, "Viewport Annotations Settings")
                        ' Defaulting to True means the hide-and-restore steps are skipped unless
                        ' the view's annotations are found visible.
                        Dim AnnotationsWereOn = True
                        Dim ListedViewTemplateId As ElementId = Nothing

                        If ComputeViewportLocations = True Then


                        End If


                        ' The first sheet whose number equals the view's sheet number is used for
                        ' positioning.
                        For Each calc_ViewSheet In SheetsCollector
                            Dim TargetedSheet = TryCast(calc_ViewSheet, ViewSheet)
                            If TargetedSheet.SheetNumber = View_SheetNum Then

                                SheetParameterForPositioning = TargetedSheet
                                Exit For
                            End If
                        Next

                        If SheetParameterForPositioning IsNot Nothing Then


                            ' The viewport for this view is found by comparing each viewport's
                            ' VIEW_NAME parameter with the view's name; the first match is used.
                            Dim AllSheetViewports = SheetParameterForPositioning.GetAllViewports()
                            For Each SheetViewport In AllSheetViewports

                                Dim ViewportModel = MyDoc.GetElement(SheetViewport)
                                ' Assigning the Element to a Viewport variable relies on an
                                ' implicit conversion.
                                Dim ViewportModel_Viewport As Viewport = ViewportModel

                                Dim ParameterToCheckViewportName = ViewportModel_Viewport.Parameter(BuiltInParameter.VIEW_NAME)
                                If ParameterToCheckViewportName IsNot Nothing Then

                                    Dim ViewportName = ParameterToCheckViewportName.AsString
                                    If ViewportName = View_Name Then

                                        Try
                                            ' The viewport type name is read whether or not
                                            ' locations are computed, so the type column is filled
                                            ' in both modes.
                                            Dim ViewportTypeElement = MyDoc.GetElement(ViewportModel_Viewport.GetTypeId)
                                            If ViewportTypeElement IsNot Nothing Then
                                                View_ViewportType = ViewportTypeElement.Name
                                            End If
                                        Catch ex As Exception
                                            Dim Viewport_TypeError = ""
                                        End Try


                                        If ComputeViewportLocations = True Then
                                          Try

                                            'turn off annotations here
                                            If CheckBoxAnnotationsOff.Checked = True Then

                                                'If we already have them off, then don't worry about it!
                                                AnnotationsWereOn = ListedView.AreAnnotationCategoriesHidden

                                                If AnnotationsWereOn = False Then
                                                    ' The transaction is only ever rolled back, never
                                                    ' committed, so every template and visibility change
                                                    ' made for measuring leaves the document unchanged.
                                                    Trans.Start()

                                                    'Temporarily turn off view template
                                                    Try
                                                        ' The view's template is removed, and for a
                                                        ' dependent view also its primary view's template,
                                                        ' because a template can lock these visibility
                                                        ' settings. The original id is kept in
                                                        ' ListedViewTemplateId for the restore step.
                                                        ListedViewTemplateId = ListedView.ViewTemplateId
                                                        If ListedViewTemplateId <> ElementIDInvalid Then

                                                            If ViewPrimaryID = ElementIDInvalid Then

                                                            Else

                                                            End If

                                                            ' GetPrimaryViewId gives the invalid id for a view
                                                            ' that is not dependent, in which case only the view
                                                            ' itself is changed.
                                                            ViewPrimaryID = ListedView.GetPrimaryViewId
                                                            If ViewPrimaryID <> ElementIDInvalid Then
                                                                Dim ViewPrimary = TryCast(MyDoc.GetElement(ViewPrimaryID), View)
                                                                ViewPrimary.ViewTemplateId = ElementIDInvalid

                                                                ListedView.ViewTemplateId = ElementIDInvalid
                                                            Else
                                                                ListedView.ViewTemplateId = ElementIDInvalid
                                                            End If
                                                        End If
                                                    Catch ex As Exception
                                                        Dim ChangeTemplateFail As String = ""
                                                    End Try


                                                    ' Annotation categories are hidden on the view and,
                                                    ' when it has a primary view, on that view as well,
                                                    ' before the position is read.
                                                    If AnnotationsWereOn = False Then
                                                        ListedView.AreAnnotationCategoriesHidden = True

                                                        If ViewPrimaryID <> ElementIDInvalid Then
                                                            Dim ViewPrimary = TryCast(MyDoc.GetElement(ViewPrimaryID), View)
                                                            ViewPrimary.AreAnnotationCategoriesHidden = True
                                                        End If
                                                    End If


                                                    Try
                                                        ' Viewport borders are hidden the same way; any
                                                        ' failure here is ignored and measuring continues.
                                                        Dim ViewportBorders = MyDocCategories.Item(BuiltInCategory.OST_ViewportBorders)

                                                        If ViewportBorders IsNot Nothing Then
                                                            ListedView.SetCategoryHidden(ViewportBorders.Id, True)

                                                            If ViewPrimaryID <> ElementIDInvalid Then
                                                                Dim ViewPrimary = TryCast(MyDoc.GetElement(ViewPrimaryID), View)
                                                                ViewPrimary.SetCategoryHidden(ViewportBorders.Id, True)
                                                            End If
                                                        End If

                                                    Catch ex As Exception
                                                        Dim SpotElevationHideError As String = ""
                                                    End Try

                                                    ' The two moves use opposite vectors of 0.25 ft in X
                                                    ' and Y, so the viewport's net displacement is zero,
                                                    ' and both moves happen inside the transaction that
                                                    ' is rolled back.
                                                    MyGeneralTools.MoveAtoB(MyDoc, ViewportModel_Viewport, New XYZ(0, 0, 0), New XYZ(0.25, 0.25, 0))
                                                    MyGeneralTools.MoveAtoB(MyDoc, ViewportModel_Viewport, New XYZ(0.25, 0.25, 0), New XYZ(0, 0, 0))
                                                End If

                                            End If


                                            ' The returned location is in feet and converted to
                                            ' project units. For example, an X of 1.5 ft in a
                                            ' millimetre project becomes 457.2.
                                            Dim ViewportLocation = MyGeneralTools.GetViewPositionOnSheetFromCrop(ListedView, ViewportModel_Viewport, SheetParameterForPositioning, ViewportLabelAlign, True, MyDoc)

                                            View_X = ConvertFeetToProjectUnits(ViewportLocation.X).ToString

                                            View_Y = ConvertFeetToProjectUnits(ViewportLocation.Y).ToString

                                            ' The label line length and offsets are stored as raw
                                            ' values, without the unit conversion applied to X and
                                            ' Y.
                                            ViewTitleLineLength = ViewportModel_Viewport.LabelLineLength
                                            ViewTitleOffsetX = ViewportModel_Viewport.LabelOffset.X
                                            ViewTitleOffsetY = ViewportModel_Viewport.LabelOffset.Y

                                            ' Annotations, and then the saved template, are
                                            ' restored before the rollback. This runs only when
                                            ' the annotations were actually hidden above.
                                            If CheckBoxAnnotationsOff.Checked = True Then
                                                If AnnotationsWereOn = False Then
                                                    'turn on annotations here
                                                    If AnnotationsWereOn = False Then
                                                        ListedView.AreAnnotationCategoriesHidden = False

                                                        If ViewPrimaryID <> ElementIDInvalid Then
                                                            Dim ViewPrimary = TryCast(MyDoc.GetElement(ViewPrimaryID), View)
                                                            ViewPrimary.AreAnnotationCategoriesHidden = False
                                                        End If
                                                    End If
                                                    Try
                                                        'Reset view template to primary state
                                                        If ListedViewTemplateId <> ElementIDInvalid Then
                                                            ViewPrimaryID = ListedView.GetPrimaryViewId
                                                            ListedView.ViewTemplateId = ListedViewTemplateId
                                                            If ViewPrimaryID <> ElementIDInvalid Then
                                                                Dim ViewPrimary = TryCast(MyDoc.GetElement(ViewPrimaryID), View)
                                                                ViewPrimary.ViewTemplateId = ListedViewTemplateId
                                                            End If
                                                        End If
                                                    Catch ex As Exception
                                                        Dim ResetTemplateFail As String = ""
                                                    End Try

                                                    ' The rollback discards every change made since
                                                    ' Trans.Start, so the document is left as it was
                                                    ' before measuring.
                                                    Trans.RollBack()
                                                End If
                                            End If
                                          Finally
                                            ' If an exception interrupts the block after Start,
                                            ' the transaction is still open here and gets rolled
                                            ' back.
                                            If Trans.GetStatus() = TransactionStatus.Started Then
                                                Trans.RollBack()
                                            End If
                                          End Try

                                        Else
                                            ' Placed views that are not measured get this marker
                                            ' instead of "", which distinguishes them from views
                                            ' that have no sheet.
                                            View_X = "<not computed>"
                                            View_Y = "<not computed>"
                                            ViewTitleLineLength = "<not computed>"
                                            ViewTitleOffsetX = "<not computed>"
                                            ViewTitleOffsetY = "<not computed>"
                                        End If
                                        ' Only the first viewport whose name matches is used.
                                        Exit For
                                    End If
                                End If
                            Next

                        End If

                    End If


                    Dim View_Title As String = ""
                    ' The VIEW_DESCRIPTION parameter supplies the view's title text.
                    Dim View_TitleParameter = ListedView.Parameter(BuiltInParameter.VIEW_DESCRIPTION)
                    If View_TitleParameter IsNot Nothing Then
                        View_Title = View_TitleParameter.AsString
                    End If

                    ' One record per view, kept in AllViewsToManage whatever the search text is,
                    ' so filtering only limits which rows are displayed.
                    Dim New_Room As New ViewInfoToManage
                    New_Room.ID = ListedView.Id.ToString
                    New_Room.Name = View_Name
                    New_Room.SheetNum = View_SheetNum
                    New_Room.ScopeBox = View_ScopeBox
                    New_Room.Scale = View_Scale
                    New_Room.Level = View_Level
                    New_Room.ViewType = View_ViewType
                    New_Room.Phase = View_Phase
                    New_Room.PhaseFilter = View_PhaseFilter
                    New_Room.X = View_X
                    New_Room.Y = View_Y
                    New_Room.Title = View_Title
                    New_Room.ViewportType = View_ViewportType
                    New_Room.ViewTitleLineLength = ViewTitleLineLength
                    New_Room.ViewTitleOffsetX = ViewTitleOffsetX
                    New_Room.ViewTitleOffsetY = ViewTitleOffsetY
                    AllViewsToManage.Add(New_Room)


                    ' Only floor, ceiling, area and engineering plans go on to the parent-view
                    ' list.
                    If ListedView.ViewType <> ViewType.FloorPlan And
                        ListedView.ViewType <> ViewType.CeilingPlan And
                        ListedView.ViewType <> ViewType.AreaPlan And
                        ListedView.ViewType <> ViewType.EngineeringPlan Then
                        Continue For
                    End If

                    ' Kept as the strings "True" or "False" for the grid cell; a failure in
                    ' GetDependentViewIds leaves "False".
                    Dim HasDependentViews = "False"

                    Try
                        Dim DependentViewsList = ListedView.GetDependentViewIds()
                        If DependentViewsList IsNot Nothing Then
                            If DependentViewsList.Count > 0 Then
                                HasDependentViews = "True"

                            End If
                        End If
                    Catch ex As Exception
                        Dim DependentViewError = ""

                    End Try

                    Dim ParentViewParameter = ListedView.Parameter(BuiltInParameter.VIEW_ASSOCIATED_PARENT_VIEW_ID)

                    Dim ParentViewIDAsString As String = ""
                    If ParentViewParameter IsNot Nothing Then
                        ' If turns a Nothing from AsString into "", so the ToLower call below
                        ' cannot fail.
                        ParentViewIDAsString = If(ParentViewParameter.AsString, "")
                    End If


                    ' Text containing "dependent on", in any case, marks the view as dependent,
                    ' and such views are not offered as parents. A name filter is also applied,
                    ' case-insensitively, so searching "lev" matches "Level 1 Plan".
                    If ParentViewIDAsString.ToLower.Contains("dependent on") = False Then
                        If View_Name.ToLower.Contains(DependentViewsSearchTextBox.Text.ToLower) = True Or DependentViewsSearchTextBox.Text = "" Then
                            ' Column 0 holds the view name; the reselection and sort below both
                            ' rely on that.
                            SelectParentViewsDataGridView.Rows.Add(View_Name, View_Scale, View_Level, HasDependentViews, ListedView.Id)
                        End If
                    End If

                Catch ex As Exception
                    Dim Skipped_View_Error = ""
                End Try
            End If
        Next

        ProgressBottomLabel.Text = "Finishing..."
        ProgressBarBottom.Value = 0
        ProgressBottomLabel.Visible = False
        ProgressBarBottom.Visible = False
        ' HasCancelled is cleared so the next refresh does not stop at its first element.
        HasCancelled = False
        ProgressCancelButton.Visible = False

        ' AllViewsToManage keeps every view. Only the rows shown here are filtered by the manage
        ' search text.
        ' Mono raises CellValueChanged while Rows.Add fills in a row's values (Windows does not), so the flag
        ' stays off until the rows are in and the listed values are not marked as edits.
        DoneInitializing = False
        ' DoneInitializing stays False until every row has been added and the edit ended.
        For Each ViewForDatagrid As ViewInfoToManage In AllViewsToManage

            ' The same case-insensitive name filter, here driven by the manage search box; an
            ' empty box lists every view.
            If ViewForDatagrid.Name.ToLower.Contains(ManageViewsSearchTextBox.Text.ToLower) = True Or ManageViewsSearchTextBox.Text = "" Then
                ManageViewsDataGridView.Rows.Add(ViewForDatagrid.ID,
                                                 ViewForDatagrid.Name,
                                                 ViewForDatagrid.SheetNum,
                                                 ViewForDatagrid.ScopeBox,
                                                 ViewForDatagrid.Scale,
                                                 ViewForDatagrid.Level,
                                                 ViewForDatagrid.ViewType,
                                                 ViewForDatagrid.Phase,
                                                 ViewForDatagrid.PhaseFilter,
                                                 ViewForDatagrid.X,
                                                 ViewForDatagrid.Y,
                                                 ViewForDatagrid.Title,
                                                 ViewForDatagrid.ViewportType,
                                                 ViewForDatagrid.ViewTitleLineLength,
                                                 ViewForDatagrid.ViewTitleOffsetX,
                                                 ViewForDatagrid.ViewTitleOffsetY)
            End If
        Next
        ' Mono starts the edit (the grid edits on enter) on the first row before its values are in; the edit is
        ' given the value and ended, else the sort below would write its empty text back as the view's name.
        ManageViewsDataGridView.RefreshEdit()
        ' EndEdit commits the edit refreshed on the line above, so the sort that follows cannot
        ' write empty text back as a view name.
        ManageViewsDataGridView.EndEdit()
        DoneInitializing = True

        ' Rows whose name was selected before the refresh are selected again and all others are
        ' cleared; names that no longer exist simply match nothing.
        For Each row As DataGridViewRow In SelectParentViewsDataGridView.Rows
            If list_PreviousSelectedParentViews.Contains(row.Cells(0).Value.ToString) Then
                row.Selected = True
            Else
                row.Selected = False
            End If
        Next

        ' The parent grid is sorted by name in column 0. The manage grid is sorted by column 1,
        ' because column 0 there holds the view id.
        SelectParentViewsDataGridView.Sort(SelectParentViewsDataGridView.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
        SelectParentViewsDataGridView.Refresh()

        ManageViewsDataGridView.Sort(ManageViewsDataGridView.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
        ManageViewsDataGridView.Refresh()

        ' Restores the grid state set at the start of this method, now that filling, reselection
        ' and sorting are done.
        SetDataGridViewsBackToDynamic()
    End Sub

    ''' <summary>
    ''' Converts a length in feet to the document's length unit, e.g. 2 ft gives 609.6 in
    ''' millimetres. Compound units are handled by their larger part, so MetersCentimeters is
    ''' treated as metres and FeetFractionalInches as feet. Any unit not listed here is returned
    ''' unchanged.
    ''' </summary>
    Private Function ConvertFeetToProjectUnits(ByVal FeetInput As Double) As Double

        Dim MyUnits As Units = MyDoc.GetUnits()
        Dim LengthOption = MyUnits.GetFormatOptions(SpecTypeId.Length)
        Dim UnitTypeLengthOption = LengthOption.GetUnitTypeId

        Select Case UnitTypeLengthOption
            Case UnitTypeId.Millimeters
                Return FeetInput * 304.8
            Case UnitTypeId.Centimeters
                Return FeetInput * 30.48
            Case UnitTypeId.Decimeters
                Return FeetInput * 3.048
            Case UnitTypeId.Meters
                Return FeetInput * 0.3048
            Case UnitTypeId.MetersCentimeters
                Return FeetInput * 0.3048
            Case UnitTypeId.Feet
                Return FeetInput
            Case UnitTypeId.FeetFractionalInches
                Return FeetInput
            Case UnitTypeId.FractionalInches
                Return FeetInput * 12.0
            Case UnitTypeId.Inches
                Return FeetInput * 12.0
            Case Else
                Return FeetInput
        End Select

    End Function

    ''' <summary>
    ''' The inverse of ConvertFeetToProjectUnits: despite the parameter name, the input is in
    ''' project units. For example, 609.6 in a millimetre project returns 2 ft, and unlisted units
    ''' again pass through unchanged.
    ''' </summary>
    Private Function ConvertProjectUnitsToFeet(ByVal FeetInput As Double) As Double

        Dim MyUnits As Units = MyDoc.GetUnits()
        Dim LengthOption = MyUnits.GetFormatOptions(SpecTypeId.Length)
        Dim UnitTypeLengthOption = LengthOption.GetUnitTypeId

        Select Case UnitTypeLengthOption
            Case UnitTypeId.Millimeters
                Return FeetInput / 304.8
            Case UnitTypeId.Centimeters
                Return FeetInput / 30.48
            Case UnitTypeId.Decimeters
                Return FeetInput / 3.048
            Case UnitTypeId.Meters
                Return FeetInput / 0.3048
            Case UnitTypeId.MetersCentimeters
                Return FeetInput / 0.3048
            Case UnitTypeId.Feet
                Return FeetInput
            Case UnitTypeId.FeetFractionalInches
                Return FeetInput
            Case UnitTypeId.FractionalInches
                Return FeetInput / 12.0
            Case UnitTypeId.Inches
                Return FeetInput / 12.0
            Case Else
                Return FeetInput

        End Select

    End Function

    ''' <summary>
    ''' The combo box is refilled with one central name per document returned by GetLinkedDocuments,
    ''' in the order they are returned.
    ''' </summary>
    Private Sub RefreshLinkedDocumentLists()
        Dim ListOfOtherOpenDocs = GetLinkedDocuments(MyDoc)

        LinkedModelComboBox.Items.Clear()
        For Each calc_Doc As Document In ListOfOtherOpenDocs
            LinkedModelComboBox.Items.Add(GetDocCentralName(calc_Doc))
        Next
    End Sub

    Private Sub RefreshLinkedScopeBoxesLists()
        ' Without a chosen linked model the existing scope-box list is left as it is.
        If LinkedModelComboBox.Text = "" Then
            Exit Sub
        End If

        'Need the following to find the relevant scope box from the currently selected linked document
        Dim LinkedDoc = GetDocumentFromDocumentName(LinkedModelComboBox.Text)
        ' Scope boxes are read from the linked document found by the name shown in the combo box.
        Dim scopeboxlist = ReturnElementCollectionFromCategory(BuiltInCategory.OST_VolumeOfInterest, LinkedDoc)

        ScopeBoxesInLinkCheckedListBox.Items.Clear()

        ' Each scope box name is added separately, so one failing element is skipped without
        ' stopping the rest of the list.
        For Each Volume In scopeboxlist
            Try
                ScopeBoxesInLinkCheckedListBox.Items.Add(Volume.Name)

            Catch ex As Exception
                Dim VolumeError = ""
            End Try

        Next

    End Sub

#End Region


End Class
