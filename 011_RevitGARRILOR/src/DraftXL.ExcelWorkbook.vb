' Opens an Excel workbook through COM for this form and lists its named ranges and worksheets for
' the user to pick from. InitializeExcel attaches to a running instance that already holds the
' file, or starts a new Excel.Application, and then picks a default worksheet; it leaves
' mExcelApplication, mExcelWorkbook and mExcelWorksheet set for the rest of the class.
' RefreshExcelFile calls it, copies the names into ListOfExcelNamedRanges and ListOfExcelSheets,
' and closes Excel again. RefreshRadioVisibilityOptions then rebuilds ListBox1 from those lists,
' and the radio-button handlers call it when the range mode changes.
Imports Excel = Microsoft.Office.Interop.Excel 'add reference to Microsoft Excel xx.0 Object Library reference under Projects COM tab
Imports System.Runtime.InteropServices.Marshal
Imports System.IO

Partial Public Class DraftXL
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The outer While loop is the restart point: every Continue While runs ReleaseExcel and
    ''' repeats the whole attach/open sequence. Only Exit While, reached after the workbook has been
    ''' activated, leaves it. Each Exit Sub leaves the method with no worksheet chosen by this pass.
    ''' </summary>
    Private Sub InitializeExcel(ByVal strXlsFile As String, ByVal VisibleMode As Boolean, ByVal WindowState As Excel.XlWindowState, Optional ByVal OpenReadOnly As Boolean = False)
        Dim RetryResult As DialogResult
        ' This flag is set once per call and never reset, so after one silent retry every later
        ' activation failure, even after a full restart, goes straight to the prompt.
        Dim RetryAttempted As Boolean = False

        While True 'allow a retry if access to worksheet fails
            ReleaseExcel()

            Try
                ' The IDs of the Excel processes already running are recorded before any new
                ' Excel.Application is created below, and again on each pass of the retry loop. A
                ' failure while listing processes is ignored.
                ExcelProcessIDsOnStartup = New List(Of Integer)
                For Each tempProcess As Process In Process.GetProcessesByName("Excel")
                    ExcelProcessIDsOnStartup.Add(tempProcess.Id)
                Next
            Catch ex As Exception
                Dim msg As String = ex.Message
            End Try


            If File.Exists(strXlsFile) Then
                Dim t As New FileInfo(strXlsFile)
                ' A locked file is taken to be open somewhere, so the code looks for the running
                ' workbook instead of opening a second copy.
                Dim FilenameIsLocked As Boolean = IsFileLocked(t)
                Try
                    If FilenameIsLocked Then
                        Dim fileNameToLookFor = strXlsFile
                        Dim fileFound As Boolean = False

                        'check if it is open but part of a different process, so CreateObject will not detect
                        Try
                            Dim fileList = FileRoutines.ExcelHelper.GetRunningExcelFiles() 'gets running excel files (workbooks) regardless of process
                            'Find a list of running excel files (workbooks) that match our file name
                            If fileList.Count > 0 Then
                                For Each excelFile As FileRoutines.ExcelFile In fileList
                                    ' The first pass needs the display name to contain the path
                                    ' exactly as given. BindToMoniker on that path then returns
                                    ' the workbook object, and its Parent is the Excel instance
                                    ' that owns it.
                                    If excelFile.DisplayName.Contains(fileNameToLookFor) Then
                                        mExcelWorkbook = BindToMoniker(fileNameToLookFor)
                                        mExcelApplication = mExcelWorkbook.Parent
                                        fileFound = True
                                        Exit For
                                    End If
                                Next

                                ' A running workbook whose display name contains the bare file
                                ' name matches here only when its full path is the chosen file.
                                If Not fileFound Then 'try for just the name
                                    Dim nameOnlyToLookFor As String = FileRoutines.NameOnlyFromFullPath(strXlsFile)
                                    For Each excelFile As FileRoutines.ExcelFile In fileList
                                        ' The FullName comparison ignores case and uses
                                        ' Path.GetFullPath, so a relative or differently cased
                                        ' path still matches. A workbook from another folder with
                                        ' the same file name is rejected.
                                        If excelFile.DisplayName.Contains(nameOnlyToLookFor) AndAlso String.Equals(CType(excelFile.BoundObject, Excel.Workbook).FullName, Path.GetFullPath(strXlsFile), StringComparison.OrdinalIgnoreCase) Then
                                            fileNameToLookFor = excelFile.DisplayName 'record the entire name
                                            mExcelWorkbook = excelFile.BoundObject
                                            mExcelApplication = mExcelWorkbook.Parent
                                            fileFound = True
                                            Exit For
                                        End If
                                    Next
                                End If
                            End If
                        Catch ex As Exception
                            ' Any failure in the running-file search is ignored, and the code
                            ' below treats the workbook as not found.
                            Dim msg As String = ""
                        End Try

                        ' The workbook is still Nothing when neither pass found it. With
                        ' OpenReadOnly a separate read-only copy is tried; otherwise the user is
                        ' asked to close the file. OK restarts the outer loop and Cancel releases
                        ' Excel and leaves.
                        If mExcelWorkbook Is Nothing Then
                            If OpenReadOnly Then 'If the file is already open and we can't find it, open it read-only
                                Try
                                    mExcelApplication = New Excel.Application
                                    mExcelWorkbook = mExcelApplication.Workbooks.Open(strXlsFile, ReadOnly:=True)
                                Catch ex As Exception
                                    Dim response As DialogResult = MessageBox.Show("Excel file is in use.  Please close the Excel file click OK to try again." & vbCrLf & vbCrLf & "Error message: " & ex.Message, "Excel File In Use", MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                                    If response = DialogResult.OK Then
                                        Continue While
                                    Else
                                        ReleaseExcel()
                                        Exit Sub
                                    End If
                                End Try
                            Else
                                Dim response As DialogResult = MessageBox.Show("Excel file is in use.  Please close the Excel file click OK to try again.", "Excel File In Use", MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                                If response = DialogResult.OK Then
                                    Continue While
                                Else
                                    ReleaseExcel()
                                    Exit Sub
                                End If
                            End If
                        End If
                    Else 'If Not FilenameIsLocked Then
                        'Create a new excel object here and open the file

                        If OpenReadOnly Then 'open the file ReadOnly
                            ' An unlocked file always gets a new Excel instance, opened read-only
                            ' or for editing as requested.
                            mExcelApplication = New Excel.Application 'CreateObject("Excel.Application")
                            mExcelWorkbook = mExcelApplication.Workbooks.Open(strXlsFile, ReadOnly:=True)
                        Else 'open it normally
                            mExcelApplication = New Excel.Application 'CreateObject("Excel.Application")
                            mExcelWorkbook = mExcelApplication.Workbooks.Open(strXlsFile)
                        End If
                    End If


                Catch ex As Exception
                    'fall back to opening the workbook read-only in a new Excel instance
                    Try
                        ' If any open step above threw, the workbook is opened read-only, reusing
                        ' an instance already created in this pass. If that also fails, only a
                        ' message is shown, mExcelWorkbook can still be Nothing, and the Activate
                        ' call below then throws into the retry handling.
                        If mExcelApplication Is Nothing Then mExcelApplication = New Excel.Application 'CreateObject("Excel.Application")
                        mExcelWorkbook = mExcelApplication.Workbooks.Open(strXlsFile, ReadOnly:=True)
                    Catch ex2 As Exception
                        MsgBox("Unable to initialize Microsoft Excel on this computer.  Verify that Microsoft Excel is installed, run a repair on Excel/Office in the Windows control panel, or contact support if you continue to receive this error." & vbCrLf & vbCrLf & "Error: " & ex2.Message, , "Microsoft Excel Not Communicating")
                    End Try
                End Try
            Else
                MsgBox("Could not locate file: " & strXlsFile, , "Missing File")
                Exit Sub
            End If

            ' The Do loop repeats only the activation steps. Continue Do retries them against the
            ' same workbook, while Continue While starts again from scratch.
            Do
                Try
                    ' Setting the window state can fail while Excel is busy; the failure is
                    ' ignored and activation still goes ahead.
                    mExcelApplication.WindowState = WindowState
                Catch ex As Exception
                    Dim t As String = ""
                End Try

                Try
                    mExcelWorkbook.Activate()
                    ' The application is always made visible, but each workbook window takes
                    ' VisibleMode. ScreenUpdating is left off when this method returns.
                    mExcelApplication.Visible = True
                    Dim mExcelWindow As Excel.Window
                    For Each mExcelWindow In mExcelWorkbook.Windows
                        mExcelWindow.Visible = VisibleMode
                        Try
                            ReleaseComObject(mExcelWindow)
                        Catch ex As Exception

                        End Try
                    Next
                    mExcelApplication.ScreenUpdating = False
                Catch ex As Exception 'Try again once (another process may have locked the Excel file), then prompt
                    If Not RetryAttempted Then
                        RetryAttempted = True
                        ' Example: the first failure waits 2500 ms and retries, or restarts the
                        ' outer loop when no workbook was obtained. A second failure shows the
                        ' OK/Cancel prompt.
                        System.Threading.Thread.Sleep(2500) 'Pause a bit and try again
                        If mExcelWorkbook Is Nothing Then Continue While 'Potentially the file is in use by another application, start over
                        Continue Do
                    Else
                        RetryResult = MessageBox.Show("Unable to communicate with Excel worksheet.  Verify that any Excel dialog boxes are closed or manually open the excel file then click OK to continue." & vbCrLf & vbCrLf & "Error result: " & ex.Message, "Excel Not Ready", MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                        If RetryResult = DialogResult.OK Then
                            If mExcelWorkbook Is Nothing Then Continue While 'Potentially the file is in use by another application, start over
                            Continue Do
                        Else
                            mExcelWorksheet = Nothing
                            Exit Sub
                        End If
                    End If
                End Try
                Exit While
            Loop
        End While

        ' The sheet named "Sheet1" becomes the default when it exists. If several match the
        ' comparison, the last one wins because the loop does not stop.
        mExcelWorksheet = Nothing
        Dim TempSheetVariable As Excel.Worksheet
        For Each TempSheetVariable In mExcelWorkbook.Worksheets
            If TempSheetVariable.Name = "Sheet1" Then mExcelWorksheet = TempSheetVariable
        Next

        Try
            ReleaseComObject(TempSheetVariable)
        Catch ex As Exception

        End Try

        ' With no "Sheet1", the first worksheet in Worksheets order is used. A workbook with no
        ' worksheets leaves mExcelWorksheet as Nothing.
        If mExcelWorksheet Is Nothing Then 'default to the first worksheet
            Dim TempSheetVariable2 As Excel.Worksheet
            For Each TempSheetVariable2 In mExcelWorkbook.Worksheets
                mExcelWorksheet = TempSheetVariable2
                Exit For
            Next

            Try
                ReleaseComObject(TempSheetVariable2)
            Catch ex As Exception

            End Try
        End If
    End Sub

    Private Sub SpecifyRangeRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'top left/bottom right is selected
    End Sub

    ''' <summary>
    ''' CheckedChanged fires on both radio buttons when the choice switches, once for the button
    ''' being cleared and once for the one being checked. Acting only for the checked one rebuilds
    ''' the list once, and only when a file name has been entered.
    ''' </summary>
    Private Sub SpecifyRangeRadioButton_CheckedChanged_1(sender As Object, e As EventArgs) Handles SpecifyRangeRadioButton.CheckedChanged
        If ExcelFileNameTextBox.Text <> "" Then
            If SpecifyRangeRadioButton.Checked Then
                RefreshRadioVisibilityOptions()
            End If
        End If
    End Sub

    Private Sub NamedRangeRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles NamedRangeRadioButton.CheckedChanged
        If ExcelFileNameTextBox.Text <> "" Then
            If NamedRangeRadioButton.Checked Then
                RefreshRadioVisibilityOptions()
            End If
        End If
    End Sub

    Private Sub RefreshExcelFile()
        ' Both lists are cleared first, so a failed or cancelled open leaves them empty instead of
        ' showing the previous file's names.
        If DoneInitializing Then
            ListOfExcelNamedRanges.Clear() : ListOfExcelSheets.Clear()
            Try
                If File.Exists(ExcelFileNameTextBox.Text) Then
                    ' The read-only checkbox is passed through. A Nothing workbook afterwards
                    ' means the user cancelled or Excel could not open the file, and the Exit Try
                    ' skips straight to rebuilding the list box.
                    InitializeExcel(ExcelFileNameTextBox.Text, True, Excel.XlWindowState.xlMinimized, CheckBoxOpenReadOnly.Checked)
                    If mExcelWorkbook Is Nothing Then Exit Try

                    Try
                        mExcelApplication.WindowState = Excel.XlWindowState.xlMinimized
                    Catch ex As Exception

                    End Try

                    Dim tempname As Excel.Name
                    For Each tempname In mExcelWorkbook.Names
                        ' Named ranges with Visible set to False are included only when
                        ' ShowNonVisRangesCheckBox is ticked. Each entry, sheet entries included,
                        ' is prefixed with the Chr(149) character.
                        If ShowNonVisRangesCheckBox.Checked Then
                            ListOfExcelNamedRanges.Add(Chr(149) & tempname.Name)
                        Else
                            If tempname.Visible Then
                                ListOfExcelNamedRanges.Add(Chr(149) & tempname.Name)
                            End If
                        End If
                    Next

                    Try
                        ReleaseComObject(tempname)
                    Catch ex As Exception

                    End Try

                    Dim TempSheetVariable As Excel.Worksheet
                    For Each TempSheetVariable In mExcelWorkbook.Worksheets
                        ListOfExcelSheets.Add(Chr(149) & TempSheetVariable.Name)
                    Next

                    Try
                        ReleaseComObject(TempSheetVariable)
                    Catch ex As Exception

                    End Try

                    ' This undoes the ScreenUpdating = False left by InitializeExcel and shows the
                    ' workbook windows again before the workbook is closed without saving.
                    mExcelApplication.ScreenUpdating = True 'Reset to screen updating

                    'make the workbook windows visible again
                    Dim TempSheetVariable2 As Excel.Window
                    For Each TempSheetVariable2 In mExcelWorkbook.Windows
                        TempSheetVariable2.Visible = True
                    Next

                    Try
                        ReleaseComObject(TempSheetVariable2)
                    Catch ex As Exception

                    End Try
                    CloseExcelWithoutSave()
                End If
            Catch ex As Exception
                MsgBox(ex.Message, , "Error")
            End Try

            ' Runs even after an error, so ListBox1 always reflects the lists as they now stand,
            ' which may be empty.
            RefreshRadioVisibilityOptions()
        End If
    End Sub

    Private Sub RefreshRadioVisibilityOptions()
        If DoneInitializing Then
            Try
                ' The search box and the non-visible-ranges checkbox appear only in named-range
                ' mode. The cell-address boxes appear only in sheet mode, and the list box is
                ' resized to the width each mode uses.
                TextBoxSearch.Visible = NamedRangeRadioButton.Checked
                LabelSearch.Visible = TextBoxSearch.Visible
                ListBox1.Items.Clear()
                If NamedRangeRadioButton.Checked Then 'we want named Range
                    ListBox1.SetBounds(ListBox1.Location.X, ListBox1.Location.Y, 270, ListBox1.Height)
                    ShowNonVisRangesCheckBox.Visible = True : TopLeftCellTextBox.Visible = False : TopLeftLabel.Visible = False : BottomRightCellTextbox.Visible = False : BottomRightLabel.Visible = False
                    Listbox1Label.Text = "Named Ranges (Multi-Select):"
                    ListBox1.Items.Clear()
                    For Each ExcelNamedRange In ListOfExcelNamedRanges
                        ' The filter is a case-insensitive substring match on the entry text, so
                        ' the search "TOT" keeps a range named "Totals". An empty search keeps
                        ' every entry.
                        If TextBoxSearch.Text = "" Or ExcelNamedRange.ToLower.Contains(TextBoxSearch.Text.ToLower) Then ListBox1.Items.Add(ExcelNamedRange)
                    Next
                    ' The first entry is pre-selected so there is always a selection when the list
                    ' has items. The sheet list below is never filtered by the search text.
                    If ListBox1.Items.Count > 0 Then ListBox1.SetSelected(0, True)
                Else 'we want sheet range
                    TopLeftCellTextBox.Visible = True : TopLeftLabel.Visible = True : BottomRightCellTextbox.Visible = True : BottomRightLabel.Visible = True
                    ShowNonVisRangesCheckBox.Visible = False
                    Listbox1Label.Text = "Sheets (Mulit-Select):"
                    ListBox1.SetBounds(ListBox1.Location.X, ListBox1.Location.Y, 120, ListBox1.Height)
                    For Each ExcelSheet In ListOfExcelSheets
                        ListBox1.Items.Add(ExcelSheet)
                    Next
                    If ListBox1.Items.Count > 0 Then ListBox1.SetSelected(0, True)
                End If
            Catch ex As Exception
                MsgBox(ex.Message, , "Error")
            End Try
        End If
    End Sub
End Class
