' Event handlers for the project setup form's view and sheet management grids: reloading view rows
' from an Excel workbook, find/replace on view names, deleting selected views, and discarding or
' applying pending sheet edits. Grid cells whose fore colour is Red are pending edits. The Excel
' reload sets that marker, and the sheet apply handler reads it, writes each red cell to the Revit
' model, then clears it. Model changes run inside Transactions on MyDoc, and the lists are rebuilt
' afterwards through RefreshProjectViewsLists or RefreshCurrentSheetsLists. Long loops report
' through the shared bottom progress bar, and the Excel reload also polls the shared HasCancelled
' flag.
Imports System.Drawing.Color
Imports System.Net.Mail
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ProgressBar
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Events
Imports Autodesk.Revit.UI.Selection
Imports System.Linq
Imports System.String
Imports Autodesk.Revit.DB.Mechanical
Imports Microsoft.Office.Interop

Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copies values from ManageViews.xlsx, or the last used view file, into matching grid rows
    ''' without touching the model. Excel rows are matched to grid rows by the element id in Excel
    ''' column A and grid column 0. Reading starts at Excel row 2 and stops at the first empty or
    ''' unreadable id. Changed cells are marked Red so that 'Apply Changes' picks them up, and Excel
    ''' is closed without saving afterwards.
    ''' </summary>
    Private Sub ManageViewsReloadExcelButton_Click(sender As Object, e As EventArgs) Handles ManageViewsReloadExcelButton.Click
        Try

            Dim MyDocumentsFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            Dim MyBradeRiaFolder As String = MyDocumentsFolder & "\BradeRia Files\"
            ' The folder is created on every run, which is harmless when it already exists, so the
            ' default workbook path always has a parent folder.
            My.Computer.FileSystem.CreateDirectory(MyBradeRiaFolder)
            Dim ExcelFilePath As String = MyBradeRiaFolder & "ManageViews.xlsx"
            ' A non-empty LastUsedViewFilePath overrides the default workbook path.
            If LastUsedViewFilePath <> "" Then
                ExcelFilePath = LastUsedViewFilePath
            End If
            InitializeExcel(ExcelFilePath, True, Excel.XlWindowState.xlMinimized, True)

            Dim GoodWorksheet As Excel.Worksheet
            Dim Wsh As Excel.Worksheet
            For Each Wsh In mExcelWorkbook.Worksheets
                If Wsh.Name = "Sheet1" Then
                    GoodWorksheet = Wsh
                End If
            Next

            ' When no worksheet has been chosen yet, the first worksheet in the workbook is used,
            ' whatever its name.
            If mExcelWorksheet Is Nothing Then
                ' find the first worksheet, whatever it is...
                For Each Wsh In mExcelWorkbook.Worksheets

                    mExcelWorksheet = Wsh
                    Exit For
                Next
            End If

            ' The grid is switched to static mode for the bulk update and restored by
            ' SetDataGridViewsBackToDynamic after the loop. Errors inside the import are caught by
            ' the inner Try, so that restore still runs.
            SetDataGridViewstoStaticTemprorarily()

            Dim iSn As Integer = 0
            Dim iRn As Integer = 0
            ' Excel row 1 is a header, so data row iRn lives at Excel row iRn + 2. For example,
            ' iRn = 0 reads row 2.
            Dim xRowOffset = 2

            Try

                ProgressBottomLabel.Text = "Importing Data.."
                ' The bar is sized by the grid and advances only when an Excel row finds its grid
                ' row, so it stops short when some ids are missing from the grid.
                ProgressBarBottom.Maximum = ManageViewsDataGridView.Rows.Count
                ProgressBarBottom.Value = 0
                ProgressBottomLabel.Visible = True
                ProgressBarBottom.Visible = True
                ProgressBottomLabel.Refresh()
                ProgressCancelButton.Visible = True

                ' Loops until column A is empty. The checks below also stop on a value that cannot
                ' be read or that converts to empty text.
                While (mExcelWorksheet.Range("A" & iRn + xRowOffset).Value IsNot Nothing)
                    Dim temp As String = ""
                    Dim colChar As String
                    Try
                        temp = mExcelWorksheet.Range("A" & iRn + xRowOffset).Value.ToString()
                    Catch ex As Exception
                        Exit While
                    End Try
                    If temp = "" Then
                        Exit While
                    End If

                    ' HasCancelled is polled before each Excel row and before each grid row. It is
                    ' reset to False once the import ends.
                    If HasCancelled Then
                        MsgBox("User Cancelled.", , "User Cancelled")
                        ProgressCancelButton.Visible = False
                        Exit While
                    End If

                    ' Linear search: each Excel row scans the grid from the top, so the work grows
                    ' with Excel rows times grid rows. Only the first grid row with the same id is
                    ' updated.
                    For Each row As DataGridViewRow In ManageViewsDataGridView.Rows
                        If HasCancelled Then
                            ProgressCancelButton.Visible = False
                            Exit For
                        End If

                        If (row.Cells(0).Value.ToString() = temp) Then

                            ProgressBarBottom.Value += 1
                            ' Repainting and pumping messages on every fifth matched row keeps the
                            ' form responsive and lets the cancel button be handled, without
                            ' paying that cost on every row.
                            If ProgressBarBottom.Value Mod 5 = 0 Then
                                ProgressBarBottom.Refresh()
                                Application.DoEvents()
                            End If

                            ' Grid column k maps to Excel column letter k+1, so 1 maps to B and 15
                            ' maps to P. Grid columns 5 and 6 (Excel F and G) are skipped and
                            ' never imported.
                            For xColIndex As Integer = 1 To 15

                                Select Case xColIndex
                                    Case 1
                                        colChar = "B"
                                    Case 2
                                        colChar = "C"
                                    Case 3
                                        colChar = "D"
                                    Case 4
                                        colChar = "E"
                                    Case 5
                                        Continue For
                                    Case 6
                                        Continue For
                                    Case 7
                                        colChar = "H"
                                    Case 8
                                        colChar = "I"
                                    Case 9
                                        colChar = "J"
                                    Case 10
                                        colChar = "K"
                                    Case 11
                                        colChar = "L"
                                    Case 12
                                        colChar = "M"
                                    Case 13
                                        colChar = "N"
                                    Case 14
                                        colChar = "O"
                                    Case 15
                                        colChar = "P"
                                End Select

                                Dim theCell As DataGridViewCell
                                theCell = row.Cells(xColIndex)
                                Dim myValue As String
                                myValue = theCell.EditedFormattedValue
                                Dim excelValue As String
                                ' A blank Excel cell reads as empty text, so it clears any grid
                                ' value that has content.
                                If mExcelWorksheet.Range(colChar & iRn + xRowOffset).Value IsNot Nothing Then
                                    excelValue = mExcelWorksheet.Range(colChar & iRn + xRowOffset).Value.ToString
                                Else
                                    excelValue = ""
                                End If
                                ' Booleans are normalised to the 'True'/'False' text that
                                ' Boolean.ToString gives. This way 'TRUE' typed in Excel does not
                                ' count as a change against a checked box.
                                If excelValue.ToLower = "true" Then
                                    excelValue = "True"
                                End If
                                If excelValue.ToLower = "false" Then
                                    excelValue = "False"
                                End If
                                ' Only differing cells are written. After the assignment the
                                ' formatted value is compared again. A match marks the cell Red as
                                ' a pending edit and tints the discard and apply buttons;
                                ' otherwise the cell's colour is cleared and it is not treated as
                                ' pending.
                                If myValue <> excelValue Then
                                    theCell.Value = excelValue
                                    If theCell.EditedFormattedValue = excelValue Then
                                        theCell.Style.ForeColor = Red

                                        ManageViewsDiscardButton.BackColor = LightPink
                                        ManageViewsApplyChangesButton.BackColor = LightGreen
                                    Else
                                        theCell.Style.ForeColor = Nothing
                                    End If
                                End If
                            Next

                            Exit For
                        End If

                        Next

                        ' iRn advances for every Excel row, matched or not, so Excel rows with no
                        ' grid match are passed over.
                        iRn = iRn + 1
                End While

            Catch ex As Exception

                ' Any error inside the import ends the loop here, but the cleanup below still
                ' runs.
                MsgBox(ex.Message)

            End Try

            SetDataGridViewsBackToDynamic()

            ' The progress UI and the cancel flag are reset so the next long operation starts from
            ' a clean state.
            HasCancelled = False
            ProgressBottomLabel.Text = "Idle..."
            ProgressBarBottom.Value = 0
            ProgressBottomLabel.Visible = False
            ProgressBarBottom.Visible = False
            ProgressCancelButton.Visible = False

            ' Screen updating and window visibility are turned back on before the workbook is
            ' closed without saving, so the reload never writes to the file on disk.
            mExcelApplication.ScreenUpdating = True

            For Each xWindow As Excel.Window In mExcelWorkbook.Windows

                xWindow.Visible = True

            Next

            CloseExcelWithoutSave()
            Activate()
            MsgBox("Finished reloading from Excel." & vbNewLine & vbNewLine & "You must click 'Apply Changes' to affect the Revit model.", , "Finished Reload")

        Catch ex As Exception

            MsgBox(ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Case-insensitive find/replace on the view name in grid column 1 of every row that has at
    ''' least one selected cell, whichever column was selected. ListOfChangedViews ensures each row
    ''' is rewritten only once. Every occurrence is replaced: 'Level 1 - Level Plan', with find
    ''' 'level' and replace 'L', becomes 'L 1 - L Plan'. An empty find text leaves rows unchanged.
    ''' </summary>
    Private Sub ManageViewsReplaceButton_Click(sender As Object, e As EventArgs) Handles ManageViewsReplaceButton.Click
        If ManageViewsDataGridView.SelectedCells.Count > 0 Then
            Dim ListOfChangedViews As New List(Of Integer)

            For Each selectedCell As DataGridViewCell In ManageViewsDataGridView.SelectedCells
                Dim cellText As String = ""

                If ListOfChangedViews.Contains(selectedCell.RowIndex) Then
                    Continue For
                Else
                    cellText = ManageViewsDataGridView.Rows(selectedCell.RowIndex).Cells(1).EditedFormattedValue

                    If ManageViewsFindTextBox.Text <> "" Then

                        ' Start 1 and count -1 make Replace scan the whole string and replace
                        ' every match, and CompareMethod.Text ignores case.
                        ManageViewsDataGridView.Rows(selectedCell.RowIndex).Cells(1).Value = Microsoft.VisualBasic.Strings.Replace(cellText, ManageViewsFindTextBox.Text, ManageViewsReplaceTextBox.Text, 1, -1, CompareMethod.Text)

                        ListOfChangedViews.Add(selectedCell.RowIndex)
                    Else


                    End If

                End If

            Next
        Else

            MsgBox("Select multiple views above first by click-and-drag, CTRL key, or SHIFT key.", , "No Views Selected")
            Exit Sub

        End If


        ' A single selected cell means only one row was touched, so the user is prompted to check
        ' the selection.
        If ManageViewsDataGridView.SelectedCells.Count < 2 Then
            MsgBox("Select additional rows above to include them in Find/Replace." & vbNewLine & vbNewLine & "Done replacing values on SELECTED rows.  Review changes above and click 'Apply Changes' to apply them to the model.", , "Done Replacing Values - VERIFY VIEW SELECTION")
        Else
            MsgBox("Done replacing values on selected rows.  Review changes above and click 'Apply Changes' to apply them to the model.", , "Done Replacing Values")
        End If

    End Sub

    ''' <summary>
    ''' Deletes the views behind the selected rows in one transaction. Ids come from grid column 0
    ''' and are deduplicated, since several selected cells can share a row. Each delete is tried on
    ''' its own, so a failure is counted instead of stopping the rest. The transaction is committed
    ''' either way, and the view lists are rebuilt from the model afterwards.
    ''' </summary>
    Private Sub ManageViewsDeleteButton_Click(sender As Object, e As EventArgs) Handles ManageViewsDeleteButton.Click
        Dim confirmResult As DialogResult
        confirmResult = MessageBox.Show("Are you sure you want to delete all selected views?  This will also reset any changes not yet applied.", "Confirm Delete", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
        ' Only Yes proceeds; No and Cancel both leave the model alone.
        If confirmResult = DialogResult.Yes Then

            Dim t = New Transaction(MyDoc, "Delete Elements")
            t.Start()
            Dim xFailCount As Integer = 0

            Try

                Dim uniqueIdList As New List(Of ElementId)
                For Each selectedCell As DataGridViewCell In ManageViewsDataGridView.SelectedCells
                    Dim cellText As String = ""

                    cellText = ManageViewsDataGridView.Rows(selectedCell.RowIndex).Cells(0).EditedFormattedValue

                    If cellText = "" Then
                        Continue For
                    Else
                        ' The id text must parse as an integer. A non-numeric value throws before
                        ' any delete runs, the outer Catch reports it, and the transaction commits
                        ' with nothing deleted.
                        Dim tempID As New ElementId(CInt(cellText))
                        If uniqueIdList.Contains(tempID) = False Then
                            uniqueIdList.Add(tempID)
                        End If
                    End If

                Next

                For Each uid In uniqueIdList

                    Try
                        MyDoc.Delete(uid)
                    Catch ex As Exception
                        xFailCount = xFailCount + 1
                    End Try

                Next

            Catch ex As Exception

                MsgBox("Unable to complete delete command: " & ex.Message)

            End Try

            ' Commit runs even after an error, keeping whatever deletes succeeded.
            t.Commit()

            RefreshProjectViewsLists(ManageViewportLocationsCheckBox.Checked)

            If xFailCount > 0 Then
                MsgBox("Completed delete. " & xFailCount & " view(s) could not be deleted.", , "Delete Elements")
            Else
                MsgBox("Completed delete.", , "Delete Elements")
            End If

        Else
            Exit Sub
        End If


    End Sub

    ''' <summary>
    ''' Discarding is done by rebuilding the sheet lists. The apply handler below runs the same
    ''' refresh after some revision changes.
    ''' </summary>
    Private Sub ManageSheetsDiscardButton_Click(sender As Object, e As EventArgs) Handles ManageSheetsDiscardButton.Click
        RefreshCurrentSheetsLists()
    End Sub

    ''' <summary>
    ''' Applies every Red (pending) cell of the sheet grid to the model. A first pass frees sheet
    ''' numbers that are about to be reused. Then one transaction walks each row that has an id and
    ''' writes its red cells by column: 1 number, 2 name, 4 scheduled flag, 6 additional revision, 7
    ''' custom parameter. A cell written without error loses its red colour. A cell whose write
    ''' throws, or whose sheet another user owns, stays red. Ownership conflicts are shown in an
    ''' ErrorViewer after commit.
    ''' </summary>
    Private Sub ManageSheetsApplyChangesButton_Click(sender As Object, e As EventArgs) Handles ManageSheetsApplyChangesButton.Click
        Dim ListOfErrors As New List(Of String)
        Dim GT As New GeneralTools

        'reuse existing sheet numbers - part 1, rename existing sheets to make room for new sheets to be picked up
        Dim bGotHiddenFileWarning As Boolean = False
        Dim listTempSheetIDS As New List(Of ElementId)

        Dim i As Integer = 0
        ' For each row with a pending sheet number, the first other row whose sheet already has
        ' that number in the model is recorded. For example, if row A is changing to 'A101' while
        ' row B's sheet is still 'A101', B's sheet id is recorded.
        For i = 0 To ManageSheetsDataGridView.RowCount - 1
            Dim checkingCell As DataGridViewCell = ManageSheetsDataGridView.Rows(i).Cells(1)
            Dim checkingNumber As String = Convert.ToString(ManageSheetsDataGridView.Rows(i).Cells(1).Value)
            If checkingCell.Style.ForeColor = Red Then
                For j = 0 To ManageSheetsDataGridView.RowCount - 1
                    If j <> i Then
                        Dim idstring As String = Convert.ToString(ManageSheetsDataGridView.Rows(j).Cells(0).Value)
                        If idstring Is Nothing = False Then
                            If idstring = "" Then
                                Continue For
                            End If
                            Dim sheetID As New ElementId(CInt(idstring))
                            Dim tempSheet As ViewSheet = MyDoc.GetElement(sheetID)
                            If tempSheet Is Nothing = False Then
                                If tempSheet.Parameter(BuiltInParameter.SHEET_NUMBER).AsString = checkingNumber Then
                                    bGotHiddenFileWarning = True
                                    listTempSheetIDS.Add(tempSheet.Id)
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        Next

        ' Revit rejects duplicate sheet numbers, so each recorded sheet gets '_' appended in its
        ' own committed transaction ('A101' becomes 'A101_'). This lets the main pass give 'A101'
        ' to row A. If B also has a red number cell it is renamed again below; otherwise it keeps
        ' the suffix.
        If bGotHiddenFileWarning = True Then
            Dim t0 = New Transaction(MyDoc, "Reuse Existing Sheet Numbers")
            t0.Start()
            For Each sid In listTempSheetIDS
                Dim cs As ViewSheet = MyDoc.GetElement(sid)
                If cs Is Nothing = False Then
                    cs.Parameter(BuiltInParameter.SHEET_NUMBER).Set(cs.Parameter(BuiltInParameter.SHEET_NUMBER).AsString & "_")
                End If
            Next
            t0.Commit()
        End If

        ' All remaining edits share this one transaction. It is committed after the loop even when
        ' an error stopped the loop part way.
        Dim t = New Transaction(MyDoc, "Set Sheet Parameter Values")

        t.Start()

        Dim SomeParamChangedTriggersViewListUpdate As Boolean = False
        ' look at each row
        Dim targetRevId As ElementId
        Dim bHasDeclaredRevisionID As Boolean = False

        Try

            ProgressBottomLabel.Text = "Applying changes.."
            ProgressBarBottom.Maximum = ManageSheetsDataGridView.Rows.Count
            ProgressBarBottom.Value = 0
            ProgressBottomLabel.Visible = True
            ProgressBarBottom.Visible = True
            ProgressBottomLabel.Refresh()
            ' Matches the combo box text, built as "SequenceNumber: Description" (for example "3:
            ' For Review"). If nothing matches, targetRevId stays Nothing and revision edits are
            ' not applied.
            Dim ids As IList(Of ElementId) = Revision.GetAllRevisionIds(MyDoc)
            For Each id As ElementId In ids
                Dim rev As Revision = MyDoc.GetElement(id)

                If rev Is Nothing = False Then
                    Dim description As String
                    Dim revSettings As RevisionSettings = RevisionSettings.GetRevisionSettings(MyDoc)
                    If revSettings.RevisionNumbering = RevisionNumbering.PerSheet Then
                        description = rev.SequenceNumber & ": " & rev.Description
                    Else
                        description = rev.SequenceNumber & ": " & rev.Description
                    End If

                    If RevisionToManageComboBox.Text = description Then
                        targetRevId = rev.Id
                    End If
                End If

            Next


            For Each row As DataGridViewRow In ManageSheetsDataGridView.Rows

                ' The bar advances once per grid row, including rows that are skipped for having
                ' no id.
                ProgressBarBottom.Value += 1
                ProgressBarBottom.Refresh()
                ' get id

                Dim idString As String = Nothing
                If row.Cells(0).Value Is Nothing = False Then
                    idString = row.Cells(0).Value.ToString
                End If

                ' A row with no id value, or an empty one, is skipped.
                If idString Is Nothing = False Then
                    If idString = "" Then
                        Continue For
                    End If
                Else
                    Continue For
                End If

                ' go ahead and get list of cells with updates inside this row
                Dim ccString As String = ""

                For Each cellWithUpdate As DataGridViewCell In row.Cells
                    ' Only red cells are applied. ccString is the pending value, with Nothing
                    ' turned into empty text. The sheet is looked up again for each cell, and a
                    ' missing element is skipped.
                    If cellWithUpdate.Style.ForeColor = Red Then

                        ccString = cellWithUpdate.Value

                        If ccString Is Nothing Then
                            ccString = ""
                        End If

                        Dim sheetId As New ElementId(CInt(idString))
                        Dim currentSheet As ViewSheet = MyDoc.GetElement(sheetId)
                        If currentSheet Is Nothing = False Then

                            Try

                                If MyDoc.IsWorkshared Then

                                    ' In a workshared model, a sheet checked out by another user
                                    ' cannot be edited. Its message is added to ListOfErrors once,
                                    ' and Continue For moves on to the next cell, leaving this one
                                    ' red.
                                    If WorksharingUtils.GetCheckoutStatus(MyDoc, sheetId) = CheckoutStatus.OwnedByOtherUser Then
                                        ' if owned by someone else, break.  can't edit this element
                                        Dim warninfo As WorksharingTooltipInfo = WorksharingUtils.GetWorksharingTooltipInfo(MyDoc, sheetId)
                                        Dim stringitem As String = "Sheet: " & currentSheet.SheetNumber & " is owned by another user and was skipped. Current owner is " & warninfo.Owner
                                        If ListOfErrors.Contains(stringitem) = False Then
                                            ListOfErrors.Add(stringitem)
                                        End If
                                        Continue For
                                    End If
                                End If

                                Select Case cellWithUpdate.ColumnIndex


                                    ' The number is read back from the model after it is set, so
                                    ' the grid shows what Revit actually kept.
                                    Case 1 'SHEET NUMBER

                                        currentSheet.Parameter(BuiltInParameter.SHEET_NUMBER).Set(ccString)
                                        DoneInitializing = False
                                        cellWithUpdate.Value = currentSheet.Parameter(BuiltInParameter.SHEET_NUMBER).AsString
                                        DoneInitializing = True

                                    Case 2 'SHEET NAME

                                        currentSheet.Name = ccString
                                        DoneInitializing = False
                                        cellWithUpdate.Value = currentSheet.Name
                                        DoneInitializing = True

                                    Case 4


                                        ' The grid stores the checkbox as 'True'/'False' while
                                        ' SHEET_SCHEDULED takes 1 or 0. Any text other than 'True'
                                        ' counts as 0.
                                        If ccString = "True" Then
                                            currentSheet.Parameter(BuiltInParameter.SHEET_SCHEDULED).Set(1)
                                        Else
                                            currentSheet.Parameter(BuiltInParameter.SHEET_SCHEDULED).Set(0)
                                        End If

                                        DoneInitializing = False

                                        If currentSheet.Parameter(BuiltInParameter.SHEET_SCHEDULED).AsInteger = 1 Then
                                            cellWithUpdate.Value = "True"
                                        Else
                                            cellWithUpdate.Value = "False"
                                        End If

                                        DoneInitializing = True

                                    Case 6


                                        'Additional Revisions

                                        If targetRevId Is Nothing = False Then
                                            ' This acts only when a revision matched the combo
                                            ' box. A ticked cell adds that revision to the sheet's
                                            ' additional revisions and an unticked cell removes
                                            ' it. A failing SetAdditionalRevisionIds is swallowed.
                                            Dim listProjectRevs As IList(Of ElementId) = currentSheet.GetAdditionalRevisionIds
                                            If ccString = "True" Then
                                                Try
                                                    listProjectRevs.Add(targetRevId)
                                                    currentSheet.SetAdditionalRevisionIds(listProjectRevs)
                                                Catch ex As Exception
                                                    Dim strex As String = ""
                                                End Try
                                            Else
                                                Try
                                                    listProjectRevs.Remove(targetRevId)
                                                    currentSheet.SetAdditionalRevisionIds(listProjectRevs)
                                                Catch ex As Exception
                                                    Dim strex As String = ""
                                                End Try
                                            End If
                                        End If

                                        DoneInitializing = False

                                        ' The cell is then set from the model. If the revision
                                        ' ended up on the sheet, column 5 is also shown True. If
                                        ' not, including when no revision matched, the cell
                                        ' becomes False and the sheet lists are rebuilt after
                                        ' commit.
                                        If currentSheet.GetAdditionalRevisionIds.Contains(targetRevId) Then
                                            cellWithUpdate.Value = "True"
                                            row.Cells(5).Value = "True"
                                        Else
                                            cellWithUpdate.Value = "False"
                                            SomeParamChangedTriggersViewListUpdate = True
                                        End If

                                        DoneInitializing = True

                                    Case 7


                                        ' Custom parameter edits are written only while
                                        ' ColumnCustom is shown. The parameter name comes from
                                        ' ComboBoxSheetParams, and the stored value is read back
                                        ' into the cell.
                                        If ManageSheetsDataGridView.Columns("ColumnCustom").Visible = True Then
                                            GT.WriteElementParameters(currentSheet, "Both", True, ComboBoxSheetParams.Text, ccString, t, MyDoc, "BottomLeft")
                                            cellWithUpdate.Value = GT.GetParameterOrPropertyValue(currentSheet, ComboBoxSheetParams.Text, MyDoc, "Either", MyDoc)
                                        End If


                                End Select


                                ' Reached only when no exception occurred. Columns without a case
                                ' above lose their red marker without anything being written.
                                cellWithUpdate.Style.ForeColor = Nothing

                            Catch ex As Exception

                                ' A failure on one cell is swallowed here so that the remaining
                                ' cells and rows are still applied, and the failed cell stays red.
                                Dim strx As String = ""

                            End Try

                        End If

                    End If

                Next

            Next

        Catch ex As Exception
            Dim strerror As String = ""
            ' An error outside the per-cell Try stops the remaining rows, but the cleanup and
            ' commit below still run.
            MsgBox("Unable to apply all changes: " & ex.Message)
        End Try

        ProgressBottomLabel.Text = "Idle..."
        ProgressBarBottom.Value = 0
        ProgressBottomLabel.Visible = False
        ProgressBarBottom.Visible = False

        ' The button tints are cleared even if some cells are still red after skipped or failed
        ' writes.
        ManageSheetsDiscardButton.BackColor = Nothing
        ManageSheetsApplyChangesButton.BackColor = Nothing

        t.Commit()

        ' Only revision cells that end up False trigger a full list rebuild. Other edits have
        ' already been written back into their own cells.
        If SomeParamChangedTriggersViewListUpdate = True Then

            RefreshCurrentSheetsLists()

        Else

            'no changes

        End If

        Try

            ' Ownership conflicts collected above are listed one item each in the ErrorViewer
            ' dialog before the final message.
            If ListOfErrors.Count > 0 Then

                Dim EV As New ErrorViewer

                For Each item In ListOfErrors

                    EV.CircuitsListBox.Items.Add(item)

                Next

                EV.ShowDialog()

            End If

        Catch ex As Exception
            MsgBox("Unable to display list of errors.")
        End Try

        MsgBox("Done setting parameters.", , "Modify Sheets")

    End Sub

End Class
