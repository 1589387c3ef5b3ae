' Writes the four setup grids of the ProjectSetup form into an Excel workbook the user picks. The
' click handler asks for a save location, starting from the path in SelectedTemplateTextBox. If no
' file exists there, one is created from the embedded workbook resource; an existing file is kept
' and reused. The chosen path is then stored through UpdateIniWithLatestPath, copied into
' SelectedTemplateTextBox and MyFilePath, and opened with InitializeExcel. The rest of the handler
' works through mExcelWorkbook and mExcelApplication, clearing each grid's old block on one
' worksheet, rewriting it from row 3, then saving.
Imports System.IO
Imports Excel = Microsoft.Office.Interop.Excel


Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every step sits inside an outer Try, so any failure not caught further in, such as having no
    ''' worksheet to activate, ends in one message box instead of an unhandled exception.
    ''' </summary>
    Private Sub ModifySheetsExcelTemplateButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModifySheetsExcelTemplateButton.Click
        ' look to see if file exist.  If not create from template
        Try
            ' FileInfo only parses the textbox path, so the dialog can start in that folder with
            ' that file name whether or not the file exists yet.
            Dim templateFile As New FileInfo(SelectedTemplateTextBox.Text)
            Dim directory = templateFile.DirectoryName
            Dim saveFileDialog As New SaveFileDialog()

            ' Set the initial directory and file name
            saveFileDialog.InitialDirectory = directory
            saveFileDialog.FileName = templateFile.Name
            saveFileDialog.Filter = "Excel files|*.xls;*.xlsx;*.xlsm|All files (*.*)|*.*"

            ' Cancelling the dialog leaves the ini file, the textbox and the workbook untouched,
            ' because the Else branch exits before Excel is opened.
            Dim result As DialogResult = saveFileDialog.ShowDialog()

            If result = DialogResult.OK Then
                Try
                    ' Don't Overwrite Existing File
                    If File.Exists(saveFileDialog.FileName) Then

                    Else
                        ' The resource bytes are written only when the chosen file does not exist.
                        ' An existing workbook is opened as it is, and only its grid columns are
                        ' cleared and rewritten below.
                        Try
                            'Pre-Built Resource. View_And_Sheet_Creator_Data.xlsm
                            File.WriteAllBytes(saveFileDialog.FileName, My.Resources.View_And_Sheet_Creator_Data)
                        Catch ex As Exception
                            ' The in-use case is recognised only by this text in the exception
                            ' message. Any other failure gets the full exception text. Both cases
                            ' exit before the ini file or the textbox change.
                            If ex.Message.Contains("cannot access") Then
                                MsgBox("Excel File is in use: '" & MyFilePath & "'." & vbCrLf & vbCrLf & "Please close the current Excel file before overwriting it.", , "File In Use")
                            Else
                                MsgBox("Failed to create new Excel File: " & MyFilePath & " from template." & vbCrLf & "Error: " & ex.ToString)
                            End If
                            Exit Sub

                        End Try
                    End If

                    ' save to file path to ini file, but don't worry about it. can be optimized
                    DoneInitializing = False
                    ' DoneInitializing is False while the ini entry is written and the textbox is
                    ' changed, so any code that checks the flag sees the form as initializing
                    ' during this step. A failure in this block is reported, but the handler still
                    ' goes on to open whatever path the textbox then holds.
                    UpdateIniWithLatestPath(saveFileDialog.FileName, True)

                    SelectedTemplateTextBox.Text = saveFileDialog.FileName
                    DoneInitializing = True
                    MyFilePath = SelectedTemplateTextBox.Text
                Catch ex As Exception
                    MsgBox("Cannot load Excel File: " & MyFilePath & vbCrLf & "Error: " & ex.ToString)
                End Try
            Else
                Exit Sub
            End If

            ' initialize the Excel File by opening it
            Dim xlSheet As Excel.Worksheet
            Dim TargetSheet As Excel.Worksheet
            Dim newPathString As String

            ' The path comes from the textbox rather than the dialog. After a successful update
            ' both hold the same file.
            newPathString = SelectedTemplateTextBox.Text
            InitializeExcel(newPathString, True, Excel.XlWindowState.xlMaximized, False)

            'in case Sheet2 is not found, default to first worksheet
            For Each xlSheet In mExcelWorkbook.Worksheets
                ' If more than one worksheet is named "Sheet2", the last one found is kept,
                ' because the loop does not stop at a match.
                If xlSheet.Name = "Sheet2" Then
                    TargetSheet = xlSheet
                End If
            Next

            ' Fallback: the loop stops after its first pass, so TargetSheet becomes the first
            ' worksheet in the workbook's order.
            If TargetSheet Is Nothing Then
                For Each xlSheet In mExcelWorkbook.Worksheets
                    TargetSheet = xlSheet
                    Exit For
                Next
            End If

            ' initialize counters
            Dim RowCounter As Integer = 0
            Dim LevelRowCounter As Integer = 0
            Dim GridRowCounter As Integer = 5

            ' DataRowStart is the first data row number. Grid row 0 lands
            ' in row 3 and grid row 4 in row 7.
            Dim DataRowStart As Integer = 3

            ' The sheet is activated before Select, because Excel selects ranges only on the
            ' active sheet.
            TargetSheet.Activate()

            ' move screen to top left
            Try
                ' Goto with scroll True puts S1 at the top-left of the window. Errors here are
                ' ignored, since the view position does not affect the data written.
                TargetSheet.Range("S3").Select()
                mExcelApplication.Goto(TargetSheet.Range("S1"), True)
            Catch ex As Exception

            End Try

            ' first clear ALL Data from previous run - This mean REMOVE COMMAS IN VIEW Names. The code is horribly inefficient but works
            Try
                ' Clearing walks down from row 3 and stops at the first row whose column C is
                ' empty. For example, with C3 to C5 filled, rows 3 to 5 are cleared in columns C
                ' to J and the loop stops at row 6. Cells below a gap in column C are left as they
                ' were.
                RowCounter = 0
                ' clear ALL views per project
                Do While CStr(TargetSheet.Range("C" & RowCounter + DataRowStart).Value) <> ""
                    TargetSheet.Range("C" & RowCounter + DataRowStart).Value = ""
                    TargetSheet.Range("D" & RowCounter + DataRowStart).Value = ""
                    TargetSheet.Range("E" & RowCounter + DataRowStart).Value = ""
                    TargetSheet.Range("F" & RowCounter + DataRowStart).Value = ""
                    TargetSheet.Range("G" & RowCounter + DataRowStart).Value = ""
                    TargetSheet.Range("H" & RowCounter + DataRowStart).Value = ""
                    TargetSheet.Range("I" & RowCounter + DataRowStart).Value = ""
                    TargetSheet.Range("J" & RowCounter + DataRowStart).Value = ""

                    RowCounter = RowCounter + 1
                Loop

                ' Write view data back to excel
                RowCounter = 0

                ' The upper bound Rows.Count - 2 skips the grid's last row, which is the new-row
                ' placeholder when the grid allows adding rows. For example, Rows.Count = 4 writes
                ' grid rows 0 to 2 to sheet rows 3 to 5. With 0 or 1 rows, nothing is written.
                For rowCount As Integer = 0 To ViewsPerProjectDataGrid.Rows.Count - 2
                    ' Views columns take FormattedValue, which is the text shown in the grid. The
                    ' sheet columns further down take the raw cell Value instead.
                    TargetSheet.Range("C" & RowCounter + DataRowStart).Value = ViewsPerProjectDataGrid.Rows(rowCount).Cells(0).FormattedValue
                    TargetSheet.Range("D" & RowCounter + DataRowStart).Value = ViewsPerProjectDataGrid.Rows(rowCount).Cells(1).FormattedValue
                    TargetSheet.Range("E" & RowCounter + DataRowStart).Value = ViewsPerProjectDataGrid.Rows(rowCount).Cells(2).FormattedValue
                    TargetSheet.Range("F" & RowCounter + DataRowStart).Value = ViewsPerProjectDataGrid.Rows(rowCount).Cells(3).FormattedValue
                    TargetSheet.Range("G" & RowCounter + DataRowStart).Value = ViewsPerProjectDataGrid.Rows(rowCount).Cells(4).FormattedValue
                    TargetSheet.Range("H" & RowCounter + DataRowStart).Value = ViewsPerProjectDataGrid.Rows(rowCount).Cells(5).FormattedValue
                    TargetSheet.Range("I" & RowCounter + DataRowStart).Value = ViewsPerProjectDataGrid.Rows(rowCount).Cells(6).FormattedValue
                    TargetSheet.Range("J" & RowCounter + DataRowStart).Value = ViewsPerProjectDataGrid.Rows(rowCount).Cells(7).FormattedValue
                    RowCounter = RowCounter + 1
                Next

                ' Views per level use columns K to R in the same eight-column layout as C to J.
                ' The empty test runs on column K only.
                RowCounter = 0

                ' clear ALL views per Level
                Do While CStr(TargetSheet.Range("K" & RowCounter + DataRowStart).Value) <> ""
                    TargetSheet.Range("K" & RowCounter + DataRowStart).Value = ""
                    TargetSheet.Range("L" & RowCounter + DataRowStart).Value = ""
                    TargetSheet.Range("M" & RowCounter + DataRowStart).Value = ""
                    TargetSheet.Range("N" & RowCounter + DataRowStart).Value = ""
                    TargetSheet.Range("O" & RowCounter + DataRowStart).Value = ""
                    TargetSheet.Range("P" & RowCounter + DataRowStart).Value = ""
                    TargetSheet.Range("Q" & RowCounter + DataRowStart).Value = ""
                    TargetSheet.Range("R" & RowCounter + DataRowStart).Value = ""
                    RowCounter = RowCounter + 1
                Loop

                RowCounter = 0
                ' Write view data back to excel
                For rowCount As Integer = 0 To ViewsPerLevelDataGrid.Rows.Count - 2
                    TargetSheet.Range("K" & RowCounter + DataRowStart).Value = ViewsPerLevelDataGrid.Rows(rowCount).Cells(0).FormattedValue
                    TargetSheet.Range("L" & RowCounter + DataRowStart).Value = ViewsPerLevelDataGrid.Rows(rowCount).Cells(1).FormattedValue
                    TargetSheet.Range("M" & RowCounter + DataRowStart).Value = ViewsPerLevelDataGrid.Rows(rowCount).Cells(2).FormattedValue
                    TargetSheet.Range("N" & RowCounter + DataRowStart).Value = ViewsPerLevelDataGrid.Rows(rowCount).Cells(3).FormattedValue
                    TargetSheet.Range("O" & RowCounter + DataRowStart).Value = ViewsPerLevelDataGrid.Rows(rowCount).Cells(4).FormattedValue
                    TargetSheet.Range("P" & RowCounter + DataRowStart).Value = ViewsPerLevelDataGrid.Rows(rowCount).Cells(5).FormattedValue
                    TargetSheet.Range("Q" & RowCounter + DataRowStart).Value = ViewsPerLevelDataGrid.Rows(rowCount).Cells(6).FormattedValue
                    TargetSheet.Range("R" & RowCounter + DataRowStart).Value = ViewsPerLevelDataGrid.Rows(rowCount).Cells(7).FormattedValue
                    RowCounter = RowCounter + 1
                Next
            Catch ex As Exception
                ' A failure in the views section is shown, but the sheets section below still runs
                ' and the workbook is still saved.
                MsgBox(ex.Message)
            End Try

            ' first clear ALL Data from previous run
            Try
                ' Sheets per project take the two columns S and T. Sheets per level take V and W,
                ' so column U is never cleared or written.
                RowCounter = 0

                ' clear all
                Do While CStr(TargetSheet.Range("S" & RowCounter + DataRowStart).Value) <> ""
                    TargetSheet.Range("S" & RowCounter + DataRowStart).Value = ""
                    TargetSheet.Range("T" & RowCounter + DataRowStart).Value = ""
                    RowCounter = RowCounter + 1
                Loop

                RowCounter = 0

                ' Write sheet data back to excel
                For rowCount As Integer = 0 To SheetsPerProjectDataGrid.Rows.Count - 2
                    TargetSheet.Range("S" & RowCounter + DataRowStart).Value = SheetsPerProjectDataGrid.Rows(rowCount).Cells(0).Value
                    TargetSheet.Range("T" & RowCounter + DataRowStart).Value = SheetsPerProjectDataGrid.Rows(rowCount).Cells(1).Value
                    RowCounter = RowCounter + 1
                Next

                ' repeat for sheets per level
                RowCounter = 0
                ' clear all
                Do While CStr(TargetSheet.Range("V" & RowCounter + DataRowStart).Value) <> ""
                    ' This clearing stops at the first empty cell in column V, in the same way as
                    ' the column C loop above.
                    TargetSheet.Range("V" & RowCounter + DataRowStart).Value = ""
                    TargetSheet.Range("W" & RowCounter + DataRowStart).Value = ""
                    RowCounter = RowCounter + 1
                Loop

                RowCounter = 0
                ' Write sheet data back to excel
                For rowCount As Integer = 0 To SheetsPerLevelDataGrid.Rows.Count - 2
                    TargetSheet.Range("V" & RowCounter + DataRowStart).Value = SheetsPerLevelDataGrid.Rows(rowCount).Cells(0).Value
                    TargetSheet.Range("W" & RowCounter + DataRowStart).Value = SheetsPerLevelDataGrid.Rows(rowCount).Cells(1).Value
                    RowCounter = RowCounter + 1
                Next

            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

            ' The workbook is saved but stays open in Excel. ScreenUpdating is switched back on so
            ' the user sees the rewritten sheet.
            mExcelWorkbook.Save() ' b4 closing
            mExcelApplication.ScreenUpdating = True

            'update user that the file has been edited
            Dim LoggedMessage As New ModelessMessage("Finished Writing to Excel." & vbCrLf & vbCrLf &
                                                     "Note: This message can be ignored and will automatically close.",
                                            "Finished Write to Excel", 0.75, 3)
            ' Show is used rather than a modal dialog, so the handler returns without waiting for
            ' the notice to close.
            LoggedMessage.Show()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
End Class
