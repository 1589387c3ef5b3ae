' Builds the lists of sheets and views the form will create by expanding per-project and per-level
' template grids against LevelDataGrid, which maps each model level name to a level number.
' SetupLevelMapper loads title block types and fills the level grid from the document's levels.
' The two refresh routines then rebuild SheetsToCreateDataGrid and ViewsToCreateDataGrid, adding
' one row per per-level template row for each mapped level. Edit, row-removal and button events
' call those refreshes. DoneInitializing is cleared while code fills grids so handlers that test
' it ignore those changes, and NeedsViewsRefreshed holds back a view refresh during multi-cell
' edits until the cell is left.
Imports System.ComponentModel
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.UI.Selection
Imports System.DirectoryServices.AccountManagement
Imports System.Windows.Forms.DataGridView

Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

#Region "Populate Views and Sheets Data Grid Views"
    ''' <summary>
    ''' Rebuilds the sheet list. By-project rows are copied unchanged. Then, for each level whose
    ''' name is listed in LevelDataGrid, every per-level template row is added with its number's '#'
    ''' replaced by that level's number and the uppercased level name joined to the sheet name. For
    ''' example, template ("A-#01", "Floor Plan") on "Level 2" mapped to "2", with the checkbox
    ''' clear, gives ("A-201", "LEVEL 2 - Floor Plan").
    ''' </summary>
    Private Sub RefreshSheetListFromModifiedTemplate()

        ' With manual input selected the refresh returns at once, so the hand-entered sheet list
        ' is never overwritten; it also stays idle until setup has set DoneInitializing.
        If DoneInitializing = False Or ManualInputSheetsRadioButton.Checked = True Then Exit Sub
        Dim myGeneralTools As New GeneralTools

        ' Levels are read fresh on each refresh and each element is cast to Level in the by-level
        ' loop, so levels added to the model show up without rebuilding the level grid.
        Dim myLevels As ElementSet = myGeneralTools.GetElementSetFromCategory(MyDoc, -2000240)

        Try
            Dim ele As Element
            Dim myview As View = MyDoc.ActiveView
            SetDataGridViewstoStaticTemprorarily()
            ' The flag is cleared only around the Clear, so handlers that test it do not react to
            ' the emptied grid.
            DoneInitializing = False
            SheetsToCreateDataGrid.Rows.Clear()
            DoneInitializing = True

            'process "By Project"
            For rowindex = 0 To SheetsPerProjectDataGrid.Rows.Count - 2 'last line is always blank
                ' Column 0 holds the sheet number and column 1 the name; by-project numbers get no
                ' '#' substitution.
                Dim a_number As String = SheetsPerProjectDataGrid.Rows(rowindex).Cells(0).Value
                Dim a_name As String = SheetsPerProjectDataGrid.Rows(rowindex).Cells(1).Value
                SheetsToCreateDataGrid.Rows.Add(a_number, a_name)
            Next

            'Process "By Level"
            Dim thisLevel As Level
            For Each ele In myLevels
                thisLevel = TryCast(ele, Level)
                Dim LevelName As String = thisLevel.Name

                'see if LevelName is already in the DG of levels, if so, go ahead and add it with the new # (otherwise don't bother)
                Dim AlreadyExistsInDG As Boolean = False
                ' A level missing from LevelDataGrid gets no per-level sheets, so deleting its row
                ' there drops all of that level's sheets from the list.
                For rowindex = 0 To LevelDataGrid.Rows.Count - 1
                    If LevelDataGrid.Rows(rowindex).Cells(0).Value = LevelName Then AlreadyExistsInDG = True : Exit For
                Next

                If AlreadyExistsInDG = True Then
                    ' Each template row gives one sheet for this level, so a template of N rows
                    ' gives N sheets per mapped level.
                    For rowindex = 0 To SheetsPerLevelDataGrid.Rows.Count - 2 'last line is always blank
                        Dim levelnumber As String = ""
                        ' The number comes from the first row whose name matches; if a name
                        ' appears twice, later rows are ignored.
                        For rowindex_template = 0 To LevelDataGrid.Rows.Count - 1
                            If LevelName = LevelDataGrid.Rows(rowindex_template).Cells(0).Value Then
                                levelnumber = LevelDataGrid.Rows(rowindex_template).Cells(1).Value
                                Exit For
                            End If
                        Next
                        If levelnumber = "" Then levelnumber = "X"  'oops, we specified a level number as being something, but not sure how we got to here.  anyway, substitute and X

                        Dim a_number_before As String = SheetsPerLevelDataGrid.Rows(rowindex).Cells(0).Value
                        ' Every "#" in the template number becomes the level's number. For
                        ' example, "A-#01" on a level numbered "2" gives "A-201". An empty number
                        ' cell stays empty, as a by-project row's does.
                        Dim a_number As String = If(a_number_before, "").Replace("#", levelnumber)
                        Dim a_name As String
                        ' Checked puts the level after the template name, as in "Floor Plan -
                        ' LEVEL 2"; otherwise the level comes first. Only the level name is
                        ' uppercased.
                        If LevelNameToComeAfterCheckBox.Checked Then
                            a_name = SheetsPerLevelDataGrid.Rows(rowindex).Cells(1).Value & " - " & UCase(thisLevel.Name)
                        Else
                            a_name = UCase(thisLevel.Name) & " - " & SheetsPerLevelDataGrid.Rows(rowindex).Cells(1).Value
                        End If

                        SheetsToCreateDataGrid.Rows.Add(a_number, a_name)
                    Next
                End If
            Next

            ' Numbers are sorted as text, so "A-1001" comes before "A-201".
            SheetsToCreateDataGrid.Sort(SheetsToCreateDataGrid.Columns(0), ListSortDirection.Ascending)
            ' Pairs with the call made before the rows were cleared; both sit inside the Try.
            SetDataGridViewsBackToDynamic()
            SheetsToCreateDataGrid.Refresh()
        Catch ex As Exception
            Dim themessage As String = ""
        End Try


    End Sub


    ''' <summary>
    ''' Rebuilds the view list in the same way as the sheet list, but with nine columns (name,
    ''' level, sub-discipline, four templates, view type, sheet). By-project rows all get one level
    ''' name. Per-level rows get the template name joined to the level name as stored, not
    ''' uppercased, and '#' in the sheet column replaced by the level number. For example, ("Plan",
    ''' ..., "M-#01") on "Level 3" mapped to "3" gives ("Level 3 - Plan", "Level 3", ..., "M-301").
    ''' </summary>
    Private Sub RefreshViewListFromModifiedTemplate()

        If DoneInitializing = False Or ManualInputViewsRadioButton.Checked = True Then Exit Sub
        ' The pending flag is cleared before the work, so a following CellLeave does not rebuild
        ' the list a second time.
        NeedsViewsRefreshed = False  'Do the actual refresh, so reset the next one
        Dim myGeneralTools As New GeneralTools

        Dim myLevels As ElementSet = myGeneralTools.GetElementSetFromCategory(MyDoc, -2000240)

        Try
            Dim ele As Element
            Dim myview As View = MyDoc.ActiveView
            SetDataGridViewstoStaticTemprorarily()
            ' DoneInitializing stays False while the list is filled, so the grid's CellEnter does not
            ' start an edit on a row Mono has added but not yet filled (ending it would blank the cell).
            DoneInitializing = False
            ViewsToCreateDataGrid.Rows.Clear()

            ' When the active view has no level, the lookup gives Nothing and the first element of
            ' the level set is used, so by-project rows still get a level name.
            Dim thisLevel As Level = MyDoc.GetElement(myview.LevelId)
            If thisLevel Is Nothing Then
                For Each ele In myLevels
                    thisLevel = TryCast(ele, Level)
                    Exit For
                Next
            End If

            'process "By Project"
            For rowindex = 0 To ViewsPerProjectDataGrid.Rows.Count - 2 'last line is always blank
                ' By-project cells are read through FormattedValue, so combo cells give their
                ' displayed text; the by-level pass below reads Value instead.
                Dim by_Name As String = ViewsPerProjectDataGrid.Rows(rowindex).Cells(0).FormattedValue
                Dim by_Level As String = thisLevel.Name
                Dim by_SubDiscipline As String = ViewsPerProjectDataGrid.Rows(rowindex).Cells(1).FormattedValue
                Dim by_Template1 As String = ViewsPerProjectDataGrid.Rows(rowindex).Cells(2).FormattedValue
                Dim by_Template2 As String = ViewsPerProjectDataGrid.Rows(rowindex).Cells(3).FormattedValue
                Dim by_Template3 As String = ViewsPerProjectDataGrid.Rows(rowindex).Cells(4).FormattedValue
                Dim by_Template4 As String = ViewsPerProjectDataGrid.Rows(rowindex).Cells(5).FormattedValue
                Dim by_ViewType As String = ViewsPerProjectDataGrid.Rows(rowindex).Cells(6).FormattedValue
                Dim by_Sheet As String = ViewsPerProjectDataGrid.Rows(rowindex).Cells(7).FormattedValue

                ViewsToCreateDataGrid.Rows.Add(by_Name, by_Level, by_SubDiscipline, by_Template1, by_Template2, by_Template3, by_Template4, by_ViewType, by_Sheet)
            Next

            'Process "By Level"
            Try
                ' This inner Try keeps the by-project rows when the by-level pass fails, and still
                ' lets the flag reset, sort and refresh below run.
                Dim thisLevel_2 As Level
                For Each ele In myLevels
                    thisLevel_2 = TryCast(ele, Level)
                    Dim LevelName As String = thisLevel_2.Name

                    'see if LevelName is already in the DG of levels, if so, go ahead and add it with the new # (otherwise don't bother)
                    Dim AlreadyExistsInDG As Boolean = False
                    For rowindex = 0 To LevelDataGrid.Rows.Count - 1
                        If LevelDataGrid.Rows(rowindex).Cells(0).Value = LevelName Then AlreadyExistsInDG = True : Exit For
                    Next

                    If AlreadyExistsInDG = True Then
                        For rowindex = 0 To ViewsPerLevelDataGrid.Rows.Count - 2 'last line is always blank
                            Dim by_Name As String
                            If LevelNameToComeAfterCheckBox.Checked Then
                                ' The level name goes in as stored; sheet names, by contrast, use
                                ' the uppercased name.
                                by_Name = ViewsPerLevelDataGrid.Rows(rowindex).Cells(0).Value & " - " & thisLevel_2.Name
                            Else
                                by_Name = thisLevel_2.Name & " - " & ViewsPerLevelDataGrid.Rows(rowindex).Cells(0).Value
                            End If


                            ' Per-level views always carry their own level's name, whatever the
                            ' active view is.
                            Dim by_Level As String = thisLevel_2.Name
                            Dim by_SubDiscipline As String = ViewsPerLevelDataGrid.Rows(rowindex).Cells(1).Value
                            Dim by_Template1 As String = ViewsPerLevelDataGrid.Rows(rowindex).Cells(2).Value
                            Dim by_Template2 As String = ViewsPerLevelDataGrid.Rows(rowindex).Cells(3).Value
                            Dim by_Template3 As String = ViewsPerLevelDataGrid.Rows(rowindex).Cells(4).Value
                            Dim by_Template4 As String = ViewsPerLevelDataGrid.Rows(rowindex).Cells(5).Value
                            Dim by_ViewType As String = ViewsPerLevelDataGrid.Rows(rowindex).Cells(6).Value
                            Dim by_Sheet As String = ViewsPerLevelDataGrid.Rows(rowindex).Cells(7).Value
                            Dim by_LevelNumber As String = ""
                            ' The level number is looked up only for rows that name a sheet; an
                            ' empty or Nothing sheet cell compares equal to "" here, so the number
                            ' stays "".
                            If by_Sheet <> "" Then
                                For rowindex_template = 0 To LevelDataGrid.Rows.Count - 1
                                    If LevelName = LevelDataGrid.Rows(rowindex_template).Cells(0).Value Then
                                        by_LevelNumber = LevelDataGrid.Rows(rowindex_template).Cells(1).Value
                                        Exit For
                                    End If
                                Next
                                If by_LevelNumber = "" Then by_LevelNumber = "X"  'oops, we specified a level number as being something, but not sure how we got to here.  anyway, substitute and X
                            End If

                            ' An unfilled cell's Value converts to Nothing, and calling Replace on
                            ' Nothing would throw, so only a sheet string is changed; a cell
                            ' holding "" passes through unchanged.
                            If by_Sheet IsNot Nothing Then
                                by_Sheet = by_Sheet.Replace("#", by_LevelNumber)
                            End If

                            ViewsToCreateDataGrid.Rows.Add(by_Name, by_Level, by_SubDiscipline, by_Template1, by_Template2, by_Template3, by_Template4, by_ViewType, by_Sheet)

                        Next
                    End If
                Next
            Catch ex As Exception
            End Try
            ' The flag is restored only after every row is in, so CellEnter in the other grid
            ' cannot start an edit mid-fill.
            DoneInitializing = True
            ' Sorted by view name as text, so rows of different levels interleave by name.
            ViewsToCreateDataGrid.Sort(ViewsToCreateDataGrid.Columns(0), ListSortDirection.Ascending)
            SetDataGridViewsBackToDynamic()
            ViewsToCreateDataGrid.Refresh()
        Catch ex As Exception
            Dim themessage As String = ""
        End Try
    End Sub
#End Region


#Region "Misc Controls and form Events"
    ''' <summary>
    ''' Fills TitleBlockComboBox with "Family: Type" for every title block type and selects the
    ''' first, or warns when there are none. It then rebuilds LevelsInProject and LevelDataGrid with
    ''' one row per level: its name and a guessed number. Calling it again, as the reset button
    ''' does, discards any numbers the user typed.
    ''' </summary>
    Private Sub SetupLevelMapper()

        'BUILD LIST OF TITLE BLOCKS --------------------------------------------------------------
        Dim blockTypeArray() As String
        Dim blockTypeCount As Integer = 0
        Dim TitleBlock1 As ICollection(Of Element)
        Dim collector As New FilteredElementCollector(MyDoc)
        Dim categoryFilter As New ElementCategoryFilter(BuiltInCategory.OST_TitleBlocks)
        Dim classFilter As New ElementClassFilter(GetType(FamilySymbol))
        Dim andFilter As New LogicalAndFilter(categoryFilter, classFilter)
        TitleBlock1 = collector.WherePasses(andFilter).ToElements

        For Each TB As FamilySymbol In TitleBlock1
            ' The array grows by one slot per type; with no types it stays Nothing, which the
            ' check below relies on.
            ReDim Preserve blockTypeArray(blockTypeCount)
            blockTypeArray(blockTypeCount) = TB.Family.Name & ": " & TB.Name
            blockTypeCount += 1
        Next

        TitleBlockComboBox.Items.Clear()
        If blockTypeArray Is Nothing Then 'no titleblocks exist (just return array of "no blocks found"
            MsgBox("There are no Titleblocks loaded in the project.  Sheet creator tools will not function properly without a Titleblock.  Please load a Titleblock into the project before creating sheets.", , "Missing Titleblock")
        Else
            TitleBlockComboBox.Items.AddRange(blockTypeArray)
            ' Selecting index 0 is only done when at least one type was added, so it cannot go out
            ' of range.
            TitleBlockComboBox.SelectedIndex = 0
        End If
        'END OF BUILD LIST OF TITLE BLOCKS --------------------------------------------------------------

        Dim myGeneralTools As New GeneralTools
        Dim myLevels As ElementSet = myGeneralTools.GetElementSetFromCategory(MyDoc, -2000240)
        SetDataGridViewstoStaticTemprorarily()

        ' LevelsInProject is rebuilt alongside the grid, holding the same names and numbers in the
        ' same order.
        LevelsInProject = New List(Of LevelMap)
        DoneInitializing = False
        ' Clearing with the flag off keeps LevelDataGrid_CellValueChanged handlers from running
        ' the refreshes on the emptied grid.
        LevelDataGrid.Rows.Clear()
        DoneInitializing = True

        Dim ele As Element
        Dim x As Integer = 0
        Dim anum As String
        For Each ele In myLevels
            Try
                ' Words are checked in order and the first match wins, so "twenty-first" gives
                ' "1". The words are checked in lowercase, so a name spelled "First Floor" falls
                ' through to the fallback below.
                If InStr(ele.Name, "first") <> 0 Then
                    anum = "1"
                ElseIf InStr(ele.Name, "second") <> 0 Then
                    anum = "2"
                ElseIf InStr(ele.Name, "third") <> 0 Then
                    anum = "3"
                ElseIf InStr(ele.Name, "fourth") <> 0 Then
                    anum = "4"
                ElseIf InStr(ele.Name, "fifth") <> 0 Then
                    anum = "5"
                ElseIf InStr(ele.Name, "sixth") <> 0 Then
                    anum = "6"
                ElseIf InStr(ele.Name, "seventh") <> 0 Then
                    anum = "7"
                ElseIf InStr(ele.Name, "eighth") <> 0 Then
                    anum = "8"
                ElseIf InStr(ele.Name, "ninth") <> 0 Then
                    anum = "9"
                ElseIf InStr(ele.Name, "tenth") <> 0 Then
                    anum = "10"
                Else
                    ' The fallback uppercases, removes "LEVEL" and trims: "Level 02" gives "02",
                    ' "Roof" gives "ROOF", and "Level" alone gives "".
                    anum = Trim(UCase(ele.Name).Replace("LEVEL", ""))
                End If
                ' An empty result becomes "X", the same placeholder the refresh routines use when
                ' no number is found.
                If anum = "" Then anum = "X"
            Catch ex As Exception : anum = "X"
            End Try
            Dim aLevelMap As New LevelMap
            aLevelMap.LevelName = ele.Name
            aLevelMap.LevelID = anum
            LevelsInProject.Add(aLevelMap)
            ' Column 0 is the name the refresh routines match on, and column 1 the number they
            ' substitute for '#'.
            LevelDataGrid.Rows.Add(ele.Name, anum)
            x += 1
        Next

        SetDataGridViewsBackToDynamic()
        LevelDataGrid.Refresh()

    End Sub

    Private Sub SheetsPerLevelDataGrid_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles SheetsPerLevelDataGrid.CellContentClick
    End Sub

    Private Sub SheetsPerProjectDataGrid_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles SheetsPerProjectDataGrid.CellContentClick
    End Sub

    Private Sub LevelDataGrid_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles LevelDataGrid.CellContentClick
    End Sub

    ''' <summary>
    ''' Work runs on every tab selection, so each list is rebuilt from the model whenever the user
    ''' returns to its tab.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
        If TabControl1.SelectedIndex = 1 Or TabControl1.SelectedIndex = 2 Then
            InitializeSheetAndViewTemplateGridsIfNotSet()

        ElseIf TabControl1.SelectedIndex = 5 Then 'if user selects the sheet parameters (5) tab
            ' The parameter list is rebuilt on each visit, after a leading blank entry, so it
            ' reflects sheets added since the last visit.
            ComboBoxSheetParams.Items.Clear()
            ComboBoxSheetParams.Items.Add("")
            Dim myList As List(Of String) = New List(Of String)  'Create the list of all BIM Parameters, add to combobox (not elegant, but gets it done)
            myList = GetListOfPropertiesAndParametersForSheets()
            For Each ls As String In myList
                ComboBoxSheetParams.Items.Add(ls)
            Next

        ElseIf TabControl1.SelectedIndex = 6 Then
            'this also applies to views - so rather than starting with that tab, do this here

            ReadPresetsFromTextFile(CurrentPresetsFileBox.Text)
            ' Presets are read from the file named in the box before the lists are set to the
            ' "<None>" preset, which the view list then follows.
            SetListBoxesFromPresets("<None>")
            RefreshViewsListFromSelectedPreset() 'this function click the row values
            ' The conversion checkbox is shown and ticked only when the user's domain matches and
            ' that shared folder exists. DoneInitializing is cleared around setting Checked so
            ' handlers that test it ignore this change.
            If Environment.UserDomainName.ToUpper = "EXAMPLECO" Then
                Dim networkPath As String = "\\exampleco.example\Shared\Common\standards\Revit\Details"
                If IO.Directory.Exists(networkPath) Then
                    CheckBoxConvertPathAndVersion.Visible = True
                    DoneInitializing = False
                    CheckBoxConvertPathAndVersion.Checked = True
                    DoneInitializing = True
                End If
            End If

        ElseIf TabControl1.SelectedIndex = 7 Then
            Dim WorksetCollector As FilteredWorksetCollector = New FilteredWorksetCollector(MyDoc)
            ' Only user worksets are listed, with Id and name; the linked grid shows names only,
            ' and only when a linked model name is chosen and resolves to a document.
            WorksetsDataGridView.Rows.Clear()
            For Each thisWorkset As Workset In WorksetCollector
                If thisWorkset.Kind = WorksetKind.UserWorkset Then
                    ' The flag is cleared for each Add, so grid handlers that test it ignore the
                    ' rows being filled in.
                    DoneInitializing = False
                    WorksetsDataGridView.Rows.Add(thisWorkset.Id, thisWorkset.Name)
                    DoneInitializing = True
                End If
            Next
            If LinkedModelComboBox.Text <> "" Then
                Dim MyDoc2 As Document = GetDocumentFromDocumentName(LinkedModelComboBox.Text)
                If MyDoc2 IsNot Nothing Then
                    Dim WorksetCollector_Link As FilteredWorksetCollector = New FilteredWorksetCollector(MyDoc2)
                    WorksetsLinkDataGridView.Rows.Clear()
                    For Each thisWorkset As Workset In WorksetCollector_Link
                        If thisWorkset.Kind = WorksetKind.UserWorkset Then
                            WorksetsLinkDataGridView.Rows.Add(thisWorkset.Name)
                        End If
                    Next
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns fixed property names followed by parameter names found on sheets, each name once.
    ''' Instance and type parameters are read from the first element; later elements are skipped
    ''' until an assembly sheet, which is read and ends the loop. So the names come from at most two
    ''' sheets, and a parameter present only on other sheets is not listed.
    ''' </summary>
    Public Function GetListOfPropertiesAndParametersForSheets() As List(Of String)
        Dim myList As List(Of String) = New List(Of String)
        myList.Add("Type")
        myList.Add("Family")
        myList.Add("Family and Type")
        myList.Add("Category")
        myList.Add("Worksharing.CreatedBy")
        myList.Add("Worksharing.CurrentOwner")
        myList.Add("Worksharing.LastUpdateInCentralBy")
        myList.Add("GUID")
        myList.Add("ElementID")
        myList.Add("Electrical Connector Circuits")

        Dim myGeneralTools As New GeneralTools
        Dim myviews1 As ICollection(Of Element) = ReturnElementCollectionFromCategory(-2003100, MyDoc)
        Dim foundSheet As Boolean = False
        Dim foundAssembly As Boolean = False
        For Each ele In myviews1
            Dim ThisSheet As ViewSheet = TryCast(ele, ViewSheet)
            Dim IsAssemblySheet As Boolean = False
            ' A sheet belongs to an assembly when its assembly instance id is not
            ' InvalidElementId; elements that are not ViewSheets count as non-assembly.
            If ThisSheet IsNot Nothing Then IsAssemblySheet = (ThisSheet.AssociatedAssemblyInstanceId <> ElementId.InvalidElementId)
            If foundSheet = False Or IsAssemblySheet = True Then
                Dim myIterator1 As ParameterSetIterator = ele.Parameters.GetEnumerator
                Do While (myIterator1.MoveNext)
                    Dim parameter As Parameter = CType(myIterator1.Current, Autodesk.Revit.DB.Parameter)
                    If parameter.Definition IsNot Nothing Then
                        ' Contains keeps each name once, including names equal to the fixed
                        ' entries added above.
                        If myList.Contains(parameter.Definition.Name) = False Then myList.Add(parameter.Definition.Name)
                    End If
                Loop

                ' The type iterator can be Nothing, in which case only instance parameters are
                ' gathered for this element.
                Dim myIterator2 As ParameterSetIterator = myGeneralTools.GetTypeParameterSetIterator(ele, MyDoc)
                If myIterator2 IsNot Nothing Then
                    Do While (myIterator2.MoveNext)
                        Dim parameter As Parameter = CType(myIterator2.Current, Autodesk.Revit.DB.Parameter)
                        If parameter.Definition IsNot Nothing Then
                            If myList.Contains(parameter.Definition.Name) = False Then myList.Add(parameter.Definition.Name)
                        End If
                    Loop
                End If

                If IsAssemblySheet = True Then
                    foundAssembly = True
                    Exit For
                End If
                ' Set after the first element is read, so later non-assembly sheets are skipped.
                foundSheet = True
            End If
        Next
        Return myList
    End Function
#End Region

#Region "Click Boxes, Check Boxes, and Selection Box Events for Sheets and Views"
    'This should come before Levels, Sheets, Views to maintain 1st order --> 2nd order control

    'Changing a sheet # Go back into the 1st order values (by Level, then by Project
    Private Sub SheetsPerLevelDataGrid_RowsRemoved(sender As Object, e As DataGridViewRowsRemovedEventArgs) Handles SheetsPerLevelDataGrid.RowsRemoved
        ' While other selected rows still await deletion the refresh is skipped; it runs once the
        ' selection is empty or holds only the new-row placeholder.
        If SheetsPerLevelDataGrid.SelectedRows.Count = 0 OrElse (SheetsPerLevelDataGrid.SelectedRows.Count = 1 AndAlso SheetsPerLevelDataGrid.SelectedRows(0).IsNewRow) Then
            RefreshSheetListFromModifiedTemplate()
        End If
    End Sub

    Private Sub SheetsPerLevelDataGrid_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles SheetsPerLevelDataGrid.CellValueChanged
        ' Every committed edit rebuilds the whole sheet list; the refresh itself does nothing
        ' while manual input is chosen.
        RefreshSheetListFromModifiedTemplate()
    End Sub

    Private Sub SheetsPerProjectDataGrid_RowsRemoved(sender As Object, e As DataGridViewRowsRemovedEventArgs) Handles SheetsPerProjectDataGrid.RowsRemoved
        If SheetsPerProjectDataGrid.SelectedRows.Count = 0 OrElse (SheetsPerProjectDataGrid.SelectedRows.Count = 1 AndAlso SheetsPerProjectDataGrid.SelectedRows(0).IsNewRow) Then
            RefreshSheetListFromModifiedTemplate()
        End If
    End Sub

    Private Sub SheetsPerProjectDataGrid_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles SheetsPerProjectDataGrid.CellValueChanged
        RefreshSheetListFromModifiedTemplate()
    End Sub

    'changing Levels  - go back into the first order stuff first, then update 2nd order before exiting
    Private Sub LevelDataGrid_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles LevelDataGrid.CellValueChanged
        ' Level numbers feed both lists, so both are rebuilt, and focus is put back on the level
        ' grid afterwards.
        RefreshSheetListFromModifiedTemplate()
        RefreshViewListFromModifiedTemplate()
        LevelDataGrid.Focus()
    End Sub

    Private Sub LevelDataGrid_RowsRemoved(sender As Object, e As DataGridViewRowsRemovedEventArgs) Handles LevelDataGrid.RowsRemoved
        ' Removing a level row drops that level's sheets and views, using the same deferral as the
        ' other RowsRemoved handlers.
        If LevelDataGrid.SelectedRows.Count = 0 OrElse (LevelDataGrid.SelectedRows.Count = 1 AndAlso LevelDataGrid.SelectedRows(0).IsNewRow) Then
            RefreshSheetListFromModifiedTemplate()
            RefreshViewListFromModifiedTemplate()
        End If
    End Sub

    Private Sub ResetLevelsButton_Click(sender As Object, e As EventArgs) Handles ResetLevelsButton.Click
        ' The level map is rebuilt from the model first, so both refreshes use the reset numbers.
        SetupLevelMapper()
        RefreshViewListFromModifiedTemplate()
        RefreshSheetListFromModifiedTemplate()
    End Sub

    Private Sub ViewsPerLevelDataGrid_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles ViewsPerLevelDataGrid.CellContentClick
    End Sub

    Private Sub ViewsPerLevelDataGrid_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles ViewsPerLevelDataGrid.CellEnter
        'select stuff
        If DoneInitializing = False Then Exit Sub
        'this event can occur before the mouse has been removed, need to see if they're still clicking
        If e.ColumnIndex >= 0 AndAlso ViewsPerLevelDataGrid.SelectedRows.Count = 0 Then   'this allows the text to automatically be highlighted IF a key-stroke begins editing (and this isn't an on-click situation)
            ' BeginEdit(True) selects the cell's text so typing replaces it; it is skipped when
            ' whole rows are selected and while DoneInitializing is false.
            ViewsPerLevelDataGrid.BeginEdit(True)
        End If
    End Sub

    Private Sub ViewsPerLevelDataGrid_CellLeave(sender As Object, e As DataGridViewCellEventArgs) Handles ViewsPerLevelDataGrid.CellLeave
        ' Runs a view refresh held back by a multi-cell edit once the user leaves the cell, then
        ' returns focus to the grid.
        If NeedsViewsRefreshed = True Then
            RefreshViewListFromModifiedTemplate()
            ViewsPerLevelDataGrid.Focus()
        End If

    End Sub

    Private Sub ViewsPerLevelDataGrid_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles ViewsPerLevelDataGrid.CellMouseDown
        'select multiple cells with same values WHILE Clicking
        If e.ColumnIndex >= 0 Then
            ' The selection is saved at mouse down and mouse up; the value-changed and dirty-state
            ' handlers use its count to decide whether to copy an edit across cells and when to
            ' refresh.
            selected = ViewsPerLevelDataGrid.SelectedCells
        ElseIf e.RowIndex >= 0 Then
            ' A click on a row header (column index below 0) selects the whole row.
            ViewsPerLevelDataGrid.Rows(e.RowIndex).Selected = True
        End If
    End Sub

    Private Sub ViewsPerLevelDataGrid_CellMouseUp(sender As Object, e As DataGridViewCellMouseEventArgs) Handles ViewsPerLevelDataGrid.CellMouseUp
        'select stuff
        If e.ColumnIndex >= 0 Then
            selected = ViewsPerLevelDataGrid.SelectedCells
        End If
    End Sub

    ''' <summary>
    ''' A single-cell edit refreshes at once. With two or more cells selected, the dirty-state
    ''' handler sets each cell in turn, raising this event for each, so the refresh is only flagged
    ''' and later runs on CellLeave.
    ''' </summary>
    Private Sub ViewsPerLevelDataGrid_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles ViewsPerLevelDataGrid.CellValueChanged
        If DoneInitializing = False Then Exit Sub

        If selected Is Nothing Then
            RefreshViewListFromModifiedTemplate()
            ViewsPerLevelDataGrid.Focus()
        Else
            If selected.Count < 2 Then
                RefreshViewListFromModifiedTemplate()
                ViewsPerLevelDataGrid.Focus()
            Else
                NeedsViewsRefreshed = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' While the current cell is being edited with several cells selected, copies its edited value
    ''' into each selected editable cell, then commits the edit. For example, selecting three
    ''' Template1 cells and choosing "Plan" in one sets all three to "Plan".
    ''' </summary>
    Private Sub ViewsPerLevelDataGrid_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles ViewsPerLevelDataGrid.CurrentCellDirtyStateChanged
        'multiple selected boxes should all change at once
        Dim updatedvalue As String = Nothing
        Try
            If selected.Count > 1 Then 'else, don't bother with all this
                Dim d As DataGridView = CType(sender, DataGridView)
                Dim cell As DataGridViewCell = d.CurrentCell
                If cell.RowIndex < 0 Then
                    ' bypass this line of code if the headers are selected
                Else
                    ' A value equal to the stored one leaves updatedvalue as Nothing, so nothing
                    ' is copied.
                    If d.Rows(cell.RowIndex).Cells(cell.ColumnIndex).EditedFormattedValue IsNot Nothing And d.Rows(cell.RowIndex).Cells(cell.ColumnIndex).EditedFormattedValue <> d.Rows(cell.RowIndex).Cells(cell.ColumnIndex).Value Then
                        updatedvalue = d.Rows(cell.RowIndex).Cells(cell.ColumnIndex).EditedFormattedValue
                    End If
                    If updatedvalue IsNot Nothing Then
                        For x As Integer = 0 To selected.Count - 1
                            Try
                                ' Read-only cells are skipped, and the inner Try lets the
                                ' remaining cells update if one assignment fails.
                                If d.Rows(selected(x).RowIndex).Cells(selected(x).ColumnIndex).ReadOnly = False Then
                                    d.Rows(selected(x).RowIndex).Cells(selected(x).ColumnIndex).Value = updatedvalue
                                End If
                            Catch ex As Exception
                                Dim themessage As String = ""
                            End Try
                        Next
                        ' Committing pushes the edited value into the current cell, which raises
                        ' CellValueChanged and, through it, the deferred refresh.
                        ViewsPerLevelDataGrid.CommitEdit(DataGridViewDataErrorContexts.Commit)
                    End If
                End If

            End If
        Catch ex As Exception
            Dim themessage As String = ""
        End Try
    End Sub

    Private Sub ViewsPerLevelDataGrid_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles ViewsPerLevelDataGrid.DataError
        ' Data errors are swallowed, so the grid does not throw or show a dialog for a value it
        ' cannot format or parse.
        e.ThrowException = False
    End Sub

    Private Sub ViewsPerLevelDataGrid_RowHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles ViewsPerLevelDataGrid.RowHeaderMouseClick
        ' Ending the edit commits any pending value before the row selection takes effect.
        ViewsPerLevelDataGrid.EndEdit()
        ViewsPerLevelDataGrid.Focus()
    End Sub

    Private Sub ViewsPerLevelDataGrid_RowsRemoved(sender As Object, e As DataGridViewRowsRemovedEventArgs) Handles ViewsPerLevelDataGrid.RowsRemoved
        ' Same deferral as the sheet grids: the view list is rebuilt once after the last selected
        ' row is removed.
        If ViewsPerLevelDataGrid.SelectedRows.Count = 0 OrElse (ViewsPerLevelDataGrid.SelectedRows.Count = 1 AndAlso ViewsPerLevelDataGrid.SelectedRows(0).IsNewRow) Then
            RefreshViewListFromModifiedTemplate()
        End If
    End Sub


#End Region

End Class
