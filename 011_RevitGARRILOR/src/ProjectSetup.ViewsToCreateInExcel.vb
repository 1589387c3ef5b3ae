Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop

Partial Public Class ProjectSetup
  Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' Clears the old data rows, writes the current grid rows, saves, shows the workbook and brings
  ''' its window forward. Any error, including a rethrown write error, releases Excel and shows the
  ''' message.
  ''' </summary>
  Private Sub EditViewsToCreateInExcelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditViewsToCreateInExcelButton.Click
    Try
      Dim ExcelFileName As String = SelectedTemplateTextBox.Text
      InitializeExcel(ExcelFileName, True, Excel.XlWindowState.xlMaximized, False)
      Dim myWorksheet As Excel.Worksheet
      ' A worksheet named "Sheet1" is preferred; otherwise the fallback below takes the first
      ' worksheet in the workbook's order.
      For Each myWorksheet In mExcelWorkbook.Worksheets
        If myWorksheet.Name = "Sheet1" Then
          mExcelWorksheet = myWorksheet
        End If
      Next
      If mExcelWorksheet Is Nothing Then
        For Each myWorksheet In mExcelWorkbook.Worksheets
          mExcelWorksheet = myWorksheet
          Exit For
        Next
      End If
      mExcelWorksheet.Activate()
      ' Selecting and scrolling to A5 only affect the display, so failures here are ignored and
      ' the write goes on.
      Try
        mExcelWorksheet.Range("A5").Select()
        mExcelApplication.Goto(mExcelWorksheet.Range("A5"), True)
      Catch ex As Exception
      End Try
      Dim row As Integer = 0
      Dim firstDataRow As Integer = 5
      Dim NUM_SHEETS_IN_TEMPLATE As Integer = 3
      Try
        row = 0

        ' Clearing stops at the first row whose column A is empty. For example, with names in A5
        ' to A7, rows 5 to 7 are blanked and the loop stops at A8. Data below a blank name cell is
        ' left in place.
        While CStr(mExcelWorksheet.Range("A" & (row + firstDataRow)).Value) <> ""
          mExcelWorksheet.Range("A" & (row + firstDataRow)).Value = ""
          mExcelWorksheet.Range("B" & (row + firstDataRow)).Value = ""
          mExcelWorksheet.Range("C" & (row + firstDataRow)).Value = ""
          mExcelWorksheet.Range("D" & (row + firstDataRow)).Value = ""
          mExcelWorksheet.Range("E" & (row + firstDataRow)).Value = ""
          mExcelWorksheet.Range("F" & (row + firstDataRow)).Value = ""
          mExcelWorksheet.Range("G" & (row + firstDataRow)).Value = ""
          mExcelWorksheet.Range("H" & (row + firstDataRow)).Value = ""
          mExcelWorksheet.Range("I" & (row + firstDataRow)).Value = ""
          row += 1
        End While

        ' Writing Views
        row = 0
        Dim i As Integer = 0
        ' The loop stops one short of Rows.Count, so the grid's last row is never written. With 4
        ' grid rows, rows 0 to 2 go to sheet rows 5 to 7. FormattedValue writes each cell's
        ' displayed text.
        While i < ViewsToCreateDataGrid.Rows.Count - 1
          mExcelWorksheet.Range("A" & (row + firstDataRow)).Value = ViewsToCreateDataGrid.Rows(i).Cells(0).FormattedValue
          mExcelWorksheet.Range("B" & (row + firstDataRow)).Value = ViewsToCreateDataGrid.Rows(i).Cells(1).FormattedValue
          mExcelWorksheet.Range("C" & (row + firstDataRow)).Value = ViewsToCreateDataGrid.Rows(i).Cells(2).FormattedValue
          mExcelWorksheet.Range("D" & (row + firstDataRow)).Value = ViewsToCreateDataGrid.Rows(i).Cells(3).FormattedValue
          mExcelWorksheet.Range("E" & (row + firstDataRow)).Value = ViewsToCreateDataGrid.Rows(i).Cells(4).FormattedValue
          mExcelWorksheet.Range("F" & (row + firstDataRow)).Value = ViewsToCreateDataGrid.Rows(i).Cells(5).FormattedValue
          mExcelWorksheet.Range("G" & (row + firstDataRow)).Value = ViewsToCreateDataGrid.Rows(i).Cells(6).FormattedValue
          mExcelWorksheet.Range("H" & (row + firstDataRow)).Value = ViewsToCreateDataGrid.Rows(i).Cells(7).FormattedValue
          mExcelWorksheet.Range("I" & (row + firstDataRow)).Value = ViewsToCreateDataGrid.Rows(i).Cells(8).FormattedValue
          i += 1
          row += 1
        End While
      Catch ex As Exception
        Throw
      End Try
      ' The write loop's errors are passed on to the outer handler above, so a partial list is
      ' not saved here.
      mExcelWorkbook.Save()
      mExcelApplication.ScreenUpdating = True
      ' Screen updating is turned back on and every workbook window is made visible after the
      ' save, so the user sees the saved workbook.
      For Each window As Excel.Window In mExcelWorkbook.Windows
        window.Visible = True
      Next
      Dim theMessage As New ModelessMessage("Finished Writing to Excel." & vbCrLf & vbCrLf & _
         "Note: This message can be ignored and will automatically close.", "Finished Write to Excel", 0.75, 3)
      theMessage.Show()

      ' FileInfo.Name is the file name without its folder, and it is used as the window title to
      ' look up Excel's window.
      Dim fi As New IO.FileInfo(ExcelFileName)

      Dim hExcel As IntPtr = FindWindowByTitle(fi.Name)
      SetForegroundWindow(hExcel)
      ' Excel is released only after its window has been brought to the foreground.
      ReleaseExcel()
    Catch ex As Exception
      ReleaseExcel()
      MsgBox(ex.Message)
    End Try
  End Sub

  ''' <summary>
  ''' Replaces NewViewsToCreate and the grid with the rows read from the sheet. It then closes the
  ''' workbook without saving, brings the form back to the front and releases Excel.
  ''' </summary>
  Private Sub ReloadViewsToCreateFromExcelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReloadViewsToCreateFromExcelButton.Click
    Try
      NewViewsToCreate = New List(Of ViewInfoToCreate)

      ' The flag is off while rows are cleared, so handlers that check it, such as
      ' ManualInputSheetsRadioButton_CheckedChanged, ignore changes made here.
      DoneInitializing = False
      ViewsToCreateDataGrid.Rows.Clear()
      DoneInitializing = True
      Dim ExcelFileName As String = SelectedTemplateTextBox.Text
      InitializeExcel(ExcelFileName, True, Excel.XlWindowState.xlMinimized, True)
      Dim newViewToCreate As ViewInfoToCreate
      Dim myWorksheet As Excel.Worksheet
      For Each myWorksheet In mExcelWorkbook.Worksheets
        If myWorksheet.Name = "Sheet1" Then
          mExcelWorksheet = myWorksheet
        End If
      Next
      If mExcelWorksheet Is Nothing Then
        For Each myWorksheet In mExcelWorkbook.Worksheets
          mExcelWorksheet = myWorksheet
          Exit For
        Next
      End If
      Dim row As Integer = 0
      Dim firstDataRow As Integer = 5
      Dim NUM_SHEETS_IN_TEMPLATE As Integer = 3
      Try
        row = 0
        'Gets the values of each view to be created at the start of the sheet
        While CStr(mExcelWorksheet.Range("A" & (row + firstDataRow)).Value) <> ""
          newViewToCreate.Name = mExcelWorksheet.Range("A" & (row + firstDataRow)).Value
          newViewToCreate.LevelName = mExcelWorksheet.Range("B" & (row + firstDataRow)).Value
          newViewToCreate.SubDisciplineOverride = mExcelWorksheet.Range("C" & (row + firstDataRow)).Value
          newViewToCreate.ViewTemplateName1 = mExcelWorksheet.Range("D" & (row + firstDataRow)).Value
          newViewToCreate.ViewTemplateName2 = mExcelWorksheet.Range("E" & (row + firstDataRow)).Value
          newViewToCreate.ViewTemplateName3 = mExcelWorksheet.Range("F" & (row + firstDataRow)).Value
          newViewToCreate.ViewTemplateName4 = mExcelWorksheet.Range("G" & (row + firstDataRow)).Value
          newViewToCreate.ViewType = mExcelWorksheet.Range("H" & (row + firstDataRow)).Value
          ' Only these exact lowercase spellings are capitalised. Any other value, such as "PLAN"
          ' or "Section", passes through unchanged.
          If newViewToCreate.ViewType = "plan" Then
            newViewToCreate.ViewType = "Plan"
          ElseIf newViewToCreate.ViewType = "ceiling" Then
            newViewToCreate.ViewType = "Ceiling"
          ElseIf newViewToCreate.ViewType = "drafting" Then
            newViewToCreate.ViewType = "Drafting"
          ElseIf newViewToCreate.ViewType = "area" Then
            newViewToCreate.ViewType = "Area"
          ElseIf newViewToCreate.ViewType = "structural" Then
            newViewToCreate.ViewType = "Structural"
          End If
          newViewToCreate.PlaceOnSheetNum = mExcelWorksheet.Range("I" & (row + firstDataRow)).Value
          NewViewsToCreate.Add(newViewToCreate)
          ViewsToCreateDataGrid.Rows.Add(newViewToCreate.Name, newViewToCreate.LevelName,
                                         newViewToCreate.SubDisciplineOverride, newViewToCreate.ViewTemplateName1,
                                         newViewToCreate.ViewTemplateName2, newViewToCreate.ViewTemplateName3,
                                         newViewToCreate.ViewTemplateName4, newViewToCreate.ViewType,
                                         newViewToCreate.PlaceOnSheetNum)
          row += 1
        End While
      Catch ex As Exception
        MsgBox(ex.Message)
      End Try

      mExcelApplication.ScreenUpdating = True
      For Each window As Excel.Window In mExcelWorkbook.Windows
        window.Visible = True
      Next
      ' The workbook is closed unsaved because reading makes no changes. Activate brings the form
      ' back, since Excel was opened minimized.
      CloseExcelWithoutSave()
      Activate()
      ReleaseExcel()
      MsgBox("Finished reloading from Excel.", , "Finished Reload")
    Catch ex As Exception
      MsgBox(ex.Message)
    End Try
  End Sub

  ''' <summary>
  ''' Empties only the grid. NewViewsToCreate keeps whatever the last reload put in it.
  ''' </summary>
  Private Sub ClearViewsToBeCreatedButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearViewsToBeCreatedButton.Click
    DoneInitializing = False
    ViewsToCreateDataGrid.Rows.Clear()
    DoneInitializing = True
  End Sub

  ''' <summary>
  ''' Empties the sheets grid, with the flag off so DoneInitializing-guarded handlers ignore the
  ''' change.
  ''' </summary>
  Private Sub ClearButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearButton.Click
    DoneInitializing = False
    SheetsToCreateDataGrid.Rows.Clear()
    DoneInitializing = True
  End Sub

  ''' <summary>
  ''' The Clear button follows the manual-input choice only after initialization, so a change of
  ''' Checked made during setup leaves its visibility as it is.
  ''' </summary>
  Private Sub ManualInputSheetsRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ManualInputSheetsRadioButton.CheckedChanged
    If DoneInitializing Then
      ClearButton.Visible = ManualInputSheetsRadioButton.Checked
    End If
  End Sub

  ''' <summary>
  ''' Unlike the sheets radio button, this one has no DoneInitializing check, so it also updates
  ''' during setup.
  ''' </summary>
  Private Sub ManualInputViewsRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ManualInputViewsRadioButton.CheckedChanged
    ClearViewsToBeCreatedButton.Visible = ManualInputViewsRadioButton.Checked
  End Sub

  ''' <summary>
  ''' Rebuilds both the sheet list and the view list from the template arrays just read from the
  ''' workbook.
  ''' </summary>
  Private Sub ReloadTemplateButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReloadTemplateButton.Click
    ' set the template arrays from the Excel Workbook
    SetTemplateArraysFromExcel(SelectedTemplateTextBox.Text)
    ' Empty the existing list and reload it from the modified template arrays
    RefreshSheetListFromModifiedTemplate()
    ' Empty the existing list and reload it from the modified template arrays
    RefreshViewListFromModifiedTemplate()
    MsgBox("Finished reloading from Excel.", , "Finished Reload")
  End Sub

  ''' <summary>
  ''' Does the same as ReloadTemplateButton_Click: both lists are refreshed, not only the views.
  ''' </summary>
  Private Sub ReloadViewsTemplateFromExcelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReloadViewsTemplateFromExcelButton.Click
    ' set the template arrays from the Excel Workbook
    SetTemplateArraysFromExcel(SelectedTemplateTextBox.Text)
    ' Empty the existing list and reload it from the modified template arrays
    RefreshSheetListFromModifiedTemplate()
    ' Empty the existing list and reload it from the modified template arrays
    RefreshViewListFromModifiedTemplate()
    MsgBox("Finished reloading from Excel.", , "Finished Reload")
  End Sub

End Class
