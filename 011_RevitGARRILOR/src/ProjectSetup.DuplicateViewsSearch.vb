Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices
Imports Autodesk.Revit.Attributes

Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

    Private Sub ManageViewsDuplicateButton_Click(sender As Object, e As EventArgs) Handles ManageViewsDuplicateButton.Click

        Dim DuplicateViewList As List(Of Autodesk.Revit.DB.ElementId) = New List(Of Autodesk.Revit.DB.ElementId)
        'get a list of all the selected views
        For Each Cell As DataGridViewCell In ManageViewsDataGridView.SelectedCells()
            Dim ViewIDString As String = ""
            ' The ID always comes from column 0 of the selected cell's row. Several selected cells
            ' in one row give the same ID, which is why the list is de-duplicated below.
            ViewIDString = ManageViewsDataGridView.Rows.Item(Cell.RowIndex).Cells(0).EditedFormattedValue
            If ViewIDString = "" Then
                Continue For 'blank cell, ignore this row
            End If
            ' Column 0 must hold integer text. Anything else throws before the transaction is
            ' opened.
            Dim ViewId As Autodesk.Revit.DB.ElementId = New Autodesk.Revit.DB.ElementId(CInt(ViewIDString))
            If DuplicateViewList.Contains(ViewId) = False Then
                DuplicateViewList.Add(ViewId)
            End If
        Next

        Dim DuplicateOptionsForm As DuplicateViewOptions = New DuplicateViewOptions

        ' The count is of distinct views, not of selected cells.
        DuplicateOptionsForm.Text = "Duplicate " & DuplicateViewList.Count & " Selected Views"

        DuplicateOptionsForm.ShowDialog()

        ' Cancelling returns before the transaction starts, so the document is untouched.
        If DuplicateOptionsForm.StatusCancel = True Then
            Return 'user cancelled
        End If

        ' All duplicates share one transaction. The commit below runs even when the catch has
        ' reported an error, so views duplicated before the error are kept.
        Dim myTran As Autodesk.Revit.DB.Transaction = New Autodesk.Revit.DB.Transaction(MyDoc, "Duplicate Multiple Views")
        myTran.Start()

        Dim DuplicateCopiedWithSameView As String = ""
        Try

            ProgressBottomLabel.Text = "Duplicating Views.."
            ' The bar is advanced before each view is processed, so it reaches Maximum on the last
            ' view.
            ProgressBarBottom.Maximum = DuplicateViewList.Count
            ProgressBarBottom.Value = 0
            ProgressBottomLabel.Visible = True
            ProgressBarBottom.Visible = True
            ProgressBottomLabel.Refresh()
            For Each ViewId As Autodesk.Revit.DB.ElementId In DuplicateViewList
                ProgressBarBottom.Value = ProgressBarBottom.Value + 1
                ProgressBarBottom.Refresh()
                Dim MyView As Autodesk.Revit.DB.View = MyDoc.GetElement(ViewId)

                If Not MyView Is Nothing Then
                    Dim NewViewId As Autodesk.Revit.DB.ElementId 'id of view copied
                    ' AsDependent takes precedence when both AsDependent and WithDetailing are
                    ' set.
                    If DuplicateOptionsForm.AsDependent = True Then
                        NewViewId = MyView.Duplicate(Autodesk.Revit.DB.ViewDuplicateOption.AsDependent)
                    ElseIf DuplicateOptionsForm.WithDetailing = True Then
                        NewViewId = MyView.Duplicate(Autodesk.Revit.DB.ViewDuplicateOption.WithDetailing)
                    Else
                        NewViewId = MyView.Duplicate(Autodesk.Revit.DB.ViewDuplicateOption.Duplicate)
                    End If

                    Dim NewViewNewName As String = MyView.Name

                    'handle case of find/replace
                    If DuplicateOptionsForm.FindText <> "" Then
                        ' Matching ignores case. For example, find "level" with replace "L" turns
                        ' "Level 1 Plan" into "L 1 Plan". An empty FindText skips this step.
                        NewViewNewName = Replace(NewViewNewName, DuplicateOptionsForm.FindText, DuplicateOptionsForm.ReplaceWithText, , , CompareMethod.Text) 'case independent
                    End If

                    NewViewNewName = DuplicateOptionsForm.PrefixText & NewViewNewName & DuplicateOptionsForm.SuffixText
                    ' If find/replace, prefix and suffix leave the name unchanged, "_Copy" is
                    ' appended, so "Plan" becomes "Plan_Copy".
                    If NewViewNewName = MyView.Name Then
                        'force the new name to change so it's not the same as original name
                        NewViewNewName = NewViewNewName & "_Copy"
                    End If

                    Dim NewView As Autodesk.Revit.DB.View = MyDoc.GetElement(NewViewId)
                    Try
                        NewView.Name = NewViewNewName
                    Catch ex As Exception
                        ' A duplicate that cannot take its new name is removed rather than left
                        ' under another name. The warning is stored once and shown in the final
                        ' message.
                        MyDoc.Delete(NewView.Id)
                        'user cannot rename view to something that already exists, so we alert user at end.
                        DuplicateCopiedWithSameView = "View name already exists for some elements.  Some duplicate views were not created."
                    End Try
                End If

            Next

        Catch ex As Exception
            MsgBox("Error: " & ex.Message)
        End Try

        ' The progress UI is reset outside the Try, so it is hidden even after an error.
        ProgressBottomLabel.Text = "Idle..."
        ProgressBarBottom.Value = 0
        ProgressBottomLabel.Visible = False
        ProgressBarBottom.Visible = False

        myTran.Commit()


        'reload form data
        RefreshProjectViewsLists(ManageViewportLocationsCheckBox.Checked)


        MsgBox("Done duplicating views." & vbCrLf & vbCrLf & DuplicateCopiedWithSameView, , "Duplicate Selected Views")
    End Sub

    Private Sub ManageViewsSearchTextBox_TextChanged(sender As Object, e As EventArgs) Handles ManageViewsSearchTextBox.TextChanged
        'restart the timer so the search runs once typing pauses
        SearchTimer1.Stop()
        ' Each keystroke restarts the timer, so the filter runs only after typing pauses for one
        ' timer interval.
        SearchTimer1.Start() 'get its text once we finish typing

    End Sub

    Private Sub SearchTimer1_Tick(sender As Object, e As EventArgs) Handles SearchTimer1.Tick
        ' Stopping here makes each pause trigger exactly one refresh.
        SearchTimer1.Stop() 'don't do this again until a text is changed by the text field above
        ' Once changes have been applied, AllViewsToManage no longer matches the document, so the
        ' grid is rebuilt from the document instead of the cached list.
        If HaveAppliedChanges = True Then
            'do a full refresh to get data from the database instead of our list
            RefreshProjectViewsLists(ManageViewportLocationsCheckBox.Checked)
            ManageViewsSearchTextBox.Focus()
            Try
                ManageViewsSearchTextBox.Select(ManageViewsSearchTextBox.Text.Length, 0)
            Catch ex As Exception
                'newer versions of Windows can cause a crash when setting focus to the textbox
                Dim whatfor As String = ""
            End Try
        Else
            ' The flag stays False while rows are cleared, so handlers that check DoneInitializing
            ' skip these events. It is set back before rows are re-added.
            DoneInitializing = False

            ManageViewsDataGridView.Rows.Clear()

            DoneInitializing = True
            ' Mono raises CellValueChanged while Rows.Add fills in a row's values (Windows does not), so the flag
            ' stays off until the rows are in and the listed values are not marked as edits.
            DoneInitializing = False
            For Each MyViewListItem As ViewInfoToManage In AllViewsToManage
                ' The match is a case-insensitive substring test on the view name. Empty search
                ' text lists every view.
                If MyViewListItem.Name.ToLower.Contains(ManageViewsSearchTextBox.Text.ToLower) = True Or ManageViewsSearchTextBox.Text = "" Then
                    'note that our list can only have as many columns as the original ones added previously, it cannot add an item beyond that
                    ManageViewsDataGridView.Rows.Add(MyViewListItem.ID, MyViewListItem.Name, MyViewListItem.SheetNum, MyViewListItem.ScopeBox, MyViewListItem.Scale, MyViewListItem.Level, MyViewListItem.ViewType, MyViewListItem.Phase, MyViewListItem.PhaseFilter, MyViewListItem.X, MyViewListItem.Y, MyViewListItem.Title, MyViewListItem.ViewportType, MyViewListItem.ViewTitleLineLength, MyViewListItem.ViewTitleOffsetX, MyViewListItem.ViewTitleOffsetY)
                End If
            Next
            DoneInitializing = True
            ' Filtered rows are re-sorted by the name column so their order does not depend on the
            ' order of the list.
            ManageViewsDataGridView.Sort(ManageViewsDataGridView.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
            ManageViewsDataGridView.Refresh()
            ManageViewsSearchTextBox.Focus()
            Try
                ManageViewsSearchTextBox.Select(ManageViewsSearchTextBox.Text.Length, 0)
            Catch ex As Exception
                'newer versions of Windows can cause a crash when setting focus to the textbox
                Dim whatfor As String = ""
            End Try
        End If
        ' The highlight shows that the grid is currently filtered.
        If ManageViewsSearchTextBox.Text <> "" Then
            ManageViewsSearchTextBox.BackColor = Color.LightGoldenrodYellow
        Else
            ManageViewsSearchTextBox.BackColor = Nothing
        End If
    End Sub
    Private Sub RevisionToManageComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles RevisionToManageComboBox.SelectedIndexChanged
        ' This returns during grid rebuilds while DoneInitializing is False.
        If DoneInitializing = False Then
            Exit Sub
        End If

        RefreshCurrentSheetsLists()
    End Sub

    Private Sub ManageSheetsEditInExcelButton_Click(sender As Object, e As EventArgs) Handles ManageSheetsEditInExcelButton.Click
        Try
            'This is to deal with opening Excel and doing things in it.
            'see:
            '      https://www.excel-easy.com/vba/excel-objects.html

            ' https://docs.microsoft.com/en-us/office/client-developer/excel/excel-add-ins-modify-the-file-using-open-xml

            ' Create Save File dialog
            Dim saveFileDialog As New SaveFileDialog

            Dim LastUsedFolder As String = ""
            'ensure a folder exists so we can read/write our files there
            Dim StrUserFolderPath As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            Dim BradeRiaFolder As String = StrUserFolderPath & "\BradeRia Files\"
            ' CreateDirectory does nothing when the folder already exists.
            My.Computer.FileSystem.CreateDirectory(BradeRiaFolder)
            ' The last path is held only in this form instance. A new form starts again from the
            ' "BradeRia Files" folder under Documents.
            If LastUsedSheetFilePath <> "" Then
                LastUsedFolder = ExtractFolderFromPath(LastUsedSheetFilePath)
            Else
                LastUsedFolder = BradeRiaFolder
            End If

            If LastUsedSheetFilePath <> "" Then
                saveFileDialog.FileName = ExtractFilename(LastUsedSheetFilePath)
            Else
                saveFileDialog.FileName = "ManageSheets.xlsx"
            End If

            saveFileDialog.InitialDirectory = LastUsedFolder
            saveFileDialog.Filter = "Excel files|*.xls;*.xlsx;*.xlsm|All files (*.*)|*.*"
            Dim dialogResult As DialogResult = saveFileDialog.ShowDialog()

            Dim MySheetFilePath As String

            If dialogResult = DialogResult.OK Then

                MySheetFilePath = saveFileDialog.FileName
                LastUsedSheetFilePath = saveFileDialog.FileName

                Try
                    'write the built-in embedded template file to disk
                    ' This overwrites any existing file at the chosen path with the template. If
                    ' the write fails, Excel opens whatever file is already there.
                    File.WriteAllBytes(MySheetFilePath, My.Resources.ManageViews) 'creates new file if it doesn't exist
                Catch ex As Exception
                End Try

                InitializeExcel(MySheetFilePath, True, Microsoft.Office.Interop.Excel.XlWindowState.xlMinimized, False)

                ' The sheet named "Sheet1" is preferred, with the first worksheet as the fallback.
                For Each MySheet As Microsoft.Office.Interop.Excel.Worksheet In mExcelWorkbook.Worksheets
                    If MySheet.Name = "Sheet1" Then
                        mExcelWorksheet = MySheet
                    End If
                Next
                If mExcelWorksheet Is Nothing Then
                    For Each MySheet As Microsoft.Office.Interop.Excel.Worksheet In mExcelWorkbook.Worksheets
                        mExcelWorksheet = MySheet
                        Exit For
                    Next
                End If

                mExcelWorksheet.Activate()
                Try
                    ' Failures here do not stop the export.
                    mExcelWorksheet.Range("A2").Select() 'set focus to first cell so we are not in the middle of editing a cell
                    mExcelApplication.Goto(mExcelWorksheet.Range("A1"), True)
                Catch ex As Exception
                End Try

                Dim CurrentRowCounter As Integer = 0
                Dim ColCounter As Integer = 0
                Dim StartRowCounter As Integer = 2
                Try
                    'remove the previous rows of data except first row used for column headings
                    CurrentRowCounter = 0
                    Try
                        ' Clears data rows from row 2 downward and stops at the first empty cell
                        ' in column A, so rows below a gap are left as they were. Columns A to Q
                        ' are cleared, not deleted, so the rows below keep their positions.
                        Do While mExcelWorksheet.Range("A" & CurrentRowCounter + StartRowCounter).Value IsNot Nothing
                            Dim StrCellFirstRow As String = ""
                            If mExcelWorksheet.Range("A" & CurrentRowCounter + StartRowCounter).Value IsNot Nothing Then
                                StrCellFirstRow = mExcelWorksheet.Range("A" & CurrentRowCounter + StartRowCounter).Value.ToString 'name in first row should have contents
                            End If
                            If StrCellFirstRow = "" Then
                                Exit Do 'empty first cell
                            End If

                            mExcelWorksheet.Range("A" & CurrentRowCounter + StartRowCounter & ":Q" & CurrentRowCounter + StartRowCounter).Clear() 'don't delete, just clear
                            CurrentRowCounter = CurrentRowCounter + 1
                        Loop
                    Catch ex As Exception
                        Dim Temp As String = ""
                    End Try

                    ProgressBottomLabel.Text = "Exporting Data.."
                    ProgressBarBottom.Maximum = ManageSheetsDataGridView.Rows.Count
                    ProgressBottomLabel.Visible = True
                    ProgressBarBottom.Visible = True
                    ProgressBottomLabel.Refresh()

                    ProgressCancelButton.Visible = True

                    'set the headers
                    mExcelWorksheet.Range("A1").Value = ManageSheetsDataGridView.Columns(0).HeaderText
                    mExcelWorksheet.Range("B1").Value = ManageSheetsDataGridView.Columns(1).HeaderText
                    mExcelWorksheet.Range("C1").Value = ManageSheetsDataGridView.Columns(2).HeaderText
                    mExcelWorksheet.Range("D1").Value = ManageSheetsDataGridView.Columns(3).HeaderText
                    mExcelWorksheet.Range("E1").Value = ManageSheetsDataGridView.Columns(4).HeaderText
                    mExcelWorksheet.Range("F1").Value = ManageSheetsDataGridView.Columns(5).HeaderText
                    mExcelWorksheet.Range("G1").Value = ManageSheetsDataGridView.Columns(6).HeaderText
                    If ManageSheetsDataGridView.Columns(7).Visible = True Then
                        mExcelWorksheet.Range("H1").Value = ManageSheetsDataGridView.Columns(7).HeaderText
                        ' Deleting the header cells removes leftover template headings beyond
                        ' column H.
                        mExcelWorksheet.Range("I1:Q1").Delete()
                    Else
                        mExcelWorksheet.Range("H1:Q1").Delete()
                    End If

                    ProgressBarBottom.Value = 0
                    CurrentRowCounter = 0


                    Dim RowCount As Integer = 0
                    Do While RowCount < ManageSheetsDataGridView.Rows.Count
                        ProgressBarBottom.Value = RowCount
                        ' Every 5 rows the form repaints and pumps messages, so a queued click on
                        ' the cancel button can run before HasCancelled is checked below.
                        If ProgressBarBottom.Value Mod 5 = 0 Then
                            ProgressBarBottom.Refresh()
                            Application.DoEvents()
                        End If

                        If HasCancelled = True Then
                            MsgBox("User Cancelled.", , "User Cancelled")
                            ProgressCancelButton.Visible = False
                            Exit Do
                        End If


                        Dim MyNotes As String
                        If ManageSheetsDataGridView.Rows(RowCount).Cells(1).Value Is Nothing Then
                            MyNotes = ""
                        Else
                            MyNotes = ManageSheetsDataGridView.Rows(RowCount).Cells(1).Value.ToString
                        End If
                        If MyNotes.Length > 0 Then
                            ' A leading apostrophe makes Excel store the value as literal text
                            ' rather than parsing it. For example, "1-2" stays text instead of
                            ' becoming a date. Empty notes get no apostrophe, so those cells stay
                            ' blank.
                            MyNotes = "'" & MyNotes
                        End If
                        ' FormattedValue writes the grid's display text, not the underlying cell
                        ' value.
                        mExcelWorksheet.Range("A" & CurrentRowCounter + StartRowCounter).Value = ManageSheetsDataGridView.Rows(RowCount).Cells(0).FormattedValue 'should be number field

                        mExcelWorksheet.Range("B" & CurrentRowCounter + StartRowCounter).Value = MyNotes

                        mExcelWorksheet.Range("C" & CurrentRowCounter + StartRowCounter).Value = ManageSheetsDataGridView.Rows(RowCount).Cells(2).FormattedValue  'should be number field

                        mExcelWorksheet.Range("D" & CurrentRowCounter + StartRowCounter).Value = ManageSheetsDataGridView.Rows(RowCount).Cells(3).FormattedValue 'should be number field

                        mExcelWorksheet.Range("E" & CurrentRowCounter + StartRowCounter).Value = ManageSheetsDataGridView.Rows(RowCount).Cells(4).FormattedValue 'should be number field

                        mExcelWorksheet.Range("F" & CurrentRowCounter + StartRowCounter).Value = ManageSheetsDataGridView.Rows(RowCount).Cells(5).FormattedValue 'should be number field

                        mExcelWorksheet.Range("G" & CurrentRowCounter + StartRowCounter).Value = ManageSheetsDataGridView.Rows(RowCount).Cells(6).FormattedValue 'should be number field

                        If ManageSheetsDataGridView.Columns(7).Visible = True Then
                            mExcelWorksheet.Range("H" & CurrentRowCounter + StartRowCounter).Value = ManageSheetsDataGridView.Rows(RowCount).Cells(7).FormattedValue 'should be number field
                        End If

                        RowCount = RowCount + 1
                        CurrentRowCounter = CurrentRowCounter + 1
                    Loop
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try

                ProgressBottomLabel.Text = "Idle..."
                ProgressBarBottom.Value = 0
                ProgressBottomLabel.Visible = False
                ProgressBarBottom.Visible = False
                ' Resetting the flag lets the next export start uncancelled, even after this one
                ' was cancelled.
                HasCancelled = False

                ProgressCancelButton.Visible = False

                Try
                    mExcelApplication.WindowState = Microsoft.Office.Interop.Excel.XlWindowState.xlMaximized
                Catch ex As Exception
                End Try

                ' The workbook is saved to the chosen path before Excel is made visible, so the
                ' exported data is already on disk.
                mExcelWorkbook.Save() 'saves the worksheet within the workbook

                mExcelApplication.ScreenUpdating = True
                ' Screen updating and window visibility are restored here so the user can edit the
                ' workbook.
                For Each MyAppWindow As Microsoft.Office.Interop.Excel.Window In mExcelWorkbook.Windows
                    MyAppWindow.Visible = True
                Next

                Dim FinishMessage2 As New ModelessMessage("Finished Writing to Excel." & vbCrLf & vbCrLf & "Note: This message can be ignored and will automatically close.", "Finished Write to Excel", 0.75, 3)
                FinishMessage2.Show()

                'bring the Excel window to the front
                Dim Excelfile As FileInfo = New FileInfo(MySheetFilePath)
                ' The window is located by the file name, which appears in the Excel window title.
                Dim ExcelHWND As IntPtr = FindWindowByTitle(Excelfile.Name)
                ' Passing an IntPtr binds this call to the IntPtr declaration of
                ' SetForegroundWindow.
                SetForegroundWindow(ExcelHWND)

                ReleaseExcel()

            End If

        Catch ex As Exception
            MsgBox(ex.Message)
            ReleaseExcel()
        End Try

    End Sub

End Class
