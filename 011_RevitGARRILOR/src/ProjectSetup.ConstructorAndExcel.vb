' Sets up the project-setup form and manages one Excel workbook for it. The constructor stores the
' Revit command data, then works out the presets file path from RFSettings.ini in the user's
' Documents folder, writes any new choice back to the ini, and fills the presets combo box.
' InitializeExcel opens or attaches to a workbook and fills mExcelApplication, mExcelWorkbook and
' mExcelWorksheet. Callers must check those fields, because InitializeExcel can return with them
' empty. CloseExcelWithoutSave and ReleaseExcel clear the fields when the work is done. The last
' handlers draw the tabs and control editing in the unplaced-rooms grid.
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Threading
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes
Imports Microsoft.Office.Interop
Imports System.Security.Permissions
Imports System.DirectoryServices.AccountManagement

Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Form state shared by the partial class; the Excel fields below are set by InitializeExcel
    ''' and cleared by ReleaseExcel.
    ''' </summary>
    Private HasCancelled As Boolean = False
    Private CurrentListOfInsertViewsAvailable As New List(Of View)
    Private LastUsedViewFilePath As String = ""
    Private LastUsedSheetFilePath As String = ""
    Private LastUsedWorksetsFilePath As String = ""
    Private ListOfPresetNames As New List(Of String)
    Private AllInsertViewsProperties As New List(Of InsertViewsProperty)
    Private NeedsViewsRefreshed As Boolean = False
    Private CurrentListOfViewTemplates As New List(Of String)
    Private CurrentListOfScopeBoxes As New List(Of String)
    ''' <summary>
    ''' Set True only as the last step of the constructor; the grid CellEnter handler ignores events
    ''' until then.
    ''' </summary>
    Private DoneInitializing As Boolean = False

    ''' <summary>
    ''' Declared as Object so Excel members are resolved at run time; these hold live COM references
    ''' between calls.
    ''' </summary>
    Private mExcelApplication As Object
    Private mExcelWorkbook As Object
    Private mExcelWorksheet As Object
    Private AllViewsToManage As New List(Of ViewInfoToManage)
    Private HaveAppliedChanges As Boolean = False
    Private GlobalListOfRevisionToReport As New List(Of RevisionToReport)

    ''' <summary>
    ''' The message argument, together with the user's domain name, decides whether
    ''' InitializeComponent runs.
    ''' </summary>
    Public Sub New(revit As ExternalCommandData, message As String)
        ' Keeps the command's application, its active UI document and that document for the rest
        ' of the form's methods.
        RevitCommandData = revit
        MyApp = revit.Application
        MyUIDoc = MyApp.ActiveUIDocument
        MyDoc = MyApp.ActiveUIDocument.Document
        ' This call is required by the designer.
        If message = "DLRUD" Or Environment.UserDomainName.ToUpper().Contains("GARNETRA") Or Environment.UserDomainName.ToUpper() = "CORPDOMAIN" Then
            InitializeComponent()
        End If

        ' Add any initialization after the InitializeComponent() call.
        MyDocsPath = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        ' The trailing backslash lets file names be appended directly, as in the ini path below.
        BradeRiaFilesPath = MyDocsPath & "\BradeRia Files\"

        ' Makes sure the folder exists, so the ini file and the local default presets file have
        ' somewhere to go.
        My.Computer.FileSystem.CreateDirectory(BradeRiaFilesPath)

        Dim BradeRiaIniFilePath As String = BradeRiaFilesPath & "RFSettings.ini"
        Dim MyUserProfilePath As String = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
        Dim MyLastPresetsFilePath As String

        ' With an ini, a stored path is used and nothing is written unless the stored value is
        ' empty; without an ini, a default is always chosen and written, which creates the file.
        If File.Exists(BradeRiaIniFilePath) Then
            MyTemplatesFilePath = FileRoutines.ReadValueFromIni("InsertViewsTemplatePath", BradeRiaIniFilePath)

            ' The settings file stores %UserProfile% in place of the profile folder, so the same
            ' value works for any user. For example, "%UserProfile%\Documents\BradeRia
            ' Files\InsertViewsTemplates.txt" expands to the current user's own Documents folder.
            If MyTemplatesFilePath.StartsWith("%UserProfile%") Then
                MyTemplatesFilePath = MyTemplatesFilePath.Replace("%UserProfile%", MyUserProfilePath)
            End If
            ' An empty stored value is handled the same way as having no ini at all.
            If MyTemplatesFilePath = "" Then
                ' On that one domain the shared presets file is preferred: the first of the two
                ' network copies that exists wins.
                If Environment.UserDomainName.ToUpper() = "CORPDOMAIN" Then
                    If File.Exists("\\fileserver.example\Shared\Common\Standards\RevitCommittee\Tools\AddIns\Resources\Common\InsertViewsTemplates - GARNETRA.txt") Then
                        MyTemplatesFilePath = "\\fileserver.example\Shared\Common\Standards\RevitCommittee\Tools\AddIns\Resources\Common\InsertViewsTemplates - GARNETRA.txt"
                    ElseIf File.Exists("\\legacyserver.example\Data\GARNETRA RESOURCE\STANDARDS\Revit\Tools\AddIns\Resources\Common\InsertViewsTemplates - GARNETRA.txt") Then
                        MyTemplatesFilePath = "\\legacyserver.example\Data\GARNETRA RESOURCE\STANDARDS\Revit\Tools\AddIns\Resources\Common\InsertViewsTemplates - GARNETRA.txt"
                    End If

                    ' If neither network copy exists the path is still empty here, File.Exists
                    ' fails, and the local default is used.
                    If Not File.Exists(MyTemplatesFilePath) Then
                        MyTemplatesFilePath = BradeRiaFilesPath & "InsertViewsTemplates.txt"
                    End If
                Else
                    MyTemplatesFilePath = BradeRiaFilesPath & "InsertViewsTemplates.txt"
                End If
                Dim MyValueToWrite As String = MyTemplatesFilePath
                If MyTemplatesFilePath.StartsWith(MyUserProfilePath) Then
                    MyValueToWrite = MyTemplatesFilePath.Replace(MyUserProfilePath, "%UserProfile%")
                End If
                FileRoutines.WriteorCreateValueAndIni(BradeRiaIniFilePath, "InsertViewsTemplatePath", MyValueToWrite)

            End If
        Else
            ' Same default selection as the empty-value case above, run when no ini file exists
            ' yet.
            If Environment.UserDomainName.ToUpper() = "CORPDOMAIN" Then
                If File.Exists("\\fileserver.example\Shared\Common\Standards\RevitCommittee\Tools\AddIns\Resources\Common\InsertViewsTemplates - GARNETRA.txt") Then
                    MyTemplatesFilePath = "\\fileserver.example\Shared\Common\Standards\RevitCommittee\Tools\AddIns\Resources\Common\InsertViewsTemplates - GARNETRA.txt"
                ElseIf File.Exists("\\legacyserver.example\Data\GARNETRA RESOURCE\STANDARDS\Revit\Tools\AddIns\Resources\Common\InsertViewsTemplates - GARNETRA.txt") Then
                    MyTemplatesFilePath = "\\legacyserver.example\Data\GARNETRA RESOURCE\STANDARDS\Revit\Tools\AddIns\Resources\Common\InsertViewsTemplates - GARNETRA.txt"
                End If
                ' MyTemplatesFilePath may still be empty here; File.Exists then fails and the
                ' local default is taken.
                If Not File.Exists(MyTemplatesFilePath) Then
                    MyTemplatesFilePath = BradeRiaFilesPath & "InsertViewsTemplates.txt"
                End If
            Else
                MyTemplatesFilePath = BradeRiaFilesPath & "InsertViewsTemplates.txt"
            End If

            ' Tokenize the profile folder before saving, as in the other branch.
            Dim MyValueToWrite As String = MyTemplatesFilePath

            If MyTemplatesFilePath.StartsWith(MyUserProfilePath) Then
                MyValueToWrite = MyTemplatesFilePath.Replace(MyUserProfilePath, "%UserProfile%")
            End If

            FileRoutines.WriteorCreateValueAndIni(BradeRiaIniFilePath, "InsertViewsTemplatePath", MyValueToWrite)
        End If

        ' Rewrites a path under the old server root to the current root. The match ignores case,
        ' but the whole resulting path comes out lowercase.
        If Environment.UserDomainName.ToUpper() = "CORPDOMAIN" Then
            Dim OldFilePath As String = "\\olddata.example\revit"
            If MyTemplatesFilePath.ToLower().Contains(OldFilePath) Then
                MyTemplatesFilePath = MyTemplatesFilePath.ToLower().Replace(OldFilePath, "\\fileserver.example\shared\Common\Standards\RevitCommittee")
            End If
        End If

        ' Only read here, never written; the %UserProfile% token is expanded the same way as for
        ' the current path.
        MyLastPresetsFilePath = FileRoutines.ReadValueFromIni("InsertViewsTemplatePreviousPath", BradeRiaIniFilePath)
        If MyLastPresetsFilePath.StartsWith("%UserProfile%") Then
            MyLastPresetsFilePath = MyLastPresetsFilePath.Replace("%UserProfile%", MyUserProfilePath)
        End If

        ' The current path is always the first item; the previous path is added only when it is
        ' not empty. The box text shows the current path.
        CurrentPresetsFileBox.Items.Clear()
        CurrentPresetsFileBox.Items.Add(MyTemplatesFilePath)
        If Not MyLastPresetsFilePath = "" Then
            CurrentPresetsFileBox.Items.Add(MyLastPresetsFilePath)
        End If
        CurrentPresetsFileBox.Text = MyTemplatesFilePath

        DoneInitializing = True
    End Sub

    ''' <summary>
    ''' Tries to open the file for exclusive read-write. An IOException means another process holds
    ''' it; other exceptions, such as access denied, propagate to the caller.
    ''' </summary>
    Protected Overridable Function IsFileLocked(file As FileInfo) As Boolean
        Dim stream As FileStream = Nothing
        Try
            stream = file.Open(FileMode.Open, FileAccess.ReadWrite, FileShare.None)
        Catch ex As IOException
            Return True
        Finally
            ' Closes the probe stream, so the check itself leaves no handle that would make the
            ' file look locked later.
            If stream IsNot Nothing Then
                stream.Close()
            End If
        End Try
        Return False
    End Function

    ''' <summary>
    ''' cnt records whether the single silent retry after a display failure has been used. again1
    ''' restarts the whole open sequence from the top.
    ''' </summary>
    Private Sub InitializeExcel(strXlsFile As String, VisibleMode As Boolean, WindowState As Excel.XlWindowState, Optional OpenReadOnly As Boolean = False)
        Dim cnt As Boolean = False

again1:
        ' Drops any references left from an earlier call or from a failed attempt before retrying.
        Call ReleaseExcel()

        ''check if strXLsFile opens in another application now
        ' Make sure XLS file exists
        If File.Exists(strXlsFile) Then
            Dim fi As New FileInfo(strXlsFile)
            ' A locked file is assumed to be open in a running Excel, so the code tries to attach
            ' to it rather than open a second copy.
            Dim FileInUse As Boolean = IsFileLocked(fi)

            Try
                If FileInUse Then
                    Dim strFile As String = strXlsFile
                    Dim FileExistsAlready As Boolean = False
                    Dim runningFiles As List(Of FileRoutines.ExcelFile)

                    Try
                        runningFiles = FileRoutines.ExcelHelper.GetRunningExcelFiles()

                        If runningFiles.Count > 0 Then
                            ' Try matching full path first
                            For Each rf As FileRoutines.ExcelFile In runningFiles
                                ' First pass: a running workbook whose display name contains the
                                ' full path is bound through its moniker. Parent gives the owning
                                ' Excel application.
                                If rf.DisplayName.Contains(strFile) = True Then

                                    mExcelWorkbook = Marshal.BindToMoniker(strFile)
                                    mExcelApplication = mExcelWorkbook.Parent()
                                    FileExistsAlready = True
                                    Exit For
                                End If
                            Next

                            ' Try matching file name only
                            If FileExistsAlready = False Then
                                ' Get the file name only from the full path
                                Dim fname As String = FileRoutines.NameOnlyFromFullPath(strXlsFile)

                                ' This is reached only when no display name held the full path.
                                ' The first workbook whose file name is the bare file
                                ' name (in any case) is taken.
                                For Each rf As FileRoutines.ExcelFile In runningFiles
                                    ' Here the bound object from the running-files list is used
                                    ' directly; strFile is replaced by the display name but is not
                                    ' read again.
                                    If String.Equals(FileRoutines.NameOnlyFromFullPath(rf.DisplayName), fname, StringComparison.OrdinalIgnoreCase) Then
                                        strFile = rf.DisplayName
                                        mExcelWorkbook = rf.BoundObject
                                        mExcelApplication = mExcelWorkbook.Parent()
                                        FileExistsAlready = True
                                        Exit For
                                    End If
                                Next
                            End If
                        End If
                    Catch ex As Exception
                        ' Failures while enumerating or binding are ignored. mExcelWorkbook stays
                        ' Nothing and control falls through to the prompts below.
                        Dim mreason As String = ""
                    End Try

                    If mExcelWorkbook Is Nothing Then

                        ' If no running copy was found, a read-only request opens a separate copy
                        ' in a new Excel instance; otherwise the user is asked to close the file.
                        If OpenReadOnly = True Then

                            Try 'To open the existing file in readonly mode
                                mExcelApplication = New Excel.Application
                                mExcelWorkbook = mExcelApplication.Workbooks.Open(strXlsFile, ReadOnly:=True)
                            Catch ex As Exception
                                Dim result As DialogResult = MessageBox.Show("Excel file is in use.  Please close the Excel file click OK to try again." & vbCrLf & vbCrLf & "Error message: " & ex.Message, "Excel File In Use", MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                                If result = DialogResult.OK Then
                                    ' OK restarts from again1, which releases everything first;
                                    ' Cancel leaves all three Excel fields Nothing.
                                    GoTo again1
                                Else
                                    Call ReleaseExcel()
                                    Exit Sub
                                End If
                            End Try
                        Else 'ask user to close the xl document and then reopen it again?
                            Dim result As DialogResult = MessageBox.Show("Excel file is in use.  Please close the Excel file click OK to try again.", "Excel File In Use", MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                            If result = DialogResult.OK Then
                                GoTo again1
                            Else
                                Call ReleaseExcel()
                                Exit Sub
                            End If
                        End If
                    End If
                Else 'Not xlFile InUse
                    ' An unlocked file is always opened in a new Excel instance; only OpenReadOnly
                    ' changes the open mode.
                    If OpenReadOnly = True Then
                        mExcelApplication = New Excel.Application
                        mExcelWorkbook = mExcelApplication.Workbooks.Open(strXlsFile, ReadOnly:=True)
                    Else
                        mExcelApplication = New Excel.Application
                        mExcelWorkbook = mExcelApplication.Workbooks.Open(strXlsFile)
                    End If
                End If
            Catch ex As Exception
                ' Any failure in the open logic above falls back to a read-only open in a fresh
                ' instance; if that also fails, a message is shown.
                Try
                    mExcelApplication = New Excel.Application
                    mExcelWorkbook = mExcelApplication.Workbooks.Open(strXlsFile, ReadOnly:=True)
                Catch exOpen As Exception
                    MsgBox("Unable to initialize Microsoft Excel on this computer.  Verify that Microsoft Excel is installed, run a repair on Excel/Office in the Windows control panel, or contact support if you continue to receive this error." & vbCrLf & vbCrLf & "Error: " & exOpen.Message, MsgBoxStyle.OkOnly, "Microsoft Excel Not Communicating")
                End Try
            End Try
        Else
            MsgBox("Could not locate file: " & strXlsFile, MsgBoxStyle.OkOnly, "Missing File")
            Exit Sub
        End If

        'Handles the process of showing it to the user/not to the user

        Do   'Do the following once...
' The Do loop runs its body once; the label and GoTo statements give a retry point for the display
' steps.
Need_To_Reopen:

            Try
                ' A failure to set the window state is ignored and does not stop the display
                ' steps.
                mExcelApplication.WindowState = WindowState
            Catch ex As Exception
                Dim mreason As String = ""
            End Try

            Try
                mExcelWorkbook.Activate()
                ' The application is made visible while each workbook window follows VisibleMode,
                ' so False hides only this workbook's windows. Screen updating is then turned off.
                mExcelApplication.Visible = True

                Dim win As Excel.Window
                For Each win In mExcelWorkbook.Windows
                    win.Visible = VisibleMode
                Next
                Try
                    ' win still refers to the last window from the loop; only that reference is
                    ' released here.
                    Marshal.ReleaseComObject(win)
                Catch ex As Exception
                End Try

                mExcelApplication.ScreenUpdating = False

            Catch ex As Exception  'Excel may be busy doing something else - retry until it is ready
                ' First failure: wait 2.5 seconds, then retry the display steps, or start again if
                ' the workbook reference is gone. Later failures ask the user.
                If Not cnt Then
                    cnt = True
                    Thread.Sleep(2500)
                    If mExcelWorkbook Is Nothing Then GoTo again1
                    GoTo Need_To_Reopen
                Else  'It was earlier open correctly - perhaps excel just closed prompt to reopen it

                    Dim result As DialogResult = MessageBox.Show("Unable to communicate with Excel worksheet.  Verify that any Excel dialog boxes are closed or manually open the excel file then click OK to continue." & vbCrLf & vbCrLf & "Error result: " & ex.Message, "Excel Not Ready", MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                    If result = DialogResult.OK Then
                        If mExcelWorkbook Is Nothing Then GoTo again1
                        GoTo Need_To_Reopen
                    Else
                        ' On Cancel only the worksheet field is cleared; the workbook and
                        ' application references stay set.
                        mExcelWorksheet = Nothing
                        Exit Sub
                    End If

                End If
            End Try

            Exit Do
        Loop

        mExcelWorksheet = Nothing
        Dim oSheet As Excel.Worksheet

        ' Prefers a worksheet named Sheet1; if none has that name, the first worksheet is used.
        For Each oSheet In mExcelWorkbook.Worksheets
            If oSheet.Name = "Sheet1" Then
                mExcelWorksheet = oSheet
            End If
        Next

        Try
            ' oSheet holds the last sheet visited by the loop; it is released unless it is the
            ' chosen worksheet.
            If oSheet IsNot mExcelWorksheet Then Marshal.ReleaseComObject(oSheet)
        Catch ex As Exception
        End Try

        If mExcelWorksheet Is Nothing Then
            For Each oSheet In mExcelWorkbook.Worksheets
                mExcelWorksheet = oSheet
                Exit For
                'use the first one
            Next

            Try
                If oSheet IsNot mExcelWorksheet Then Marshal.ReleaseComObject(oSheet)
            Catch ex As Exception
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Close(False) discards unsaved changes.
    ''' </summary>
    Private Sub CloseExcelWithoutSave()
        Try
            mExcelWorkbook.Close(False)

            ' Quit runs only if the instance has no other open workbooks, so an attached Excel
            ' that holds the user's other files keeps running.
            If mExcelApplication.Workbooks.Count = 0 Then
                mExcelApplication.Quit()
            End If

        Catch ex As Exception
            Dim errmsg As String = ex.Message
            Dim mreason As String = errmsg
        Finally
            ' Runs whether or not the close succeeds, so the fields are always cleared afterwards.
            Call ReleaseExcel()
        End Try
    End Sub

    Private Sub ReleaseExcel()
        ' Each COM reference is released and set to Nothing, so calling this again is harmless.
        ' Only a COM object can be released (the Excel stand-in's objects are managed).
        If Not mExcelWorkbook Is Nothing Then
            If Marshal.IsComObject(mExcelWorkbook) Then Marshal.ReleaseComObject(mExcelWorkbook)
            mExcelWorkbook = Nothing
        End If

        If Not mExcelWorksheet Is Nothing Then
            If Marshal.IsComObject(mExcelWorksheet) Then Marshal.ReleaseComObject(mExcelWorksheet)
            mExcelWorksheet = Nothing
        End If

        If Not mExcelApplication Is Nothing Then
            If Marshal.IsComObject(mExcelApplication) Then Marshal.ReleaseComObject(mExcelApplication)
            mExcelApplication = Nothing
        End If

        ' Two collect-and-wait passes finalize the runtime wrappers, including those freed by the
        ' first round of finalizers, so the Excel process can exit.
        GC.Collect()
        GC.WaitForPendingFinalizers()
        GC.Collect()
        GC.WaitForPendingFinalizers()
    End Sub

    ''' <summary>
    ''' The selected tab is drawn in bold 14-pixel Arial on white; the others in regular 12-pixel
    ''' Arial on WhiteSmoke, centered in the tab's rectangle.
    ''' </summary>
    Private Sub TabControl1_DrawItem(sender As Object, e As DrawItemEventArgs) Handles TabControl1.DrawItem
        Dim g As Graphics = e.Graphics
        Dim t As TabPage
        Dim r As System.Drawing.Rectangle
        Dim tabTextBrush As Brush
        t = TabControl1.TabPages.Item(e.Index)
        r = TabControl1.GetTabRect(e.Index)
        Dim StringF As StringFormat
        Dim MyTextFont As Font = New Font("Arial", 14, FontStyle.Bold, GraphicsUnit.Pixel)

        ' This test is an exact equality, so it holds only when Selected is the only state flag
        ' set.
        If e.State = DrawItemState.Selected Then
            ' Draw a different background color
            ' and don't paint the focus rectangle
            tabTextBrush = New SolidBrush(System.Drawing.Color.Black)
            g.FillRectangle(Brushes.White, e.Bounds)
        Else
            tabTextBrush = New SolidBrush(System.Drawing.Color.Black)
            e.DrawBackground()
            g.FillRectangle(Brushes.WhiteSmoke, e.Bounds)
            ' The bold font is disposed before the variable is reassigned, so no font is left
            ' undisposed.
            MyTextFont.Dispose()
            MyTextFont = New Font("Arial", 12, FontStyle.Regular, GraphicsUnit.Pixel)
        End If

        StringF = New StringFormat
        StringF.Alignment = StringAlignment.Center
        StringF.LineAlignment = StringAlignment.Center

        ' Draw string. Center the text.
        g.DrawString(t.Text, MyTextFont, tabTextBrush, CType(r, RectangleF), StringF)

        ' The format, brush and font are created on every draw, so they are disposed on every
        ' draw.
        StringF.Dispose()
        tabTextBrush.Dispose()
        MyTextFont.Dispose()

    End Sub

    Private Sub UnplacedRoomsDataGrid_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles UnplacedRoomsDataGrid.CellEnter
        ' Ignores cell-enter events raised while the form is still being built.
        If Not DoneInitializing Then Exit Sub
        ' With a single cell selected and no whole rows, editing starts at once, so typing goes
        ' straight into the cell.
        If UnplacedRoomsDataGrid.SelectedRows.Count = 0 And UnplacedRoomsDataGrid.SelectedCells.Count = 1 Then
            UnplacedRoomsDataGrid.BeginEdit(True)
        End If
    End Sub

    Private Sub UnplacedRoomsDataGrid_RowHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles UnplacedRoomsDataGrid.RowHeaderMouseClick
        ' Clicking a row header commits any pending cell edit before the row is selected.
        UnplacedRoomsDataGrid.EndEdit()
    End Sub

    Private Sub SetDataGridViewBuffer(ByVal MyDataGridView As DataGridView)
        Dim dgvType As Type = MyDataGridView.GetType()
        ' DoubleBuffered is a protected property, so it is found through reflection with NonPublic
        ' binding and set to True to cut flicker while the grid redraws.
        Dim pi = dgvType.GetProperty("DoubleBuffered", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic)
        pi.SetValue(MyDataGridView, True, Nothing)
    End Sub


End Class
