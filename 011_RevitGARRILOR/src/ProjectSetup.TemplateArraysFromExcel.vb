' Fills the project setup form from an Excel workbook. It first gathers view template names from
' the open Revit document. It then reads four fixed column blocks of the worksheet named Sheet2
' into the ViewsPerProject, ViewsPerLevel, SheetsPerProject and SheetsPerLevel lists, and mirrors
' each row into the matching grid. Template names found in the workbook are merged into
' CurrentListOfViewTemplates, which feeds the combo box columns of the view grids and of
' ViewsToCreateDataGrid. While rows are reset, DoneInitializing is false, so the CellEnter
' handlers further down ignore programmatic changes. Excel is closed without saving once reading
' ends; after an outer failure it is closed only if it had been opened.
Imports Microsoft.Office.Interop
Imports Autodesk.Revit.DB

Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the four lists, their grids and the template name list from scratch rather than
    ''' appending to them. ExcelPathToUse is handed unchanged to InitializeExcel.
    ''' </summary>
    Private Sub SetTemplateArraysFromExcel(ByVal ExcelPathToUse As String)
        ' Progress marker shown as the Error ID in every failure message. It is "0.0" before any
        ' reading, "1.n" while reading project sheet row n, "2.00" between the sheet loops and
        ' "2.n" for level sheet row n. The view loops do not change it, so a failure there reports
        ' the last value set by the sheet loops.
        Dim CurrentError As String = "0.0"
        ' Set only after InitializeExcel returns, so the outer Catch closes Excel only when it was
        ' actually opened.
        Dim ExcelIsOpen As Boolean = False

        Try
            ' Paired with SetDataGridViewsBackToDynamic on both the success path and the outer
            ' Catch, so the grids do not stay in the static state.
            SetDataGridViewstoStaticTemprorarily()

            ' The list is refilled from the document's templates first and workbook names are
            ' appended later, so document templates come first in every combo box.
            CurrentListOfViewTemplates.Clear()

            ' Collects elements of the Views category and keeps only View instances flagged as
            ' templates, storing just their names.
            Dim collector As FilteredElementCollector = New FilteredElementCollector(MyDoc)
            Dim viewFilter As ElementCategoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_Views)

            Dim elements As ICollection(Of Element) = collector.WherePasses(viewFilter).ToElements()

            For Each collectorObj As Element In elements
                If TypeOf collectorObj Is View Then
                    Dim collectorView As View = TryCast(collectorObj, View)

                    If collectorView.IsTemplate Then
                        CurrentListOfViewTemplates.Add(collectorView.Name)
                    End If

                End If

            Next


            ' New list instances replace the old ones rather than clearing them, so any other
            ' reference to the previous lists keeps its old contents.
            ViewsPerLevel = New List(Of ViewInfoToCreate)
            ViewsPerProject = New List(Of ViewInfoToCreate)

            SheetsPerLevel = New List(Of SheetInfoToCreate)
            SheetsPerProject = New List(Of SheetInfoToCreate)


            ' The grids are hidden while their rows are cleared, and DoneInitializing is false
            ' during the clear. CellEnter events raised by the clear therefore exit early instead
            ' of starting an edit.
            ViewsPerLevelDataGrid.Visible = False
            ViewsPerProjectDataGrid.Visible = False
            SheetsPerLevelDataGrid.Visible = False
            SheetsPerProjectDataGrid.Visible = False

            DoneInitializing = False
            ViewsPerLevelDataGrid.Rows.Clear()
            ViewsPerProjectDataGrid.Rows.Clear()
            SheetsPerLevelDataGrid.Rows.Clear()
            SheetsPerProjectDataGrid.Rows.Clear()
            DoneInitializing = True

            ViewsPerLevelDataGrid.Visible = True
            ViewsPerProjectDataGrid.Visible = True
            SheetsPerLevelDataGrid.Visible = True
            SheetsPerProjectDataGrid.Visible = True

            Dim CurrentDataXL As Excel.Worksheet
            Dim currentWorksheet As Excel.Worksheet = Nothing

            Dim ExcelPath As String = ExcelPathToUse

            ' Opens the workbook at the given path. The flag is set right after, so cleanup knows
            ' Excel must be closed.
            InitializeExcel(ExcelPath, True, Excel.XlWindowState.xlMinimized, True)
            ExcelIsOpen = True

            ' Picks the worksheet named Sheet2 as the data source for every block read below.
            ' Excel sheet names are unique within a workbook, so at most one sheet matches.
            For Each currentWorksheet_Loopvariable As Excel.Worksheet In mExcelWorkbook.Worksheets
                currentWorksheet = currentWorksheet_Loopvariable
                If currentWorksheet.Name = "Sheet2" Then     'Hard-coded from Template - Ugly but we don't care.
                    CurrentDataXL = currentWorksheet
                End If
            Next

            ' Falls back to the first worksheet for mExcelWorksheet only when that field is still
            ' unset. The reading below uses CurrentDataXL, not this field.
            If mExcelWorksheet Is Nothing Then
                For Each currentWorksheet_Loopvariable As Excel.Worksheet In mExcelWorkbook.Worksheets
                    currentWorksheet = currentWorksheet_Loopvariable
                    mExcelWorksheet = currentWorksheet
                    Exit For
                Next
            End If

            Dim NextLevel As Integer = 0
            Dim NextRow As Integer = 0

            Dim LineStartToBeStandard As Integer = 5
            ' Data rows start at row 3 in every column block, and NextRow is the zero-based
            ' offset. For NextRow = 0, the address "S" & 0 + 3 becomes "S3", because + binds
            ' tighter than &.
            Dim TemplateStartRowToBe As Integer = 3

            ' Each of the two inner Try blocks reports its own failure and lets execution
            ' continue. A broken sheet block still lets the view blocks load, and the grids keep
            ' whatever rows were read before the error.
            Try
                'Project Level Views and Sheets
                Do While CStr(CurrentDataXL.Range("S" & NextRow + TemplateStartRowToBe).Value) <> "" 'Hard-coded from Template - Ugly but we don't care.
                    ' Project sheets use column S for the number and T for the name. The loop
                    ' stops at the first row whose S cell is empty, because VB's string comparison
                    ' treats Nothing and "" alike.
                    CurrentError = "1." & NextRow.ToString

                    Dim tempSheetInfo As SheetInfoToCreate
                    tempSheetInfo.Number = CStr(CurrentDataXL.Range("S" & NextRow + TemplateStartRowToBe).Value) 'Hard-coded from Template - Ugly but we don't care.
                    tempSheetInfo.Name = CStr(CurrentDataXL.Range("T" & NextRow + TemplateStartRowToBe).Value) 'Hard-coded from Template - Ugly but we don't care.

                    SheetsPerProject.Add(tempSheetInfo)

                    ' The grid row is a copy of the list entry. Later edits in the grid are not
                    ' written back to the list by this method.
                    SheetsPerProjectDataGrid.Rows.Add({tempSheetInfo.Number, tempSheetInfo.Name})

                    NextRow = NextRow + 1
                Loop

                ' Resets the offset so the level sheet block also starts at row 3.
                CurrentError = "2.00"
                NextRow = 0


                'Begin Extract of Sheet Table
                Do While CStr(CurrentDataXL.Range("V" & NextRow + TemplateStartRowToBe).Value) <> "" 'Hard-coded from Template - Ugly but we don't care.
                    ' Level sheets use column V for the number and W for the name, with the same
                    ' stop rule on an empty V cell.
                    CurrentError = "2." & NextRow.ToString

                    'Now Read and save the data to the Array.
                    Dim tempSheetInfo As SheetInfoToCreate
                    tempSheetInfo.Number = CStr(CurrentDataXL.Range("V" & NextRow + TemplateStartRowToBe).Value) 'Hard-coded from Template - Ugly but we don't care.
                    tempSheetInfo.Name = CStr(CurrentDataXL.Range("W" & NextRow + TemplateStartRowToBe).Value) 'Hard-coded from Template - Ugly but we don't care.

                    SheetsPerLevel.Add(tempSheetInfo)

                    SheetsPerLevelDataGrid.Rows.Add({tempSheetInfo.Number, tempSheetInfo.Name})

                    NextRow = NextRow + 1
                Loop
            Catch ex As Exception
                ' Shown for any failure while reading the two sheet blocks. Execution then
                ' continues to the view blocks.
                MsgBox((("Unable to load templates using Microsoft Excel.  You will be unable to load or save templates until this is resolved.  Use the 'Reset to Preset...' button to verify that your template is not currupted or verify that Microsoft Excel is installed.  Contact support if you continue to receive this error.  Error ID:" & CurrentError) + vbCrLf + vbCrLf + "Error: " + ex.Message), MsgBoxStyle.OkOnly, "Microsoft Excel Missing")
            End Try

            Try

                NextRow = 0


                'Begin Extract of Views Table
                Do While CStr(CurrentDataXL.Range("C" & NextRow + TemplateStartRowToBe).Value) <> "" 'Hard-coded from Template - Ugly but we don't care.

                    'Now Read and save the data to the Array.
                    Dim tempViewInfo As ViewInfoToCreate
                    ' Project views occupy columns C to J: name, sub-discipline override, four
                    ' template names, view type and target sheet number. Reading stops at the
                    ' first empty C cell.
                    tempViewInfo.Name = CStr(CurrentDataXL.Range("C" & NextRow + TemplateStartRowToBe).Value)
                    tempViewInfo.SubDisciplineOverride = CStr(CurrentDataXL.Range("D" & NextRow + TemplateStartRowToBe).Value)
                    tempViewInfo.ViewTemplateName1 = CStr(CurrentDataXL.Range("E" & NextRow + TemplateStartRowToBe).Value) 'Hard-coded from Template - Ugly but we don't care.
                    tempViewInfo.ViewTemplateName2 = CStr(CurrentDataXL.Range("F" & NextRow + TemplateStartRowToBe).Value) 'Hard-coded from Template - Ugly but we don't care.
                    tempViewInfo.ViewTemplateName3 = CStr(CurrentDataXL.Range("G" & NextRow + TemplateStartRowToBe).Value) 'Hard-coded from Template - Ugly but we don't care.
                    tempViewInfo.ViewTemplateName4 = CStr(CurrentDataXL.Range("H" & NextRow + TemplateStartRowToBe).Value) 'Hard-coded from Template - Ugly but we don't care.
                    tempViewInfo.ViewType = CStr(CurrentDataXL.Range("I" & NextRow + TemplateStartRowToBe).Value) 'Hard-coded from Template - Ugly but we don't care.
                    tempViewInfo.PlaceOnSheetNum = CStr(CurrentDataXL.Range("J" & NextRow + TemplateStartRowToBe).Value) 'Hard-coded from Template - Ugly but we don't care.

                    ViewsPerProject.Add(tempViewInfo)


                    ' Each non-Nothing template name from the row is added to the shared list only
                    ' once. This lets the combo boxes offer names that exist only in the workbook,
                    ' as well as the document's own templates.
                    If tempViewInfo.ViewTemplateName1 IsNot Nothing Then
                        If CurrentListOfViewTemplates.Contains(tempViewInfo.ViewTemplateName1) = False Then CurrentListOfViewTemplates.Add(tempViewInfo.ViewTemplateName1)
                    End If
                    If tempViewInfo.ViewTemplateName2 IsNot Nothing Then
                        If CurrentListOfViewTemplates.Contains(tempViewInfo.ViewTemplateName2) = False Then CurrentListOfViewTemplates.Add(tempViewInfo.ViewTemplateName2)
                    End If
                    If tempViewInfo.ViewTemplateName3 IsNot Nothing Then
                        If CurrentListOfViewTemplates.Contains(tempViewInfo.ViewTemplateName3) = False Then CurrentListOfViewTemplates.Add(tempViewInfo.ViewTemplateName3)
                    End If
                    If tempViewInfo.ViewTemplateName4 IsNot Nothing Then
                        If CurrentListOfViewTemplates.Contains(tempViewInfo.ViewTemplateName4) = False Then CurrentListOfViewTemplates.Add(tempViewInfo.ViewTemplateName4)
                    End If

                    ' The template combo columns at indexes 2 to 4 are refilled before each
                    ' Rows.Add, with a leading empty entry. This ensures their items already
                    ' contain this row's names, because a DataGridView rejects a combo cell value
                    ' that is not among its column's items.
                    Dim cboColumn1 As DataGridViewComboBoxColumn = TryCast(ViewsPerProjectDataGrid.Columns(2), DataGridViewComboBoxColumn)
                    If cboColumn1 IsNot Nothing Then
                        cboColumn1.Items.Clear()
                        cboColumn1.Items.Add("")
                        cboColumn1.Items.AddRange(CurrentListOfViewTemplates.ToArray)
                    End If

                    Dim cboColumn2 As DataGridViewComboBoxColumn = TryCast(ViewsPerProjectDataGrid.Columns(3), DataGridViewComboBoxColumn)
                    If cboColumn2 IsNot Nothing Then
                        cboColumn2.Items.Clear()
                        cboColumn2.Items.Add("")
                        cboColumn2.Items.AddRange(CurrentListOfViewTemplates.ToArray)
                    End If

                    Dim cboColumn3 As DataGridViewComboBoxColumn = TryCast(ViewsPerProjectDataGrid.Columns(4), DataGridViewComboBoxColumn)
                    If cboColumn3 IsNot Nothing Then
                        cboColumn3.Items.Clear()
                        cboColumn3.Items.Add("")
                        cboColumn3.Items.AddRange(CurrentListOfViewTemplates.ToArray)
                    End If

                    ' The values are added in the same order as the fields read from columns C to
                    ' J.
                    ViewsPerProjectDataGrid.Rows.Add({tempViewInfo.Name, tempViewInfo.SubDisciplineOverride, tempViewInfo.ViewTemplateName1, tempViewInfo.ViewTemplateName2, tempViewInfo.ViewTemplateName3, tempViewInfo.ViewTemplateName4, tempViewInfo.ViewType, tempViewInfo.PlaceOnSheetNum})

                    NextRow = NextRow + 1
                Loop

                ' Resets the offset for the per-level views. They occupy columns K to R in the
                ' same field order as C to J, and reading stops at the first empty K cell.
                NextRow = 0

                Do While CStr(CurrentDataXL.Range("K" & NextRow + TemplateStartRowToBe).Value) <> "" 'Hard-coded from Template - Ugly but we don't care.

                    'Now Read and save the data to the Array.
                    Dim tempViewInfo As ViewInfoToCreate
                    tempViewInfo.Name = CStr(CurrentDataXL.Range("K" & NextRow + TemplateStartRowToBe).Value)
                    tempViewInfo.SubDisciplineOverride = CStr(CurrentDataXL.Range("L" & NextRow + TemplateStartRowToBe).Value)
                    tempViewInfo.ViewTemplateName1 = CStr(CurrentDataXL.Range("M" & NextRow + TemplateStartRowToBe).Value) 'Hard-coded from Template - Ugly but we don't care.
                    tempViewInfo.ViewTemplateName2 = CStr(CurrentDataXL.Range("N" & NextRow + TemplateStartRowToBe).Value) 'Hard-coded from Template - Ugly but we don't care.
                    tempViewInfo.ViewTemplateName3 = CStr(CurrentDataXL.Range("O" & NextRow + TemplateStartRowToBe).Value) 'Hard-coded from Template - Ugly but we don't care.
                    tempViewInfo.ViewTemplateName4 = CStr(CurrentDataXL.Range("P" & NextRow + TemplateStartRowToBe).Value) 'Hard-coded from Template - Ugly but we don't care.
                    tempViewInfo.ViewType = CStr(CurrentDataXL.Range("Q" & NextRow + TemplateStartRowToBe).Value) 'Hard-coded from Template - Ugly but we don't care.
                    tempViewInfo.PlaceOnSheetNum = CStr(CurrentDataXL.Range("R" & NextRow + TemplateStartRowToBe).Value) 'Hard-coded from Template - Ugly but we don't care.

                    ' Template merging and combo refresh work as in the project view block, here
                    ' applied to ViewsPerLevelDataGrid.
                    ViewsPerLevel.Add(tempViewInfo)

                    If tempViewInfo.ViewTemplateName1 IsNot Nothing Then
                        If CurrentListOfViewTemplates.Contains(tempViewInfo.ViewTemplateName1) = False Then CurrentListOfViewTemplates.Add(tempViewInfo.ViewTemplateName1)
                    End If
                    If tempViewInfo.ViewTemplateName2 IsNot Nothing Then
                        If CurrentListOfViewTemplates.Contains(tempViewInfo.ViewTemplateName2) = False Then CurrentListOfViewTemplates.Add(tempViewInfo.ViewTemplateName2)
                    End If
                    If tempViewInfo.ViewTemplateName3 IsNot Nothing Then
                        If CurrentListOfViewTemplates.Contains(tempViewInfo.ViewTemplateName3) = False Then CurrentListOfViewTemplates.Add(tempViewInfo.ViewTemplateName3)
                    End If
                    If tempViewInfo.ViewTemplateName4 IsNot Nothing Then
                        If CurrentListOfViewTemplates.Contains(tempViewInfo.ViewTemplateName4) = False Then CurrentListOfViewTemplates.Add(tempViewInfo.ViewTemplateName4)
                    End If

                    Dim cboColumn5 As DataGridViewComboBoxColumn = TryCast(ViewsPerLevelDataGrid.Columns(2), DataGridViewComboBoxColumn)
                    If cboColumn5 IsNot Nothing Then
                        cboColumn5.Items.Clear()
                        cboColumn5.Items.Add("")
                        cboColumn5.Items.AddRange(CurrentListOfViewTemplates.ToArray)
                    End If

                    Dim cboColumn6 As DataGridViewComboBoxColumn = TryCast(ViewsPerLevelDataGrid.Columns(3), DataGridViewComboBoxColumn)
                    If cboColumn6 IsNot Nothing Then
                        cboColumn6.Items.Clear()
                        cboColumn6.Items.Add("")
                        cboColumn6.Items.AddRange(CurrentListOfViewTemplates.ToArray)
                    End If

                    Dim cboColumn7 As DataGridViewComboBoxColumn = TryCast(ViewsPerLevelDataGrid.Columns(4), DataGridViewComboBoxColumn)
                    If cboColumn7 IsNot Nothing Then
                        cboColumn7.Items.Clear()
                        cboColumn7.Items.Add("")
                        cboColumn7.Items.AddRange(CurrentListOfViewTemplates.ToArray)
                    End If

                    ViewsPerLevelDataGrid.Rows.Add({tempViewInfo.Name, tempViewInfo.SubDisciplineOverride, tempViewInfo.ViewTemplateName1, tempViewInfo.ViewTemplateName2, tempViewInfo.ViewTemplateName3, tempViewInfo.ViewTemplateName4, tempViewInfo.ViewType, tempViewInfo.PlaceOnSheetNum})

                    NextRow = NextRow + 1
                Loop


                'Update the View Templates
                Dim cboViewTemplatesColumn As DataGridViewComboBoxColumn = TryCast(ViewsToCreateDataGrid.Columns(3), DataGridViewComboBoxColumn)
                ' After both view blocks have run, the template columns at indexes 3 to 5 of
                ' ViewsToCreateDataGrid get the final merged list. That list includes names added
                ' from either block.
                If cboViewTemplatesColumn IsNot Nothing Then
                    cboViewTemplatesColumn.Items.Clear()
                    cboViewTemplatesColumn.Items.Add("")
                    cboViewTemplatesColumn.Items.AddRange(CurrentListOfViewTemplates.ToArray)
                End If
                Dim cboViewTemplatesColumn1 As DataGridViewComboBoxColumn = TryCast(ViewsToCreateDataGrid.Columns(4), DataGridViewComboBoxColumn)
                If cboViewTemplatesColumn1 IsNot Nothing Then
                    cboViewTemplatesColumn1.Items.Clear()
                    cboViewTemplatesColumn1.Items.Add("")
                    cboViewTemplatesColumn1.Items.AddRange(CurrentListOfViewTemplates.ToArray)
                End If
                Dim cboViewTemplatesColumn2 As DataGridViewComboBoxColumn = TryCast(ViewsToCreateDataGrid.Columns(5), DataGridViewComboBoxColumn)
                If cboViewTemplatesColumn2 IsNot Nothing Then
                    cboViewTemplatesColumn2.Items.Clear()
                    cboViewTemplatesColumn2.Items.Add("")
                    cboViewTemplatesColumn2.Items.AddRange(CurrentListOfViewTemplates.ToArray)
                End If

            Catch ex As Exception
                ' Reports a failure in either view block. The lists and grids keep the rows read
                ' before the failure.
                MsgBox((("Unable to load templates using Microsoft Excel.  You will be unable to load or save templates until this is resolved.  Use the 'Reset to Preset...' button to verify that your template is not currupted or verify that Microsoft Excel is installed.  Contact support if you continue to receive this error.  Error ID:" & CurrentError) + vbCrLf + vbCrLf + "Error: " + ex.Message), MsgBoxStyle.OkOnly, "Microsoft Excel Missing")
            End Try

            mExcelApplication.ScreenUpdating = True

            For Each win As Excel.Window In mExcelWorkbook.Windows
                win.Visible = True
            Next

            ' Closes Excel without saving, so nothing done here changes the workbook file.
            Call CloseExcelWithoutSave()

            ' Pairs with the call at the top of the method; the outer Catch makes it too.
            SetDataGridViewsBackToDynamic()
            ' Returns focus to this form after Excel has been shown and closed.
            Call Me.Activate()

        Catch ex As Exception
            ' Reached when a step outside the inner Try blocks fails, such as the Revit
            ' collection, InitializeExcel or closing Excel.
            MsgBox((("Unable to load templates using Microsoft Excel.  You will be unable to load or save templates until this is resolved.  Use the 'Reset to Preset...' button to verify that your template is not currupted or verify that Microsoft Excel is installed.  Contact support if you continue to receive this error.  Error ID:" & CurrentError) + vbCrLf + vbCrLf + "Error: " + ex.Message), MsgBoxStyle.OkOnly, "Microsoft Excel Missing")
            ' Excel is closed only if InitializeExcel had returned, while the grids are returned
            ' to dynamic mode in either case.
            If ExcelIsOpen Then CloseExcelWithoutSave()
            SetDataGridViewsBackToDynamic()
        End Try

    End Sub

    Private Sub LevelDataGrid_CellEndEdit(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles LevelDataGrid.CellEndEdit

    End Sub

    ''' <summary>
    ''' Opens edit mode as soon as a single cell is entered, so the user can type without a second
    ''' click. The handler does nothing while DoneInitializing is false during programmatic row
    ''' changes.
    ''' </summary>
    Private Sub LevelDataGrid_CellEnter(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles LevelDataGrid.CellEnter
        If Not DoneInitializing Then
            Exit Sub
        End If
        ' Requiring zero selected rows skips the case where a whole row is selected.
        ' BeginEdit(True) selects the cell's existing content.
        If (LevelDataGrid.SelectedRows.Count = 0 And LevelDataGrid.SelectedCells.Count = 1) Then
            Call LevelDataGrid.BeginEdit(True)
        End If
    End Sub

    ''' <summary>
    ''' Clicking a row header commits any pending cell edit and moves focus back to the grid.
    ''' </summary>
    Private Sub LevelDataGrid_RowHeaderMouseClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles LevelDataGrid.RowHeaderMouseClick
        Call LevelDataGrid.EndEdit()
        Call LevelDataGrid.Focus()
    End Sub

    ''' <summary>
    ''' Gives the per-level sheets grid the same single-cell edit behaviour, with the same
    ''' DoneInitializing guard.
    ''' </summary>
    Private Sub SheetsPerLevelDataGrid_CellEnter(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles SheetsPerLevelDataGrid.CellEnter
        If Not DoneInitializing Then
            Exit Sub
        End If
        If (SheetsPerLevelDataGrid.SelectedRows.Count = 0 And SheetsPerLevelDataGrid.SelectedCells.Count = 1) Then
            Call SheetsPerLevelDataGrid.BeginEdit(True)
        End If
    End Sub

    Private Sub SheetsPerLevelDataGrid_RowHeaderMouseClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles SheetsPerLevelDataGrid.RowHeaderMouseClick
        Call SheetsPerLevelDataGrid.EndEdit()
        Call SheetsPerLevelDataGrid.Focus()
    End Sub

    ''' <summary>
    ''' Gives the project sheets grid the same single-cell edit behaviour, with the same
    ''' DoneInitializing guard.
    ''' </summary>
    Private Sub SheetsPerProjectDataGrid_CellEnter(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles SheetsPerProjectDataGrid.CellEnter
        If Not DoneInitializing Then
            Exit Sub
        End If
        If (SheetsPerProjectDataGrid.SelectedRows.Count = 0 And SheetsPerProjectDataGrid.SelectedCells.Count = 1) Then
            Call SheetsPerProjectDataGrid.BeginEdit(True)
        End If
    End Sub

    Private Sub SheetsPerProjectDataGrid_RowHeaderMouseClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles SheetsPerProjectDataGrid.RowHeaderMouseClick
        Call SheetsPerProjectDataGrid.EndEdit()
        Call SheetsPerProjectDataGrid.Focus()
    End Sub

    ''' <summary>
    ''' Gives the sheets-to-create grid the same single-cell edit behaviour, with the same
    ''' DoneInitializing guard.
    ''' </summary>
    Private Sub SheetsToCreateDataGrid_CellEnter(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles SheetsToCreateDataGrid.CellEnter
        If Not DoneInitializing Then
            Exit Sub
        End If
        If (SheetsToCreateDataGrid.SelectedRows.Count = 0 And SheetsToCreateDataGrid.SelectedCells.Count = 1) Then
            Call SheetsToCreateDataGrid.BeginEdit(True)
        End If
    End Sub

    ''' <summary>
    ''' Commits the pending edit when a row header is clicked. Unlike the other row header handlers,
    ''' this one does not move focus to the grid.
    ''' </summary>
    Private Sub SheetsToCreateDataGrid_RowHeaderMouseClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles SheetsToCreateDataGrid.RowHeaderMouseClick
        Call SheetsToCreateDataGrid.EndEdit()
    End Sub


End Class
