' Moves a two-column list of sheet numbers and names between SheetsToCreateDataGrid and an Excel
' workbook, using columns K and L from row 5 down. The edit handler writes the grid into the
' worksheet, saves the workbook and brings Excel to the front so the user can change the list
' there. The reload handler reads those cells back into NewSheetsToCreate and the grid, then
' closes the workbook without saving. Both handlers open the workbook through InitializeExcel, put
' "Sheet1" (or else the first worksheet) into mExcelWorksheet, and release Excel through
' ReleaseExcel.
Imports Microsoft.Office.Interop.Excel

Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

    Private Sub EditListsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditListsButton.Click
        Try
            Dim SelectedTemplate As String = SelectedTemplateTextBox.Text

            InitializeExcel(SelectedTemplate, True, XlWindowState.xlMaximized, False)

            Dim xlSheet As Microsoft.Office.Interop.Excel.Worksheet

            ' try to find the sheet with the desired name
            For Each xlSheet In mExcelWorkbook.Worksheets
                ' Worksheet names are unique in a workbook, so at most one sheet matches; with no
                ' Exit For the loop still visits every sheet.
                If xlSheet.Name = "Sheet1" Then
                    mExcelWorksheet = xlSheet
                End If
            Next

            ' if did not find the named sheet, then pick the first one
            If mExcelWorksheet Is Nothing Then
                For Each xlSheet In mExcelWorkbook.Worksheets
                    mExcelWorksheet = xlSheet
                    Exit For
                Next
            End If

            mExcelWorksheet.Activate()

            ' make sure the first visible cell in case the user does not see lists or they do not show properly on activation
            Try
                ' Errors from selecting or scrolling to K5 are swallowed so they cannot stop the
                ' write below.
                mExcelWorksheet.Range("K5").Select()
                mExcelApplication.Goto(mExcelWorksheet.Range("K5"), True)
            Catch ex As Exception
            End Try

            Dim TopRowNum As Integer = 0
            Dim RowCount As Integer = 0

            Dim ListRowOffset As Integer = 5
            Dim ListColOffset As Integer = 3

            Try
                RowCount = 0
                ' Clears old pairs from row 5 downward until the first blank K cell, since an
                ' empty cell gives "" through CStr. An L value beside a blank K cell, and any rows
                ' after a gap, are left in place.
                Do While CStr(mExcelWorksheet.Range("K" & (RowCount + ListRowOffset)).Value) <> ""
                    mExcelWorksheet.Range("K" & (RowCount + ListRowOffset)).Value = ""
                    mExcelWorksheet.Range("L" & (RowCount + ListRowOffset)).Value = ""
                    RowCount = RowCount + 1
                Loop

                RowCount = 0

                ' Stops one short of the grid's last row, so a grid of 4 rows writes 3 pairs into
                ' K5:L7.
                For Index = 0 To SheetsToCreateDataGrid.Rows.Count - 2

                    mExcelWorksheet.Range("K" & (RowCount + ListRowOffset)).Value = SheetsToCreateDataGrid.Rows.Item(Index).Cells(0).Value
                    mExcelWorksheet.Range("L" & (RowCount + ListRowOffset)).Value = SheetsToCreateDataGrid.Rows.Item(Index).Cells(1).Value

                    RowCount = RowCount + 1
                Next

            Catch ex As Exception
                ' A failure while writing only shows a message; the workbook is still saved and
                ' shown afterwards.
                MsgBox(ex.Message)
            End Try

            mExcelWorkbook.Save()

            mExcelApplication.ScreenUpdating = True

            For Each xlWin As Microsoft.Office.Interop.Excel.Window In mExcelWorkbook.Windows
                xlWin.Visible = True
            Next

            Dim Modeless As New ModelessMessage("Finished Writing to Excel." & vbCrLf & vbCrLf &
                                                "Note: This message can be ignored and will automatically close.",
                                                "Finished Write to Excel", 0.75, 3)
            Modeless.Show()

            Dim ExcelFile As New IO.FileInfo(SelectedTemplate)
            ' Matches the file name without its folder against the main window titles of the
            ' running processes.
            Dim ExcelWindowHandle = FindWindowByTitle(ExcelFile.Name)
            SetForegroundWindow(ExcelWindowHandle)
            ReleaseExcel()
        Catch ex As Exception
            MsgBox(ex.Message)
            ReleaseExcel()
        End Try
    End Sub

    ''' <summary>
    ''' Returns the main window handle of the first process whose title contains Title. If no title
    ''' matches, the function ends without a Return and yields IntPtr.Zero.
    ''' </summary>
    Function FindWindowByTitle(ByVal Title As String) As IntPtr

        For Each prog As System.Diagnostics.Process In System.Diagnostics.Process.GetProcesses
            If prog.MainWindowTitle.Contains(Title) Then
                Dim Window = prog.MainWindowHandle
                Return Window
            End If
        Next
    End Function

    Private Sub ReloadListsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReloadListsButton.Click
        Try
            ' A fresh list, so a reload replaces earlier data instead of adding to it.
            NewSheetsToCreate = New List(Of SheetInfoToCreate)

            DoneInitializing = False
            SheetsToCreateDataGrid.Rows.Clear()
            DoneInitializing = True

            Dim SelectedTemplate As String = SelectedTemplateTextBox.Text

            InitializeExcel(SelectedTemplate, True, Microsoft.Office.Interop.Excel.XlWindowState.xlMinimized, True)

            Dim xlSheet As Microsoft.Office.Interop.Excel.Worksheet

            ' try to find the sheet with the desired name
            For Each xlSheet In mExcelWorkbook.Worksheets
                If xlSheet.Name = "Sheet1" Then
                    mExcelWorksheet = xlSheet
                End If
            Next

            ' if did not find the named sheet, then pick the first one
            If mExcelWorksheet Is Nothing Then
                For Each xlSheet In mExcelWorkbook.Worksheets
                    mExcelWorksheet = xlSheet
                    Exit For
                Next
            End If

            Dim TopRowNum As Integer = 0

            Dim RowCount As Integer = 0
            Dim ListRowOffset As Integer = 5
            Dim ListColOffset As Integer = 3

            Dim Info As SheetInfoToCreate
            Try
                ' read data into NewSheetsToCreate
                Do While CStr(mExcelWorksheet.Range("K" & (RowCount + ListRowOffset)).Value) <> ""

                    ' Reading stops at the first blank K cell, the same rule the edit handler uses
                    ' when clearing. Rows written there therefore come back in the same order.
                    Info.Number = mExcelWorksheet.Range("K" & (RowCount + ListRowOffset)).Value
                    Info.Name = mExcelWorksheet.Range("L" & (RowCount + ListRowOffset)).Value

                    NewSheetsToCreate.Add(Info)
                    SheetsToCreateDataGrid.Rows.Add(Info.Number, Info.Name)

                    RowCount = RowCount + 1

                Loop
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

            mExcelApplication.ScreenUpdating = True

            For Each xlWin As Microsoft.Office.Interop.Excel.Window In mExcelWorkbook.Windows
                xlWin.Visible = True
            Next

            ' The workbook is closed without saving, so a reload never changes the file. Activate
            ' then brings this form back to the front before Excel is released.
            CloseExcelWithoutSave()
            Activate()
            ReleaseExcel()

            MsgBox("Finished reloading from Excel.", , "Finished Reload")
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

End Class
