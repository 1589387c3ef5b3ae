' Exports parameter values of the selected Revit elements into an Excel workbook through
' late-bound COM interop, after checking the selection and asking where to save. The click handler
' either calls SetupTemplateFromParameters or, when the existing-file option is chosen, opens the
' file with InitializeExcel. Either way mExcelWorksheet must be set before anything is written. It
' writes the two match names and the parameter headers into row 6. It then fills the block from A7
' down with the array built by TransferElementSetToParameterArray, re-targets the
' ParameterValueList name and Table1 to that block, saves, and releases Excel. The async callback
' appends worker results into MyTransferArray under a lock, advancing InsertIndex.
Imports System
Imports System.Drawing
Imports System.Collections
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports Autodesk.Revit
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.Attributes
Imports System.IO
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.VisualBasic.Logging
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.Diagnostics.Eventing.Reader
Imports Autodesk.Revit.Creation
Imports System.Linq
Imports System.Security.Cryptography
Imports System.Reflection.Emit
Imports System.Data.SqlClient

Partial Public Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Progress value that UpdateUI copies into ProgressBar1.
    ''' </summary>
    Private ProgCurrent As Integer
    ''' <summary>
    ''' Flat element offset into MyTransferArray where the next asynchronous result is copied; it
    ''' counts values, not rows, and only changes under _lockObject.
    ''' </summary>
    Private InsertIndex As Integer
    Private CompletedAllThreads As Boolean
    ''' <summary>
    ''' One row per exported element; columns are the two match columns followed by one column per
    ''' entry in ParameterNamesToWrite, which is the same shape later written to the sheet from A7.
    ''' </summary>
    Private MyTransferArray As Object(,)
    Private MyFilePath As String
    ''' <summary>
    ''' Written to cells A6 and B6 as the headers of the two match columns.
    ''' </summary>
    Private ParameterNameToMatch1 As String
    Private ParameterNameToMatch2 As String
    ''' <summary>
    ''' Header names written across row 6 after the two match columns, one per exported parameter
    ''' column.
    ''' </summary>
    Private ParameterNamesToWrite() As String

    ' variables for Excel
    Private mExcelApplication As Object
    Private mExcelWorkbook As Object
    Private mExcelWorksheet As Object


#Region "Excel Export and Import"

    ''' <summary>
    ''' Guard checks run first and each exits before any Excel work starts, so the progress bar and
    ''' cancel button only appear once a valid export is possible.
    ''' </summary>
    Private Sub ExportToExcelButton_Click(sender As Object, e As EventArgs) Handles ExportToExcelButton.Click
        ExportingToCSV = False
        FinishedLabel.Visible = False
        DebugID = "RFT1"

        ' Exporting several schedules takes a separate path, and the single-export checks below do
        ' not apply to it.
        If RadioButtonScheduledParams.Checked And ListBoxSchedules.SelectedItems.Count > 1 Then

            Call ExportMultipleSchedulesToExcel()

            Exit Sub
        End If

        If RadioButtonSelectedParams.Checked And ListBoxParamsToExport.Items.Count = 0 Then
            MsgBox("No parameters selected for export.",
                   vbOKOnly, "Select Parameters for Export")
            Exit Sub
        End If

        If RadioButtonScheduledParams.Checked And ListBoxParamsToExport.Items.Count = 0 Then
            MsgBox("No schedule selected for parameter export.",
                   vbOKOnly, "Select Scheduled Parameters for Export")
            Exit Sub
        End If

        If ElementsToModifyList.Count = 0 Then
            MsgBox("No elements selected for export." & vbCrLf & vbCrLf &
                   "Select elements in Revit or use the 'Filter' tab to create a selection set.",
                   vbOKOnly, "Select Elements for Export")
            Exit Sub
        End If

        ExcelCancelButton.Visible = True
        HasCancelled = False
        ProgressBar1.Visible = True

        Dim saveFileDialog1 As New SaveFileDialog

        Dim MyDocPath As String
        MyDocPath = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Dim GoodFilePath As String
        GoodFilePath = MyDocPath & "\BradeRia Files\"

        My.Computer.FileSystem.CreateDirectory(GoodFilePath)

        Dim userInput As String
        Dim AllRevitFilesLocation As String
        Dim MyFolderDialogPath As String
        Dim RevitFileLength As Integer
        Dim LastSlashChr As Integer

        ' The default folder comes from the central model path when the document is workshared and
        ' has one, otherwise from the local document path.
        If UseProjectPathCheckBox.Checked = True Then
            If MyDoc.IsWorkshared = True Then
                If MyDoc.GetWorksharingCentralModelPath() IsNot Nothing Then
                    AllRevitFilesLocation = ModelPathUtils.ConvertModelPathToUserVisiblePath(MyDoc.GetWorksharingCentralModelPath())
                End If
            End If
            userInput = MyDoc.PathName

            Dim MyCentralPath As String

            If AllRevitFilesLocation <> Nothing Then
                MyCentralPath = AllRevitFilesLocation
            Else
                MyCentralPath = userInput
            End If

            ' Scans for the last separator of either kind; for "C:\Proj\Model.rvt" LastSlashChr
            ' ends at 8, giving the folder "C:\Proj\".
            RevitFileLength = Len(MyCentralPath)
            For i As Integer = 1 To RevitFileLength
                If Mid(MyCentralPath, i, 1) = "\" Or Mid(MyCentralPath, i, 1) = "/" Then
                    LastSlashChr = i
                End If
            Next

            MyFolderDialogPath = ""
            Dim ExportPath As String
            ExportPath = ""

            ' With no separator, as for a path with no folder part, the user's Documents subfolder
            ' created above is used instead.
            If LastSlashChr > 0 Then
                MyFolderDialogPath = Mid(MyCentralPath, 1, LastSlashChr)
            Else
                MyFolderDialogPath = GoodFilePath
            End If

            ExportPath = MyFolderDialogPath & "Excel Exports\"

            ' A failure to create the folder is ignored here; the Directory.Exists test below
            ' decides whether the subfolder is used.
            Try
                My.Computer.FileSystem.CreateDirectory(ExportPath)
            Catch ex As Exception
                Dim debugmessage As String
                debugmessage = ""
            End Try

            If Directory.Exists(ExportPath) Then
                MyFolderDialogPath = ExportPath
            End If
        Else
            ' Without the project-path option, the dialog reopens in the folder of the previous
            ' export, if there was one.
            If LastUsedExportFilePath <> "" Then
                MyFolderDialogPath = ExtractFolderFromPath(LastUsedExportFilePath)
            Else
                MyFolderDialogPath = GoodFilePath
            End If
        End If

        If RadioButtonScheduledParams.Checked And ListBoxSchedules.SelectedItem IsNot Nothing Then
            saveFileDialog1.FileName = ListBoxSchedules.SelectedItem.ToString & ".xlsx"
        Else
            If LastUsedExportFilePath <> "" Then
                ' Swapping a .csv extension lets a previous CSV export suggest the same name as a
                ' workbook.
                saveFileDialog1.FileName = ExtractFilename(LastUsedExportFilePath.Replace(".csv", ".xlsx"))
            Else
                saveFileDialog1.FileName = "ParameterTransformerExport.xlsx"
            End If
        End If

        saveFileDialog1.InitialDirectory = MyFolderDialogPath
        saveFileDialog1.Filter = "Excel files|*.xls;*.xlsx;*.xlsm|All files (*.*)|*.*"

        Dim result As DialogResult = saveFileDialog1.ShowDialog
        Dim SetupWasGood As Boolean

        If result = DialogResult.OK Then ' Test result.
            MyFilePath = saveFileDialog1.FileName
            LastUsedExportFilePath = saveFileDialog1.FileName

            SetupWasGood = False

            ' For a new file the template is built first; the existence check below then confirms
            ' that setup produced the file.
            If RadioButtonExistingFile.Checked = False Then
                SetupWasGood = SetupTemplateFromParameters(ListBoxSchedules.SelectedItem)
                If SetupWasGood = False Then
                    Exit Sub
                End If
            End If

            If File.Exists(MyFilePath) = False Then
                MsgBox("File not found: " & MyFilePath, vbOKOnly, "File Not Found")
                Exit Sub
            End If

            DebugID = "RFT2"
            'this is where we export to existing excel file

            If RadioButtonExistingFile.Checked = True Then
                InitializeExcel(MyFilePath, True, Microsoft.Office.Interop.Excel.XlWindowState.xlMinimized, False)
            End If

            ' Both the template path and InitializeExcel are expected to leave the worksheet set;
            ' Nothing here means Excel could not be opened.
            If mExcelWorksheet Is Nothing Then
                MsgBox("Process Cancelled.", vbOKOnly, "Excel Initialization Failed")
                Exit Sub
            End If

            DebugID = "RFT3"
            ReadXLToArray(False)

            'Write instructions that the parameters will be used for filtering
            'Specifically need comparison instructions for match
            Try
                ' This is the first write to the sheet, so a COM failure here is reported as Excel
                ' not being ready, and Excel is released.
                mExcelWorksheet.Range("A" & 6).Value = ParameterNameToMatch1
                mExcelWorksheet.Range("B" & 6).Value = ParameterNameToMatch2
            Catch ex As Exception
                Dim debugmessage As String
                debugmessage = ""
                MsgBox("Excel is not ready.  Try closing all Excel windows and try again.", vbOKOnly, "Excel Not Ready")
                ReleaseExcel()
                Exit Sub
            End Try

            'now to write the parameter names into the table
            If RadioButtonExistingFile.Checked = True Then
                Dim column As Integer
                column = 0
                Dim currentcell As String

                Try
                    ' ColumnLetter is given column + 3, the index just past the two match columns,
                    ' so each name lands next to the previous one in row 6.
                    currentcell = ColumnLetter(column + 3)

                    For Each pname As String In ParameterNamesToWrite
                        mExcelWorksheet.Range(currentcell & 6).Value = pname
                        column = column + 1
                        currentcell = ColumnLetter(column + 3)
                    Next
                Catch ex As Exception
                    Dim debugmessage As String
                    debugmessage = ""
                End Try
            End If

            Try
                ' Excel is minimized and the form reactivated so the user stays in Revit while the
                ' data is prepared.
                mExcelApplication.WindowState = Microsoft.Office.Interop.Excel.XlWindowState.xlMinimized
            Catch ex As Exception
                Dim debugmessage As String
                debugmessage = ""
            End Try
            Activate()

            Const ExcelTableName As String = "Table1"

            Try
                ' Dir returns an empty string when the file does not exist, so only the Else
                ' branch reacts.
                If Dir(MyFilePath) <> "" Then

                Else
                    MsgBox("Failed to find Excel File: " & MyFilePath & "." & vbCrLf &
                           "Try using the View/Edit button first.")
                    Exit Sub
                End If

                Dim mDisplayAlerts As String
                Dim mReplace As String
                Dim mQuoteprefix As String
                Dim mPastespecial As String
                mDisplayAlerts = ""
                mReplace = ""
                mQuoteprefix = ""
                mPastespecial = ""
                ProgressBar1.Maximum = ElementsToModifyList.Count
                ProgressBar1.Value = 0
                ProgressBar1.Refresh()

                Dim ProgStart As Integer
                ProgStart = 0

                ' Turning alerts off keeps Excel from stopping the export with prompts while
                ' ranges are cleared and overwritten.
                mExcelApplication.DisplayAlerts = False

                Dim mySheetElementResult As Microsoft.Office.Interop.Excel.Range
                mySheetElementResult = Nothing

                ' Old data under the ParameterValueList name is cleared so rows from a longer
                ' earlier export do not remain below the new block.
                For Each myName As Microsoft.Office.Interop.Excel.Name In mExcelWorkbook.Names
                    If myName.Name = "ParameterValueList" Then
                        Dim mySheetElement As Integer
                        mySheetElement = myName.RefersToRange.Worksheet.Index
                        mySheetElementResult = mExcelWorkbook.Worksheets(mySheetElement).Range(myName.RefersTo)
                        Exit For
                    End If
                Next

                If mySheetElementResult IsNot Nothing Then
                    mySheetElementResult.ClearContents()
                End If

                ' Collects sheet elements while excluding element types (the inverted class
                ' filter), storing them in GlobalSheetElementResult.
                Dim collector As FilteredElementCollector = _
                        New FilteredElementCollector(MyDoc)

                Dim categoryfilter1 As New ElementCategoryFilter(BuiltInCategory.OST_Sheets)
                Dim familyinstancefilter0 As New ElementClassFilter(GetType(ElementType), True)
                Dim classandfilter0 As New LogicalAndFilter(categoryfilter1, familyinstancefilter0)

                GlobalSheetElementResult = collector.WherePasses(classandfilter0).ToElements()

                ReDim MyTransferArray(0 To ElementsToModifyList.Count - 1, 0 To ParameterNamesToWrite.Length + 1)
                MyTransferArray = TransferElementSetToParameterArray(ElementsToModifyList)

                Dim ExcelLength As Integer
                ExcelLength = 0

                ' With one instance per type, the filled rows are counted up to the first row
                ' whose first column is Nothing. For example, if 10 elements reduce to 3 types,
                ' rows 0 to 2 are set, row 3 is Nothing, and ExcelLength is 3.
                If ExportOneInstancePerTypeCheckBox.Checked = True Then

                    For j As Integer = 0 To MyTransferArray.GetLength(0) - 1
                        If MyTransferArray(j, 0) Is Nothing Then
                            Exit For
                        Else
                            ExcelLength = ExcelLength + 1
                        End If
                    Next
                Else
                    ExcelLength = ElementsToModifyList.Count
                End If

                Dim MyRange As Microsoft.Office.Interop.Excel.Range

                ' The range is ExcelLength rows by the parameter count + 2 columns. Assigning the
                ' 2-D array fills it in one COM call, and only the array's top-left part that fits
                ' the range is written.
                MyRange = mExcelWorksheet.Range("A7")
                MyRange = MyRange.Resize(ExcelLength, ParameterNamesToWrite.Length + 2)
                MyRange.Value = MyTransferArray

                ' Cancellation is only checked after the write, and it does not stop the rest of
                ' the steps; it only resets the progress controls.
                If HasCancelled = True Then
                    MsgBox("User Cancelled.", vbOKOnly, "User Cancelled")
                    HasCancelled = False
                    ProgressBar1.Visible = False
                    ExcelCancelButton.Visible = False
                    ProgressBar1.Value = 0
                    Me.Refresh()
                End If

                Try
                    ' The name is deleted and added again so it spans exactly the new block. For
                    ' example, with 3 parameters and 5 rows this gives ColumnLetter(5) and the
                    ' range from A7 to row 11 in that column.
                    For Each myName As Microsoft.Office.Interop.Excel.Name In mExcelWorkbook.Names
                        If myName.Name = "ParameterValueList" Then
                            myName.Delete()
                            Exit For
                        End If
                    Next

                    Dim mySheetColumnToAddName As String
                    mySheetColumnToAddName = ColumnLetter(ParameterNamesToWrite.Length + 2)

                    mExcelWorkbook.Names.Add("ParameterValueList", mExcelWorksheet.Range("A7:" & mySheetColumnToAddName & (ExcelLength + 6)), True)

                    For Each tbl As Microsoft.Office.Interop.Excel.ListObject In mExcelWorksheet.ListObjects
                        If tbl.Name = ExcelTableName Then
                            ' Table1 is resized to start at header row 6 and end on the same last
                            ' row as the named range, so the table and the name stay aligned.
                            tbl.Resize(mExcelWorksheet.Range("A6:" & mySheetColumnToAddName & (ExcelLength + 6)))
                            Exit For
                        End If
                    Next
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try

                Try
                    mExcelApplication.WindowState = Microsoft.Office.Interop.Excel.XlWindowState.xlMaximized
                Catch ex As Exception
                    Dim debugmessage As String
                    debugmessage = ""
                End Try

                ' If the first window cannot be shown, every workbook window is made visible
                ' instead.
                Try
                    mExcelWorkbook.Windows(1).Visible = True
                Catch ex As Exception
                    Try
                        For Each mywindow As Microsoft.Office.Interop.Excel.Window In mExcelWorkbook.Windows
                            mywindow.Visible = True
                        Next
                    Catch exx As Exception
                    End Try
                End Try

                Try
                    mExcelApplication.ScreenUpdating = True
                Catch ex As Exception
                    Dim debugmessage As String
                    debugmessage = ""
                End Try

                ' Saving happens before the errors dialog opens, so the workbook is already on
                ' disk while the user reads any errors.
                mExcelWorkbook.Save()
                ProgressBar1.Visible = False
                ExcelCancelButton.Visible = False
                ProgressBar1.Value = 0
                ProgCurrent = 0
                Me.Refresh()

                Try
                    ' Per-element problems collected in InstanceErrorsList during the transfer are
                    ' listed in a modal dialog.
                    If InstanceErrorsList.Count > 0 Then

                        Dim ErrorsDialog As New ErrorViewer
                        For Each errmsg As String In InstanceErrorsList
                            ErrorsDialog.CircuitsListBox.Items.Add(errmsg)
                        Next

                        ErrorsDialog.ShowDialog()

                    End If
                Catch ex As Exception
                    MsgBox("Unable to display list of errors.")
                End Try

                FinishedLabel.Visible = True

                ' Excel's window title contains the workbook file name, which FindWindowByTitle
                ' uses to bring that window to the front.
                Dim fi As New FileInfo(MyFilePath)
                Dim WinHandle As IntPtr
                WinHandle = FindWindowByTitle(fi.Name)
                Call SetForegroundWindow(WinHandle)
            Catch ex As Exception
                ' On failure, screen updating is restored and the workbook is saved with whatever
                ' was already written, ignoring any further errors.
                MsgBox("Failed to write to Excel file: " & MyFilePath & vbCrLf &
                       "Error: " & ex.ToString)
                Try
                    mExcelApplication.ScreenUpdating = True
                    mExcelWorkbook.Save()
                Catch exx As Exception

                End Try
            End Try
        End If

        ' Reached after the write block finishes or fails, and also when the save dialog is
        ' cancelled, so the Excel references are released in those cases.
        ReleaseExcel()

        ExcelCancelButton.Visible = False
        ProgressBar1.Visible = False
        ProgressBar1.Refresh()
        Me.Refresh()

    End Sub

    ' Background worker events
    Private Sub TransferArrayBackgroundWorker_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles TransferArrayBackgroundWorker.ProgressChanged

    End Sub
    ''' <summary>
    ''' Sets CompletedAllThreads so that code waiting on the worker can see that the transfer has
    ''' finished.
    ''' </summary>
    Private Sub TransferArrayBackgroundWorker_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles TransferArrayBackgroundWorker.RunWorkerCompleted
        MsgBox("All operations complete")
        CompletedAllThreads = True
    End Sub
    ''' <summary>
    ''' Callback for an asynchronous TransferElementSetToParameterArray call: the delegate passed as
    ''' AsyncState is used to end the call and retrieve its array.
    ''' </summary>
    Private Sub TransferElementSetIsDone(ar As IAsyncResult)
        ' obtains a reference to the calculation engine created with BeginInvoke()
        Dim arSimMulCalcEngine As TransferElementSetToParameterArrayDelegate =
           CType(ar.AsyncState, TransferElementSetToParameterArrayDelegate)

        ' calls EndInvoke() to close the call successfully
        Dim result As Object(,) = arSimMulCalcEngine.EndInvoke(ar)

        SyncLock (_lockObject)
            ' Array.Copy treats the 2-D arrays as flat row-major sequences, so a 4-row by 5-column
            ' result adds 20 to InsertIndex. Rows only line up if both arrays have the same column
            ' count.
            Array.Copy(result, 0, MyTransferArray, InsertIndex, result.Length)
            InsertIndex = InsertIndex + result.Length
        End SyncLock
    End Sub

    ''' <summary>
    ''' Sets the bar from ProgCurrent only when called on the UI thread; from any other thread it
    ''' returns without changing the bar.
    ''' </summary>
    Private Sub UpdateUI()
        If ProgressBar1.InvokeRequired Then

            Exit Sub

        Else

            ProgressBar1.Value = ProgCurrent

        End If
    End Sub

#End Region

End Class
