' Copies a view-and-sheet Excel template to a path the user picks, opens that workbook and writes
' the form's view and sheet settings into one worksheet. The button handler first settles the
' destination file, then records the new path in the ini file, the text box and MyFilePath, and
' only then opens the workbook through InitializeExcel. Column A receives the view template names,
' and four data grids fill the column groups C–J, K–R, S–T and V–W starting at row 3. Each block
' blanks the old contiguous values before writing, then the workbook is saved and a modeless note
' is shown.
Imports System.DirectoryServices
Imports System.DirectoryServices.AccountManagement
Imports System.IO
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Excel = Microsoft.Office.Interop.Excel


Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The path in SelectedTemplateTextBox is both the source for the dialog's starting folder and
    ''' name and, after a successful choice, the workbook that gets written.
    ''' </summary>
    Private Sub ModifyViewsExcelTemplateButton_Click(sender As Object, e As EventArgs) Handles ModifyViewsExcelTemplateButton.Click
        ' This outer handler reports any error not caught by an inner block, such as a failure
        ' while opening or saving the workbook.
        Try
            ' Create a copy of the Excel template and select the name and location of the new spreadsheet.
            Dim xlFile As New FileInfo(SelectedTemplateTextBox.Text)
            ' The dialog opens in the current file's folder with its name prefilled, so accepting
            ' the defaults targets that same file.
            Dim folderPath As String = xlFile.DirectoryName
            Dim saveFileDialog As New SaveFileDialog()
            saveFileDialog.InitialDirectory = folderPath
            saveFileDialog.FileName = xlFile.Name
            saveFileDialog.Filter = "Excel files|*.xls;*.xlsx;*.xlsm|All files (*.*)|*.*"
            ' Cancelling the dialog leaves through the Else branch below, and nothing is opened or
            ' written.
            Dim saveResult As DialogResult = saveFileDialog.ShowDialog
            If saveResult = DialogResult.OK Then
                Try
                    ' An existing file at the chosen path is reused as it is, keeping its current
                    ' contents. The embedded template bytes are written only when no file exists
                    ' there yet.
                    If System.IO.File.Exists(saveFileDialog.FileName) Then

                    Else
                        Try
                            ' Writes the template stored in the project resources as a new file at
                            ' the chosen path.
                            System.IO.File.WriteAllBytes(saveFileDialog.FileName, My.Resources.View_And_Sheet_Creator_Data)
                        Catch ex As Exception
                            ' A locked file is detected by the text of the exception message, and
                            ' the user is asked to close it.
                            If ex.Message.Contains("cannot access") Then
                                MsgBox($"Excel File is in use: '{MyFilePath}'.{vbCrLf}{vbCrLf}Please close the current Excel file before overwriting it.", , "File In Use")
                            Else
                                MsgBox("Failed to create new Excel File: " & MyFilePath & " from template." & vbCrLf & "Error: " & ex.ToString)
                            End If
                            ' Leaving here prevents Excel from being opened on a file that could
                            ' not be created.
                            Exit Sub
                        End Try
                    End If

                    ' point at the new spreadsheet
                    DoneInitializing = False
                    ' DoneInitializing stays False while the ini file and the text box are
                    ' switched to the new path. Any code that checks this flag therefore sees the
                    ' form as still initializing during the change.
                    UpdateIniWithLatestPath(saveFileDialog.FileName, True)
                    SelectedTemplateTextBox.Text = saveFileDialog.FileName
                    DoneInitializing = True
                    ' MyFilePath is set last, so the error messages above still show the value it
                    ' held before the change.
                    MyFilePath = SelectedTemplateTextBox.Text
                Catch ex As Exception
                    MsgBox("Cannot load Excel File: " & MyFilePath & vbCrLf & "Error: " & ex.ToString)
                End Try
            Else
                Exit Sub
            End If

            ' This is the chosen path; if writing the template copy failed above, the handler has already returned.
            Dim xlFilePath As String = $"{SelectedTemplateTextBox.Text}"

            ' Open Excel workbook.
            InitializeExcel(xlFilePath, True, Excel.XlWindowState.xlMaximized, False)

            ' Activate sheets and insert new data
            Dim mWorksheet2 As Excel.Worksheet = Nothing
            ' Prefers the worksheet named "Sheet2". If no sheet has that name, the first worksheet
            ' in the workbook is used instead.
            For Each xlWorksheet As Excel.Worksheet In mExcelWorkbook.Worksheets
                If xlWorksheet.Name = "Sheet2" Then
                    mWorksheet2 = xlWorksheet
                End If
            Next
            If mWorksheet2 Is Nothing Then
                For Each xlWorksheet As Excel.Worksheet In mExcelWorkbook.Worksheets
                    mWorksheet2 = xlWorksheet
                    Exit For
                Next
            End If
            ' The view and sheet tables start at row 3, while the template-name list in column A
            ' starts at row 2.
            Dim Row As Integer = 0
            Dim StartRow2 As Integer = 3
            mWorksheet2.Activate()

            ' Scrolling the sheet to its top is cosmetic, so a failure here is ignored.
            Try
                mWorksheet2.Range("C3").Select()
                mExcelApplication.Goto(mWorksheet2.Range("C1"), True)
            Catch ex As Exception
            End Try


            Try
                ' An error in the column A list is swallowed here, so the grid sections still run
                ' afterwards.
                Try
                    ' Clear the range first
                    Row = 0
                    ' Clearing stops at the first empty cell in column A, so only the contiguous
                    ' block starting at A2 is blanked.
                    While CStr(mWorksheet2.Range("A" & Row + 2).Value) <> ""
                        mWorksheet2.Range("A" & Row + 2).Value = ""
                        Row = Row + 1
                    End While
                    ' Create the list that Excel needs from the view templates
                    Row = 0
                    ' With three templates, the names land in A2, A3 and A4.
                    For Each Template As String In CurrentListOfViewTemplates
                        mWorksheet2.Range("A" & Row + 2).Value = Template
                        Row = Row + 1
                    Next
                Catch ex As Exception
                End Try

                ' ViewsPerProject
                ' Clear the range first
                Row = 0
                ' Column C alone decides how far the clearing goes. Columns D–J in the same rows
                ' are blanked along with it.
                While CStr(mWorksheet2.Range("C" & Row + StartRow2).Value) <> ""
                    mWorksheet2.Range("C" & Row + StartRow2).Value = ""
                    mWorksheet2.Range("D" & Row + StartRow2).Value = ""
                    mWorksheet2.Range("E" & Row + StartRow2).Value = ""
                    mWorksheet2.Range("F" & Row + StartRow2).Value = ""
                    mWorksheet2.Range("G" & Row + StartRow2).Value = ""
                    mWorksheet2.Range("H" & Row + StartRow2).Value = ""
                    mWorksheet2.Range("I" & Row + StartRow2).Value = ""
                    mWorksheet2.Range("J" & Row + StartRow2).Value = ""
                    Row = Row + 1
                End While
                ' Pull the data from the form into the spreadsheet
                Row = 0
                Dim iRowsToSkip = 0
                ' Rows.Count - 1 leaves out the grid's last row, which is the new-row placeholder
                ' when the grid allows adding rows. For example, a grid with 4 rows writes 3 rows
                ' into C3:J5.
                While iRowsToSkip < (ViewsPerProjectDataGrid.Rows.Count - 1)
                    ' The view grids write FormattedValue, which is the text the grid displays,
                    ' whereas the sheet grids below write the raw cell Value.
                    mWorksheet2.Range("C" & Row + StartRow2).Value = ViewsPerProjectDataGrid.Rows(iRowsToSkip).Cells(0).FormattedValue
                    mWorksheet2.Range("D" & Row + StartRow2).Value = ViewsPerProjectDataGrid.Rows(iRowsToSkip).Cells(1).FormattedValue
                    mWorksheet2.Range("E" & Row + StartRow2).Value = ViewsPerProjectDataGrid.Rows(iRowsToSkip).Cells(2).FormattedValue
                    mWorksheet2.Range("F" & Row + StartRow2).Value = ViewsPerProjectDataGrid.Rows(iRowsToSkip).Cells(3).FormattedValue
                    mWorksheet2.Range("G" & Row + StartRow2).Value = ViewsPerProjectDataGrid.Rows(iRowsToSkip).Cells(4).FormattedValue
                    mWorksheet2.Range("H" & Row + StartRow2).Value = ViewsPerProjectDataGrid.Rows(iRowsToSkip).Cells(5).FormattedValue
                    mWorksheet2.Range("I" & Row + StartRow2).Value = ViewsPerProjectDataGrid.Rows(iRowsToSkip).Cells(6).FormattedValue
                    mWorksheet2.Range("J" & Row + StartRow2).Value = ViewsPerProjectDataGrid.Rows(iRowsToSkip).Cells(7).FormattedValue
                    iRowsToSkip = iRowsToSkip + 1
                    Row = Row + 1
                End While

                ' ViewPerLevels
                ' Clear the range first
                Row = 0
                While CStr(mWorksheet2.Range("K" & Row + StartRow2).Value) <> ""
                    mWorksheet2.Range("K" & Row + StartRow2).Value = ""
                    mWorksheet2.Range("L" & Row + StartRow2).Value = ""
                    mWorksheet2.Range("M" & Row + StartRow2).Value = ""
                    mWorksheet2.Range("N" & Row + StartRow2).Value = ""
                    mWorksheet2.Range("O" & Row + StartRow2).Value = ""
                    mWorksheet2.Range("P" & Row + StartRow2).Value = ""
                    mWorksheet2.Range("Q" & Row + StartRow2).Value = ""
                    mWorksheet2.Range("R" & Row + StartRow2).Value = ""
                    Row = Row + 1
                End While
                ' Pull the data from the form into the spreadsheet
                Row = 0
                Dim iRowsToSkip2 = 0
                ' This block works like the per-project block above but fills columns K–R from
                ' ViewsPerLevelDataGrid. It starts at row 3 again, so the two tables sit side by
                ' side.
                While iRowsToSkip2 < (ViewsPerLevelDataGrid.Rows.Count - 1)
                    mWorksheet2.Range("K" & Row + StartRow2).Value = ViewsPerLevelDataGrid.Rows(iRowsToSkip2).Cells(0).FormattedValue
                    mWorksheet2.Range("L" & Row + StartRow2).Value = ViewsPerLevelDataGrid.Rows(iRowsToSkip2).Cells(1).FormattedValue
                    mWorksheet2.Range("M" & Row + StartRow2).Value = ViewsPerLevelDataGrid.Rows(iRowsToSkip2).Cells(2).FormattedValue
                    mWorksheet2.Range("N" & Row + StartRow2).Value = ViewsPerLevelDataGrid.Rows(iRowsToSkip2).Cells(3).FormattedValue
                    mWorksheet2.Range("O" & Row + StartRow2).Value = ViewsPerLevelDataGrid.Rows(iRowsToSkip2).Cells(4).FormattedValue
                    mWorksheet2.Range("P" & Row + StartRow2).Value = ViewsPerLevelDataGrid.Rows(iRowsToSkip2).Cells(5).FormattedValue
                    mWorksheet2.Range("Q" & Row + StartRow2).Value = ViewsPerLevelDataGrid.Rows(iRowsToSkip2).Cells(6).FormattedValue
                    mWorksheet2.Range("R" & Row + StartRow2).Value = ViewsPerLevelDataGrid.Rows(iRowsToSkip2).Cells(7).FormattedValue
                    iRowsToSkip2 = iRowsToSkip2 + 1
                    Row = Row + 1
                End While
            Catch ex As Exception
                ' An error anywhere in the view sections skips the rest of them. The sheet
                ' sections below still run and the workbook is still saved.
                MsgBox(ex.Message)
            End Try


            ' Second Artifact.
            'SheetsPerProject
            Try
                ' Clear the range first
                Row = 0
                ' Sheets per project go into columns S and T. Column U is neither cleared nor
                ' written.
                While CStr(mWorksheet2.Range("S" & Row + StartRow2).Value) <> ""
                    mWorksheet2.Range("S" & Row + StartRow2).Value = ""
                    mWorksheet2.Range("T" & Row + StartRow2).Value = ""
                    Row = Row + 1
                End While
                ' Pull the data from the form into the spreadsheet
                Row = 0
                Dim iRowsToSkip = 0
                While iRowsToSkip < (SheetsPerProjectDataGrid.Rows.Count - 1)
                    mWorksheet2.Range("S" & Row + StartRow2).Value = SheetsPerProjectDataGrid.Rows(iRowsToSkip).Cells(0).Value
                    mWorksheet2.Range("T" & Row + StartRow2).Value = SheetsPerProjectDataGrid.Rows(iRowsToSkip).Cells(1).Value
                    iRowsToSkip = iRowsToSkip + 1
                    Row = Row + 1
                End While

                'SheetsPerLevel
                ' Clear the range first
                Row = 0
                ' Sheets per level go into columns V and W, and clearing stops at the first empty
                ' V cell.
                While CStr(mWorksheet2.Range("V" & Row + StartRow2).Value) <> ""
                    mWorksheet2.Range("V" & Row + StartRow2).Value = ""
                    mWorksheet2.Range("W" & Row + StartRow2).Value = ""
                    Row = Row + 1
                End While
                ' Pull the data from the form into the spreadsheet
                Row = 0
                Dim iRowsToSkip2 = 0
                While iRowsToSkip2 < (SheetsPerLevelDataGrid.Rows.Count - 1)
                    mWorksheet2.Range("V" & Row + StartRow2).Value = SheetsPerLevelDataGrid.Rows(iRowsToSkip2).Cells(0).Value
                    mWorksheet2.Range("W" & Row + StartRow2).Value = SheetsPerLevelDataGrid.Rows(iRowsToSkip2).Cells(1).Value
                    iRowsToSkip2 = iRowsToSkip2 + 1
                    Row = Row + 1
                End While

            Catch ex As Exception
                ' As in the view sections, an error is reported and leaves the rest of the rows
                ' unwritten.
                MsgBox(ex.Message)
            End Try


            ' Save the workbook
            mExcelWorkbook.Save()

            ' Screen updating is set on after the writes and the save, so Excel redraws the
            ' finished sheet.
            mExcelApplication.ScreenUpdating = True

            ' The message is shown modelessly, so the handler ends without waiting for the user to
            ' close it.
            Dim UserMsg As New ModelessMessage("Finished Writing to Excel." & vbCrLf & vbCrLf &
                                               "Note: This message can be ignored and will automatically close.",
                                               "Finished Write to Excel", 0.75, 3)
            UserMsg.Show()

        Catch ex As Exception
            ' Catches errors from outside the inner blocks, such as a missing worksheet or a
            ' failed save, and shows only the message text.
            MsgBox(ex.Message)
        End Try

    End Sub
End Class
