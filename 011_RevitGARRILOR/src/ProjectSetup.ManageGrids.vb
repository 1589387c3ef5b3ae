' Event handlers for the ProjectSetup form. They reload room numbers and names from an Excel
' workbook into the unplaced rooms grid, switch the active template, and drive editing of the
' views and sheets grids. Both grids follow the same pattern: entering a single cell starts
' editing, and mouse down and up save the current selection. Typing into one of several selected
' cells copies the value to every editable selected cell, and changed cells turn red while the
' apply and discard buttons are highlighted. The shared DoneInitializing flag is cleared around
' changes made by code so that gated handlers ignore them.
Imports System.Windows.Forms
Imports System.IO
Imports Microsoft.Office.Interop
Imports System.ComponentModel
Imports System.Windows.Forms.ComponentModel.Com2Interop

Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

    Private Sub ReloadRoomsFromExcelButton_Click(sender As Object, e As EventArgs) Handles ReloadRoomsFromExcelButton.Click
        Dim ExcelIsOpen As Boolean = False
        Try
            ' The workbook path is fixed under the user's Documents folder; CreateDirectory makes
            ' sure the folder exists before Excel is asked to open the file.
            Dim docsfolder As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            Dim myfolder As String = docsfolder & "\BradeRia Files\"
            My.Computer.FileSystem.CreateDirectory(myfolder)
            Dim myfile As String = myfolder & "RoomsToCreate.xlsx"
            Dim ws As Excel.Worksheet
            Dim mainsheet As Excel.Worksheet
            Dim i As Integer
            Dim y As Integer
            Dim start As Integer = 2

            ' Clearing the grid raises change events, so DoneInitializing is lowered meanwhile to
            ' keep handlers gated on it from treating the clear as user edits.
            DoneInitializing = False
            UnplacedRoomsDataGrid.Rows.Clear()
            DoneInitializing = True

            InitializeExcel(myfile, True, Excel.XlWindowState.xlMinimized, True)
            ' Set only after InitializeExcel returns, so the outer Catch closes Excel only when it
            ' was actually opened.
            ExcelIsOpen = True

            For Each ws In mExcelWorkbook.Worksheets
                If ws.Name = "Sheet1" Then mainsheet = ws
            Next

            ' If no worksheet is current after opening, the first worksheet in the workbook is
            ' used.
            If mExcelWorksheet Is Nothing Then
                For Each ws In mExcelWorkbook.Worksheets
                    mExcelWorksheet = ws
                    Exit For
                Next
            End If

            i = 0
            y = 0
            start = 2
            ' Read errors are caught here so that Excel is still restored and closed below rather
            ' than left open.
            Try
                ' Row 1 is a header; reading starts at row 2 (y + start). With y = 0 it reads
                ' A2/B2, then A3/B3, and so on, stopping at the first row where both columns are
                ' empty.
                Do While mExcelWorksheet.Range("A" & y + start).Value IsNot Nothing Or mExcelWorksheet.Range("B" & y + start).Value IsNot Nothing
                    Dim rmnum As String = ""
                    If mExcelWorksheet.Range("A" & y + start).Value IsNot Nothing Then rmnum = mExcelWorksheet.Range("A" & y + start).Value.ToString
                    Dim rmname As String = ""
                    If mExcelWorksheet.Range("B" & y + start).Value IsNot Nothing Then rmname = mExcelWorksheet.Range("B" & y + start).Value.ToString
                    ' A cell can hold a value whose text is empty, which passes the Nothing test
                    ' above; this catches that case so the loop still ends on a blank row.
                    If rmnum = "" And rmname = "" Then Exit Do
                    Dim RoomInfo As SheetInfoToCreate
                    RoomInfo.Number = mExcelWorksheet.Range("A" & y + start).Value
                    RoomInfo.Name = mExcelWorksheet.Range("B" & y + start).Value
                    UnplacedRoomsDataGrid.Rows.Add(RoomInfo.Number, RoomInfo.Name)
                    y += 1
                Loop
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

            ' Screen updating and window visibility are restored before the workbook is closed
            ' without saving.
            mExcelApplication.ScreenUpdating = True
            For Each X As Excel.Window In mExcelWorkbook.Windows
                X.Visible = True
            Next

            CloseExcelWithoutSave()

            ' Brings the form back to the front after Excel has been driven in the background.
            Me.Activate()
            MsgBox("Finished reloading from Excel.", , "Finished Reload")

        Catch ex As Exception
            MsgBox(ex.Message)
            If ExcelIsOpen Then CloseExcelWithoutSave()
        End Try
    End Sub

    Private Sub SelectedTemplateTextBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SelectedTemplateTextBox.SelectedIndexChanged
        ' The selected text is treated as the template file path; the arrays are loaded from it
        ' before the sheet and view lists are rebuilt from those arrays.
        If DoneInitializing Then
            MyFilePath = SelectedTemplateTextBox.Text
            SetTemplateArraysFromExcel(SelectedTemplateTextBox.Text)
            RefreshSheetListFromModifiedTemplate()
            RefreshViewListFromModifiedTemplate()
            ' The flag is lowered while the views tab combo box is set to the same text, so
            ' handlers gated on it do not reload the template a second time.
            DoneInitializing = False
            SelectedTemplateOnViewTabComboBox.Text = SelectedTemplateTextBox.Text
            UpdateIniWithLatestPath(MyFilePath, True)
            DoneInitializing = True
        End If
    End Sub

    Private Sub ManageViewsDataGridView_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles ManageViewsDataGridView.CellContentClick
    End Sub

    Private Sub ManageViewsDataGridView_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles ManageViewsDataGridView.CellEnter
        ' Editing starts immediately only when exactly one cell, and no whole row, is selected;
        ' BeginEdit(True) selects the cell's existing text.
        If Not DoneInitializing Then Exit Sub
        If ManageViewsDataGridView.SelectedRows.Count = 0 And ManageViewsDataGridView.SelectedCells.Count = 1 Then ManageViewsDataGridView.BeginEdit(True)
    End Sub

    Private Sub ManageViewsDataGridView_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles ManageViewsDataGridView.CellMouseDown
        ' Saves the selection at mouse down so the dirty-state handler knows which cells should
        ' receive a typed value.
        selected = ManageViewsDataGridView.SelectedCells
    End Sub

    Private Sub ManageViewsDataGridView_CellMouseUp(sender As Object, e As DataGridViewCellMouseEventArgs) Handles ManageViewsDataGridView.CellMouseUp
        selected = ManageViewsDataGridView.SelectedCells
    End Sub

    Private Sub ManageViewsDataGridView_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles ManageViewsDataGridView.CellValueChanged
        If Not DoneInitializing Then Exit Sub
        ' Only user edits reach here, because of the flag check above.
        Dim mDataGridviewChangedCell As DataGridViewCell = ManageViewsDataGridView.Rows(e.RowIndex).Cells(e.ColumnIndex)
        If mDataGridviewChangedCell Is Nothing Then Exit Sub
        ' Red text marks a cell as changed but not yet applied; the button colours signal that
        ' there are pending changes.
        mDataGridviewChangedCell.Style.ForeColor = System.Drawing.Color.Red
        ManageViewsDiscardButton.BackColor = Color.LightPink
        ManageViewsApplyChangesButton.BackColor = Color.LightGreen
    End Sub

    Private Sub ManageViewsDataGridView_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles ManageViewsDataGridView.CurrentCellDirtyStateChanged
        Try
            ' Copying only happens when more than one cell was selected by mouse; a single-cell
            ' edit goes through the normal CellValueChanged path.
            If selected.Count > 1 Then
                Dim dataGridView As DataGridView = CType(sender, DataGridView)
                Dim cell As DataGridViewCell = dataGridView.CurrentCell
                If cell.RowIndex < 0 Then Exit Sub
                Dim newValue As String
                ' newValue is set only when the edited text differs from the stored value;
                ' otherwise it stays Nothing and nothing is copied.
                If dataGridView.Rows(cell.RowIndex).Cells(cell.ColumnIndex).EditedFormattedValue IsNot Nothing And dataGridView.Rows(cell.RowIndex).Cells(cell.ColumnIndex).EditedFormattedValue <> dataGridView.Rows(cell.RowIndex).Cells(cell.ColumnIndex).Value Then newValue = dataGridView.Rows(cell.RowIndex).Cells(cell.ColumnIndex).EditedFormattedValue
                If newValue IsNot Nothing Then
                    ' Example: three cells selected and "A101" typed in the current one, so each
                    ' non-read-only selected cell gets "A101" in red. Each cell has its own Try so
                    ' one failing cell does not stop the rest.
                    For i = 0 To selected.Count - 1
                        Try
                            If Not dataGridView.Rows(selected(i).RowIndex).Cells(selected(i).ColumnIndex).ReadOnly Then
                                dataGridView.Rows(selected(i).RowIndex).Cells(selected(i).ColumnIndex).Value = newValue
                                dataGridView.Rows(selected(i).RowIndex).Cells(selected(i).ColumnIndex).Style.ForeColor = System.Drawing.Color.Red
                                ManageViewsDiscardButton.BackColor = Color.LightPink
                                ManageViewsApplyChangesButton.BackColor = Color.LightGreen
                            End If
                        Catch ex As Exception
                            Dim teststring As String = ""
                        End Try
                    Next
                    ' Commits the current cell's edit so the typed value is pushed into the cell.
                    ManageViewsDataGridView.CommitEdit(DataGridViewDataErrorContexts.Commit)
                End If
            End If
        Catch ex As Exception
            Dim teststring As String = ""
        End Try
    End Sub

    Private Sub ManageViewsDataGridView_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles ManageViewsDataGridView.DataError
        ' Prevents the grid's default error dialog when a cell value cannot be formatted or
        ' parsed.
        e.ThrowException = False
    End Sub

    Private Sub ManageViewsDataGridView_RowHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles ManageViewsDataGridView.RowHeaderMouseClick
        ' Ends any in-progress cell edit before a row-header click, so the click selects the row
        ' instead of leaving a cell in edit mode.
        ManageViewsDataGridView.EndEdit()
        ManageViewsDataGridView.Focus()
    End Sub

    Private Sub ManageSheetsDataGridView_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles ManageSheetsDataGridView.CellContentClick
    End Sub

    ''' <summary>
    ''' Same single-cell edit rule as the views grid.
    ''' </summary>
    Private Sub ManageSheetsDataGridView_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles ManageSheetsDataGridView.CellEnter
        If Not DoneInitializing Then Exit Sub
        If ManageSheetsDataGridView.SelectedRows.Count = 0 And ManageSheetsDataGridView.SelectedCells.Count = 1 Then ManageSheetsDataGridView.BeginEdit(True)
    End Sub

    Private Sub ManageSheetsDataGridView_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles ManageSheetsDataGridView.CellMouseDown
        ' Selection saved for the sheets grid's dirty-state handler, as for the views grid.
        selectedSheetcells = ManageSheetsDataGridView.SelectedCells
    End Sub

    Private Sub ManageSheetsDataGridView_CellMouseUp(sender As Object, e As DataGridViewCellMouseEventArgs) Handles ManageSheetsDataGridView.CellMouseUp
        selectedSheetcells = ManageSheetsDataGridView.SelectedCells
    End Sub

    Private Sub ManageSheetsDataGridView_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles ManageSheetsDataGridView.CellValueChanged
        If DoneInitializing Then
            ' Negative indices come from header cells, which are skipped.
            If e.RowIndex >= 0 And e.ColumnIndex >= 0 Then
                Dim mDataGridviewChangedCell As DataGridViewCell = ManageSheetsDataGridView.Rows(e.RowIndex).Cells(e.ColumnIndex)
                If mDataGridviewChangedCell Is Nothing Then Exit Sub
                mDataGridviewChangedCell.Style.ForeColor = System.Drawing.Color.Red
                ManageSheetsDiscardButton.BackColor = Color.LightPink
                ManageSheetsApplyChangesButton.BackColor = Color.LightGreen
            End If
        End If
    End Sub

    Private Sub ManageSheetsDataGridView_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles ManageSheetsDataGridView.CurrentCellDirtyStateChanged
        Try
            ' Same multi-cell copy as the views grid: the edited value of the current cell is
            ' written to every editable cell saved in selectedSheetcells, then committed.
            If selectedSheetcells.Count > 1 Then
                Dim dataGridView As DataGridView = CType(sender, DataGridView)
                Dim cell As DataGridViewCell = dataGridView.CurrentCell
                If cell.RowIndex < 0 Then Exit Sub
                Dim newValue As String
                If dataGridView.Rows(cell.RowIndex).Cells(cell.ColumnIndex).EditedFormattedValue IsNot Nothing And dataGridView.Rows(cell.RowIndex).Cells(cell.ColumnIndex).EditedFormattedValue <> dataGridView.Rows(cell.RowIndex).Cells(cell.ColumnIndex).Value Then newValue = dataGridView.Rows(cell.RowIndex).Cells(cell.ColumnIndex).EditedFormattedValue
                If newValue IsNot Nothing Then
                    For i = 0 To selectedSheetcells.Count - 1
                        Try
                            If Not dataGridView.Rows(selectedSheetcells(i).RowIndex).Cells(selectedSheetcells(i).ColumnIndex).ReadOnly Then
                                dataGridView.Rows(selectedSheetcells(i).RowIndex).Cells(selectedSheetcells(i).ColumnIndex).Value = newValue
                                dataGridView.Rows(selectedSheetcells(i).RowIndex).Cells(selectedSheetcells(i).ColumnIndex).Style.ForeColor = System.Drawing.Color.Red
                                ManageSheetsDiscardButton.BackColor = Color.LightPink
                                ManageSheetsApplyChangesButton.BackColor = Color.LightGreen
                            End If
                        Catch ex As Exception
                            Dim teststring As String = ""
                        End Try
                    Next
                    ManageSheetsDataGridView.CommitEdit(DataGridViewDataErrorContexts.Commit)
                End If
            End If
        Catch ex As Exception
            Dim teststring As String = ""
        End Try
    End Sub

    Private Sub ManageSheetsDataGridView_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles ManageSheetsDataGridView.DataError
        ' Suppresses the grid's default data error dialog, as for the views grid.
        e.ThrowException = False
    End Sub

    Private Sub ManageSheetsDataGridView_RowHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles ManageSheetsDataGridView.RowHeaderMouseClick
        ManageSheetsDataGridView.EndEdit()
        ManageSheetsDataGridView.Focus()
    End Sub

    Private Sub ManageViewsDiscardButton_Click(sender As Object, e As EventArgs) Handles ManageViewsDiscardButton.Click
        ' Discarding rebuilds the views list from the project, which drops unapplied edits. The
        ' checkbox state is passed so the same viewport-location layout is used.
        RefreshProjectViewsLists(ManageViewportLocationsCheckBox.Checked)
    End Sub

    Private Sub ManageViewportLocationsCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles ManageViewportLocationsCheckBox.CheckedChanged
        If Not DoneInitializing Then Exit Sub
        ' Scale factors for the fixed pixel offsets below. At 144 DPI both become 1.5; at 96 DPI
        ' or lower they stay 1.
        Dim resolutionx As Double = 1
        Dim resolutiony As Double = 1
        Using formGraphics As Graphics = Me.CreateGraphics
            Dim dpiX As Double = formGraphics.DpiX
            Dim dpiY As Double = formGraphics.DpiY
            If dpiX > 96 Or dpiY > 96 Then
                resolutionx = dpiX / 96
                resolutiony = dpiY / 96
            End If
        End Using

        ' Both lists are rebuilt in the mode chosen by the checkbox before the layout changes.
        RefreshProjectViewsLists(ManageViewportLocationsCheckBox.Checked)
        RefreshLinkedViewsLists(ManageViewportLocationsCheckBox.Checked)

        If ManageViewportLocationsCheckBox.Checked Then
            ComputeSelectedButton.Visible = False
            ' With locations shown, the offset is larger, leaving room for the linked viewports
            ' grid. Example: at 144 DPI the width is the form width minus 597 × 1.5 = 895.5
            ' pixels.
            ManageViewsDataGridView.Width = Me.Width - 597 * resolutionx
        Else
            ComputeSelectedButton.Visible = True
            ManageViewsDataGridView.Width = Me.Width - 307 * resolutionx
        End If


        ' The linked viewports grid, its label and the paste controls appear only in
        ' viewport-location mode.
        LinkedViewportsDataGridView.Visible = ManageViewportLocationsCheckBox.Checked
        LinkedViewportsLabel.Visible = ManageViewportLocationsCheckBox.Checked
        ManageViewsPasteXYButton.Visible = ManageViewportLocationsCheckBox.Checked
        ManageviewspasteLabel.Visible = ManageViewportLocationsCheckBox.Checked
    End Sub

    Private Sub ManageViewsPasteXYButton_Click(sender As Object, e As EventArgs) Handles ManageViewsPasteXYButton.Click
        ' Fallback column positions for X and Y, used when no column named
        ' ManageViewsGridViewportX is found. Y is always taken as the column right after X.
        Dim xindex As Integer = 9
        Dim yindex As Integer = 10

        Dim column As DataGridViewColumn = ManageViewsDataGridView.Columns.Item("ManageViewsGridViewportX")
        If column IsNot Nothing Then
            xindex = column.Index
            yindex = xindex + 1
        End If

        Dim xvalue As Double = 0
        Dim yvalue As Double = 0
        ' X and Y are read from cells 3 and 4 of the first selected linked viewport row and
        ' converted to Double on assignment.
        If LinkedViewportsDataGridView.SelectedRows.Count > 0 Then
            xvalue = LinkedViewportsDataGridView.SelectedRows(0).Cells(3).Value
            yvalue = LinkedViewportsDataGridView.SelectedRows(0).Cells(4).Value
        Else
            MsgBox("Please select a linked viewport to copy values.", , "No Linked Viewport Selected")
            Exit Sub
        End If

        ' Every row that contains a selected cell gets both values, whatever column the cell is
        ' in. Several selected cells in one row write the same values again.
        For Each cell As DataGridViewCell In ManageViewsDataGridView.SelectedCells
            ManageViewsDataGridView.Rows(cell.RowIndex).Cells(xindex).Value = xvalue
            ManageViewsDataGridView.Rows(cell.RowIndex).Cells(xindex).Style.ForeColor = Color.Red
            ManageViewsDataGridView.Rows(cell.RowIndex).Cells(yindex).Value = yvalue
            ManageViewsDataGridView.Rows(cell.RowIndex).Cells(yindex).Style.ForeColor = Color.Red
        Next
        MsgBox("Done copying values.", , "Copy Values")
    End Sub

End Class
