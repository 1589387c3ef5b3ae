' Opens or attaches to an Excel workbook, reads parameter names and rows from one worksheet into
' the form's fields, then restores Excel's display and lets it go. InitializeExcel must run first:
' it sets mExcelApplication, mExcelWorkbook and mExcelWorksheet, which ReadXLToArray then reads
' cell by cell. FinalizeExcel turns screen updating and window visibility back on, quits Excel
' only when this form started it, and then calls ReleaseExcel. ReleaseExcel also runs at the start
' of every InitializeExcel attempt, so references from an earlier session are dropped before new
' ones are taken. IsFileLocked decides whether to look for a running Excel that already holds the
' file or to open a new instance.
Option Explicit On

Imports System.Reflection
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices

Imports Autodesk.Revit
Imports autodesk.Revit.UI
Imports autodesk.Revit.DB
Imports Autodesk.Revit.Creation
Imports Autodesk.Revit.Attributes
Imports System.ComponentModel
Imports Autodesk.Revit.DB.Architecture
Partial Public Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form

    '*******************************************************************************************************************
    'Code to read Excel
    '*******************************************************************************************************************

    '------------------------------------------------------------------------------------------------------------
    'Input files use col headers in row 5, parameter data values in A7:A[x]
    '001	Face Area
    '002	Face Perimeter

    'Input file rows begin with agg number in A column, other designations are read only, wotkgin to the last column
    'users are somewhat encouraged to highlight the agg numbers that are deployed in a project in a color just to help them see at a glimpse which ones are being used

    Private Sub ReadXLToArray(ReadAllParams As Boolean)
        'Read the agg settings from Excel
        Dim n As Integer = 0
        ' t counts data rows already read, and row t sits on sheet row t + iStartRow, so t = 0 is
        ' row 7 and t = 3 is row 10.
        Dim t As Integer = 0
        Dim iStartRow As Integer = 7

        Try
            ' Cells A5 and B5 hold the names of the two parameters whose values identify which
            ' elements a data row applies to.
            ParameterNameToMatch1 = ConvertToString(mExcelWorksheet.Range("A5").Value)
            ParameterNameToMatch2 = ConvertToString(mExcelWorksheet.Range("B5").Value)

            Dim i As Integer = 0

            'first read the names of parameters desired to write... read all columns from D5 until blank
            i = 0
            ' After this loop, i equals the number of header names found from D5 rightward. For
            ' example, with D5 and E5 filled and F5 blank, i = 2 and names sit at indices 0 and 1.
            ' The loop stops at the first blank header or once i passes 2000, so at most 2001
            ' names are read.
            Do
                Dim strCol As String = ColumnLetter(i + 3) 'Col3 is D
                Dim sName As String = ConvertToString(mExcelWorksheet.Range(strCol & "5").Value)  'apparently the .value encapsulates the contents in "" blah, use .value in the call not just range reference

                'Read until blank or 2000 hits (CSI Max)
                If sName = "" Then
                    Exit Do
                End If

                ' ReDim Preserve grows the array by one slot for each name and keeps the names
                ' already stored.
                ReDim Preserve ParameterNamesToWrite(i)

                ParameterNamesToWrite(i) = ConvertToString(mExcelWorksheet.Range(strCol & "5").Value)
                i += 1
            Loop Until i > 2000 'just go until i is over a certain limit no need to test for a "z" here, user could hide columns...

            ' With ReadAllParams False only the header names are refreshed, and
            ' AllParametersFromExcel keeps its earlier contents.
            If ReadAllParams = True Then
                ' After Erase, index 0 is created with both match values set to Nothing, so the
                ' array holds one entry even when A7 is blank and no row is read.
                Erase AllParametersFromExcel

                ReDim Preserve AllParametersFromExcel(t)
                AllParametersFromExcel(t).Value1ToMatch = Nothing
                AllParametersFromExcel(t).Value2ToMatch = Nothing

                ' Only a blank column A ends the rows; a blank column B is read as an empty match
                ' value.
                Do Until ConvertToString(mExcelWorksheet.Range("A" & t + iStartRow).Value) = "" 'exit loop when A column blank "\nB is col header segment"

                    ' Every tenth row (t = 0, 10, 20...) pending window messages are processed, so
                    ' a click on the form can be handled and HasCancelled checked before the next
                    ' row.
                    If (t Mod 10) = 0 Then System.Windows.Forms.Application.DoEvents()

                    'Work with the form ! but don't trigger extra calls to cancel...
                    If HasCancelled Then Exit Do

                    ' The array length becomes t + 1, which overwrites the placeholder at index 0
                    ' on the first row.
                    ReDim Preserve AllParametersFromExcel(t)

                    AllParametersFromExcel(t).Value1ToMatch = ConvertToString(mExcelWorksheet.Range("A" & t + iStartRow).Value)
                    AllParametersFromExcel(t).Value2ToMatch = ConvertToString(mExcelWorksheet.Range("B" & t + iStartRow).Value)

                    AllParametersFromExcel(t).ValuesToWrite = ""

                    Dim q As Integer
                    Dim strCol As String
                    For q = 0 To i - 1 'col3 is the 4th col, or col D
                        strCol = ColumnLetter(q + 3) 'Col3 is D
                        ' Each of the i header columns adds its cell text followed by "|" and a
                        ' tab, so cells 5 and abc become "5|" & vbTab & "abc|" & vbTab. The
                        ' segment count always matches the number of names in
                        ' ParameterNamesToWrite.
                        AllParametersFromExcel(t).ValuesToWrite &= ConvertToString(mExcelWorksheet.Range(strCol & t + iStartRow).Value) & "|" & vbTab
                    Next

                    t += 1
                Loop
            End If

        Catch ex As Exception
            ' An exception ends the read with a message box, and the rows read before it stay in
            ' AllParametersFromExcel.
            MsgBox(ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Nothing becomes an empty string. Other values go through CStr, and then line breaks are
    ''' normalized: CRLF is first reduced to LF, and every LF is then expanded to CRLF. Both "a"
    ''' &amp; vbCrLf &amp; "b" and "a" &amp; vbLf &amp; "b" end as "a" &amp; vbCrLf &amp; "b", with
    ''' no doubled CR.
    ''' </summary>
    Private Function ConvertToString(ByVal MyObject As Object) As String
        Dim szConvertedString As String = ""
        If MyObject Is Nothing Then Return szConvertedString
        szConvertedString = CStr(MyObject)
        szConvertedString = szConvertedString.Replace(vbCrLf, vbLf)
        szConvertedString = szConvertedString.Replace(vbLf, vbCrLf)

        Return szConvertedString

    End Function

    '*******************************************************************************************************************
    'Excel code run sequence in an Excel class.... 
    '*******************************************************************************************************************

    '--------------------------------------------------------------------------------
    'routines to launch and release the files in excel
    '--------------------------------------------------------------------------------

    Private mExcelAttached As Boolean = False

    Private Sub InitializeExcel(ByVal strXlsFile As String, ByVal VisibleMode As Boolean, ByVal WindowState As Microsoft.Office.Interop.Excel.XlWindowState, Optional ByVal OpenReadOnly As Boolean = False)
        Dim bAttemptedOpen As Boolean = False
' Every retry path jumps back here, so the references taken by the previous attempt are released
' first.
restart:
        'Get ready
        ReleaseExcel()

        ' For a missing file, only a message is shown and the sub returns with no Excel objects
        ' set.
        If System.IO.File.Exists(strXlsFile) Then
            Dim fi As New System.IO.FileInfo(strXlsFile)
            ' A locked file is taken to be open in another process, so the code first tries to
            ' find that process's workbook instead of opening a second copy.
            Dim FileLocked As Boolean = IsFileLocked(fi)

            Try
                If FileLocked = True Then
                    Dim WorkbookName As String = strXlsFile
                    Dim GetFileOpen As Boolean = False

                    Try

                        ' The first pass matches running entries whose DisplayName contains the
                        ' full path and binds to that path. The second pass matches on the file
                        ' name alone and uses the entry's own bound object.
                        Dim RunningExcels As List(Of FileRoutines.ExcelFile) = FileRoutines.ExcelHelper.GetRunningExcelFiles()
                        If RunningExcels.Count > 0 Then
                            For Each rx In RunningExcels
                                If rx.DisplayName.Contains(WorkbookName) Then
                                    mExcelWorkbook = System.Runtime.InteropServices.Marshal.BindToMoniker(WorkbookName)
                                    mExcelApplication = mExcelWorkbook.Parent
                                    ' Marking the instance as attached keeps FinalizeExcel from
                                    ' quitting an Excel the user already had open.
                                    mExcelAttached = True
                                    GetFileOpen = True
                                    Exit For
                                End If
                            Next
                            'Check for a file name that is potentially more correct now. 
                            If GetFileOpen = False Then
                                Dim OriginalFileName As String = FileRoutines.NameOnlyFromFullPath(strXlsFile)
                                For Each rx In RunningExcels
                                    If rx.DisplayName.Contains(OriginalFileName) Then
                                        WorkbookName = rx.DisplayName
                                        mExcelWorkbook = rx.BoundObject
                                        mExcelApplication = mExcelWorkbook.Parent
                                        mExcelAttached = True
                                        GetFileOpen = True
                                        Exit For
                                    End If
                                Next
                            End If
                        End If
                    Catch ex As Exception
                        Dim m As String = ""
                    End Try

                    If mExcelWorkbook Is Nothing Then
                        ' When no running copy was found, read-only mode opens a separate
                        ' read-only copy in a new Excel. Without read-only mode the locked file is
                        ' not opened at all. In both cases OK restarts the whole attempt, and
                        ' Cancel releases everything and returns.
                        If OpenReadOnly Then
                            Try
                                mExcelApplication = New Microsoft.Office.Interop.Excel.Application
                                mExcelWorkbook = mExcelApplication.Workbooks.Open(strXlsFile, ReadOnly:=True)
                            Catch ex As Exception
                                Dim result As System.Windows.Forms.DialogResult = System.Windows.Forms.MessageBox.Show("Excel file is in use.  Please close the Excel file click OK to try again." & vbCrLf & vbCrLf & "Error message: " & ex.Message, "Excel File In Use", MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                                If result = DialogResult.OK Then
                                    GoTo restart
                                End If
                                ReleaseExcel()
                                Exit Sub
                            End Try
                        Else
                            Dim result As System.Windows.Forms.DialogResult = System.Windows.Forms.MessageBox.Show("Excel file is in use.  Please close the Excel file click OK to try again.", "Excel File In Use", MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                            If result = DialogResult.OK Then
                                GoTo restart
                            End If
                            ReleaseExcel()
                            Exit Sub
                        End If
                    End If
                Else
                    If OpenReadOnly Then
                        mExcelApplication = New Microsoft.Office.Interop.Excel.Application
                        mExcelWorkbook = mExcelApplication.Workbooks.Open(strXlsFile, ReadOnly:=True)
                    Else
                        mExcelApplication = New Microsoft.Office.Interop.Excel.Application
                        mExcelWorkbook = mExcelApplication.Workbooks.Open(strXlsFile)
                    End If
                End If
            Catch ex As Exception
                ' Any other failure in the open logic falls back to a read-only open in a new
                ' instance. If that also fails, only a message is shown and execution continues to
                ' the window setup below.
                Try
                    mExcelApplication = New Microsoft.Office.Interop.Excel.Application
                    mExcelWorkbook = mExcelApplication.Workbooks.Open(strXlsFile, ReadOnly:=True)
                Catch exx As Exception
                    MsgBox("Unable to initialize Microsoft Excel on this computer.  Verify that Microsoft Excel is installed, run a repair on Excel/Office in the Windows control panel, or contact support if you continue to receive this error." & vbCrLf & vbCrLf & "Error: " & exx.Message, MsgBoxStyle.OkOnly, "Microsoft Excel Not Communicating")
                End Try
            End Try

        Else
            MsgBox("Could not locate file: " & strXlsFile, MsgBoxStyle.OkOnly, "Missing File")

            Exit Sub
        End If

' This label is reached after a successful open, and it is jumped back to when a retry only needs
' the window setup and not a new open.
TryAgain1:

        Try
            mExcelApplication.WindowState = WindowState
        Catch ex As Exception
            Dim m As String = ""
        End Try

        Try
            ' The application is made visible while each workbook window takes VisibleMode, so the
            ' workbook can stay hidden while it is read. Screen updating stays off until
            ' FinalizeExcel.
            mExcelWorkbook.Activate()
            mExcelApplication.Visible = True
            Dim objWindow As Microsoft.Office.Interop.Excel.Window
            For Each objWindow In mExcelWorkbook.Windows
                objWindow.Visible = VisibleMode
            Next
            Try
                ' Only the last window reference left by the loop is released here.
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objWindow)
            Catch ex As Exception
            End Try
            mExcelApplication.ScreenUpdating = False
        Catch ex As Exception
            ' The first failure waits 2.5 seconds and retries without asking: from restart when no
            ' workbook exists, otherwise only the window setup. Later failures ask the user, and
            ' Cancel returns with mExcelWorksheet set to Nothing.
            If bAttemptedOpen = False Then
                bAttemptedOpen = True
                System.Threading.Thread.Sleep(2500)
                If mExcelWorkbook Is Nothing Then
                    GoTo restart
                Else
                    GoTo TryAgain1
                End If
            Else
                Dim result As System.Windows.Forms.DialogResult = System.Windows.Forms.MessageBox.Show("Unable to communicate with Excel worksheet.  Verify that any Excel dialog boxes are closed or manually open the excel file then click OK to continue." & vbCrLf & vbCrLf & "Error result: " & ex.Message, "Excel Not Ready", MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                If result = DialogResult.OK Then
                    If mExcelWorkbook Is Nothing Then
                        GoTo restart
                    Else
                        GoTo TryAgain1
                    End If
                End If
                mExcelWorksheet = Nothing
                Exit Sub
            End If
        End Try

        'Select the specific worksheet to work with ("Sheet1")

        mExcelWorksheet = Nothing
        ' A sheet named "Sheet1" is preferred. After the loop, oWorksheet holds the last sheet
        ' enumerated, which is released only if it is not the chosen one.
        Dim oWorksheet As Microsoft.Office.Interop.Excel.Worksheet
        For Each oWorksheet In mExcelWorkbook.Worksheets
            If oWorksheet.Name = "Sheet1" Then
                mExcelWorksheet = oWorksheet
            End If
        Next
        Try
            If oWorksheet IsNot mExcelWorksheet Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oWorksheet)
        Catch ex As Exception
        End Try

        ' Without a "Sheet1", the first sheet in the workbook's order is used.
        If mExcelWorksheet Is Nothing Then
            Dim oWork As Microsoft.Office.Interop.Excel.Worksheet
            For Each oWork In mExcelWorkbook.Worksheets
                mExcelWorksheet = oWork
                Exit For
            Next
            Try
                If oWork IsNot mExcelWorksheet Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oWork)
            Catch ex As Exception
            End Try
        End If

    End Sub

    ''' <summary>
    ''' The workbook, worksheet and application are released in that order, each only if it is a COM
    ''' object, and each field is set to Nothing. Every field is checked first, so repeated calls do
    ''' nothing more. The two collect-and-wait rounds let the remaining COM wrappers be finalized,
    ''' which is what allows a started Excel process to exit.
    ''' </summary>
    Private Sub ReleaseExcel()
        If mExcelWorkbook IsNot Nothing Then
            If System.Runtime.InteropServices.Marshal.IsComObject(mExcelWorkbook) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(mExcelWorkbook)
            mExcelWorkbook = Nothing
        End If
        If mExcelWorksheet IsNot Nothing Then
            If System.Runtime.InteropServices.Marshal.IsComObject(mExcelWorksheet) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(mExcelWorksheet)
            mExcelWorksheet = Nothing
        End If
        If mExcelApplication IsNot Nothing Then
            If System.Runtime.InteropServices.Marshal.IsComObject(mExcelApplication) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(mExcelApplication)
            mExcelApplication = Nothing
        End If
        mExcelAttached = False
        GC.Collect()
        GC.WaitForPendingFinalizers()
        GC.Collect()
        GC.WaitForPendingFinalizers()
    End Sub

    ''' <summary>
    ''' Only an IOException from an exclusive read-write open counts as locked; denied write
    ''' access counts as not locked, and other exceptions are not caught here.
    ''' </summary>
    Protected Overridable Function IsFileLocked(ByVal file As System.IO.FileInfo) As Boolean
        Dim stream As System.IO.FileStream = Nothing
        Try
            ' With FileShare.None this open fails while any other handle to the file exists. The
            ' file is only opened to test it and is never read or written; on success the Finally
            ' block closes it and the function returns False.
            stream = file.Open(System.IO.FileMode.Open, System.IO.FileAccess.ReadWrite, System.IO.FileShare.None)
        Catch ex As System.IO.IOException
            Dim msg As String = ""
            Return True
        Catch ex As System.UnauthorizedAccessException
            Return False
        Finally
            If stream IsNot Nothing Then stream.Close()
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Each step catches its own errors, so ReleaseExcel still runs even when the workbook or
    ''' application no longer responds.
    ''' </summary>
    Private Sub FinalizeExcel()

        Try
            ' Only the first window is set visible. If that fails, every window of the workbook is
            ' tried in turn.
            mExcelWorkbook.Windows(1).Visible = True
        Catch ex As Exception
            Try
                For Each objWindow As Microsoft.Office.Interop.Excel.Window In mExcelWorkbook.Windows
                    objWindow.Visible = True
                Next
            Catch exx As Exception

            End Try

        End Try
        Try
            mExcelApplication.ScreenUpdating = True
        Catch ex As Exception
            Dim m As String = ""
        End Try
        ' Alerts are off, so Quit closes without a save prompt. An instance attached from a
        ' running spreadsheet is left open with its workbooks.
        If Not mExcelAttached Then
            mExcelApplication.DisplayAlerts = False
            mExcelApplication.Quit()
        End If

        ' ReleaseExcel runs for attached instances too, dropping only this form's references while
        ' the user's Excel stays open.
        ReleaseExcel()

    End Sub

End Class
