Imports System.ComponentModel
Imports Microsoft.VisualBasic.FileSystem
Imports Microsoft.Win32
Imports System.Diagnostics
Imports System.Threading
Imports System.IO
Imports System.Windows
Imports System.Windows.Threading
Imports System.Windows.Media.Animation
Imports System.Windows.Media.Media3D

''' <summary>
''' Checks for and installs newer versions of a fixed set of add-in library files, running the whole
''' job on a BackgroundWorker started from the constructor while the window shows a spinning 3D
''' model and a progress bar. DoWork reads the installed versions from a local ini and downloads a
''' web ini. It queues each DLL whose web version is newer, or every one when forced, downloads them
''' to a cache folder under Documents, copies them into the install folder and records each new
''' version as it lands. When the normal copy is blocked, it rebuilds the queue once in an alternate
''' mode that writes to an updated-libraries folder instead. The worker and the downloader's event
''' handlers only set shared fields and then post UpdateUI to the Dispatcher, which pushes those
''' fields onto the controls and closes the window on a final message.
''' </summary>
Public Class MainWindow
    ''' <summary>
    ''' Year tag spliced into every folder name, ini key and file name below, so changing it
    ''' retargets the whole updater in one place.
    ''' </summary>
    Const VersionYear As String = "2025"
    Dim UserAppDataPath As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
    Dim AppDataPath As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
    ''' <summary>
    ''' Folder searched for a per-user add-in manifest; whether that manifest exists decides between
    ''' the per-user and per-computer install folders in DoWork.
    ''' </summary>
    Dim PerUserAddinFolder As String = UserAppDataPath & "\Autodesk\Revit\Addins\" & VersionYear & "\"
    ''' <summary>
    ''' Both install folders end in a backslash because DoWork appends bare file names to them.
    ''' </summary>
    Dim PerUserInstallFolder As String = UserAppDataPath & "\Autodesk\Revit\Addins\" & VersionYear & "\RushforthToolsForRevit" & VersionYear & ".bundle\Contents\"
    Dim PerComputerInstallFolder As String = AppDataPath & "\Autodesk\ApplicationPlugins\ZenvarexToolsForRevit" & VersionYear & ".bundle\Contents\"
    ''' <summary>
    ''' WithEvents lets the _Downloader_ handlers receive this object's events; DoWork assigns a new
    ''' instance before the web ini download and again before the file downloads, and Handles
    ''' follows each new assignment.
    ''' </summary>
    Private WithEvents MyFileDownload As WebFileDownloader
    ''' <summary>
    ''' Started from the constructor and again by the force-update button; DoWork runs on a pool
    ''' thread, so it never touches controls directly.
    ''' </summary>
    Public WithEvents BackgroundWorker As BackgroundWorker
    ''' <summary>
    ''' Progress and status state shared by the worker, the downloader handlers and UpdateUI;
    ''' writers set these and then post UpdateUI, which copies whatever values are current when it
    ''' runs on the UI thread.
    ''' </summary>
    Dim ProgMax As Integer, ProgCurrent As Integer, LabelMessage As String, ProgressMessage As String, CancelDisable As Boolean, UpdateCancelled As Boolean, ShowForceUpdate As Boolean, PerformForceUpdate As Boolean
    Dim CurrentVersion_ParameterXfmr As String, CurrentVersion_AddIns As String, CurrentVersion_Bridge As String, CurrentVersion_Ribbon As String, CurrentVersion_CodeAnalysis_CSharp As String, CurrentVersion_CodeAnalysis As String
    ''' <summary>
    ''' Versions offered by the web ini; compared pairwise with the installed values to decide which
    ''' files to fetch.
    ''' </summary>
    Dim WebVersion_ParameterXfmr As String, WebVersion_AddIns As String, WebVersion_Bridge As String, WebVersion_Ribbon As String, WebVersion_CodeAnalysis_CSharp As String, WebVersion_CodeAnalysis As String
    ''' <summary>
    ''' Set by a quiet argument or after the final message box; suppresses most message boxes and
    ''' makes the worker close the window when it finishes.
    ''' </summary>
    Dim QuietInstall As Boolean

    ''' <summary>
    ''' Starts the animation, applies the command-line switches, then starts the worker; the
    ''' switches must be read before RunWorkerAsync because DoWork reads QuietInstall and
    ''' PerformForceUpdate.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        RotateStory()

        ' GetCommandLineArgs returns the program path first, then the arguments; each is tested as
        ' a case-insensitive substring, so "-quiet", "/Quiet" and " -force" all match.
        Dim InputStr() As String = Environment.GetCommandLineArgs
        QuietInstall = False
        PerformForceUpdate = False
        For Each sItem As String In InputStr
            If sItem.ToLower.Contains("quiet") Then
                QuietInstall = True
                ' Hides the window at once, so a quiet run shows nothing unless a message box is
                ' raised.
                Hide()
            End If
            If sItem.ToLower.Contains("force") Then
                PerformForceUpdate = True
            End If
        Next

        BackgroundWorker = New BackgroundWorker
        BackgroundWorker.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' Spins every top-level ModelVisual3D in the viewport about the vertical axis, one full turn
    ''' every 10 seconds, by animating the named rotation myAngleRotation.
    ''' </summary>
    Private Sub RotateStory()
        Dim myAngleRotation1 As AxisAngleRotation3D = myAngleRotation

        For Each theGroup In MainViewport3D.Children
            ' Exact type test, so a subclass of ModelVisual3D is not animated.
            If theGroup.GetType() Is GetType(ModelVisual3D) Then
                Dim myModel As ModelVisual3D = CType(theGroup, ModelVisual3D)

                myAngleRotation1.Axis = New Vector3D(0, 1, 0)
                Dim myRotateTransform3D As New RotateTransform3D
                ' Each model gets its own RotateTransform3D, but they all share one rotation
                ' object, so every model turns by the same angle.
                myRotateTransform3D.Rotation = myAngleRotation1
                myModel.Transform = myRotateTransform3D

                Dim myDoubleAnimation As New DoubleAnimation
                ' With a starting Angle of 0, the value runs from 360 down to 0 and then restarts
                ' at 360, which gives a seamless, continuous turn in the decreasing-angle
                ' direction.
                myDoubleAnimation.From = myAngleRotation1.Angle + 360
                myDoubleAnimation.To = myAngleRotation1.Angle
                myDoubleAnimation.AutoReverse = False
                myDoubleAnimation.RepeatBehavior = RepeatBehavior.Forever
                myDoubleAnimation.Duration = New Duration(TimeSpan.FromSeconds(10))

                Dim myStoryBoard As New Storyboard
                myStoryBoard.Children.Add(myDoubleAnimation)

                ' Targeted by name rather than by object, so Begin(Me) resolves myAngleRotation in
                ' the window's name scope; the name must be registered there.
                Storyboard.SetTargetName(myDoubleAnimation, "myAngleRotation")
                Storyboard.SetTargetProperty(myDoubleAnimation, New PropertyPath(AxisAngleRotation3D.AngleProperty))
                myStoryBoard.Begin(Me)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Called once the file size is known; resets the bar to zero with that size as its maximum.
    ''' Convert.ToInt32 throws OverflowException for sizes above Int32.MaxValue.
    ''' </summary>
    Private Sub _Downloader_FileDownloadSizeObtained(ByVal iFileSize As Long) Handles MyFileDownload.FileDownloadSizeObtained
        ProgMax = Convert.ToInt32(iFileSize)
        ProgCurrent = 0
        Dispatcher.BeginInvoke(New UpdateUIDelegate(AddressOf UpdateUI))
    End Sub

    ''' <summary>
    ''' Completion only switches the label and disables Cancel; the worker, not this handler, moves
    ''' on to the next step.
    ''' </summary>
    Private Sub _Downloader_FileDownloadComplete() Handles MyFileDownload.FileDownloadComplete
        ProgCurrent = 0
        LabelMessage = "Comparing Version Information"
        ProgressMessage = ""
        CancelDisable = True
        Dispatcher.BeginInvoke(New UpdateUIDelegate(AddressOf UpdateUI))
    End Sub

    ''' <summary>
    ''' Quiet runs report nothing here.
    ''' </summary>
    Private Sub _Downloader_FileDownloadFailed(ByVal ex As System.Exception) Handles MyFileDownload.FileDownloadFailed
        If Not QuietInstall Then
            MsgBox("An error has occured during download: " & ex.Message)
        End If
    End Sub

    ''' <summary>
    ''' Builds the text from the running byte count and ProgMax, so FileDownloadSizeObtained must
    ''' fire first for the total to mean anything; the same Int32 conversion limit applies.
    ''' </summary>
    Private Sub _Downloader_AmountDownloadedChanged(ByVal iNewProgress As Long) Handles MyFileDownload.AmountDownloadedChanged
        ProgressMessage = WebFileDownloader.FormatFileSize(iNewProgress) & " of " & WebFileDownloader.FormatFileSize(ProgMax) & " downloaded"
        ProgCurrent = Convert.ToInt32(iNewProgress)
        Dispatcher.BeginInvoke(New UpdateUIDelegate(AddressOf UpdateUI))
    End Sub

    ''' <summary>
    ''' Raised after StopDownload from the Cancel button; UpdateCancelled makes DoWork skip the
    ''' remaining downloads and leave before copying anything.
    ''' </summary>
    Private Sub _Downloader_FileDownloadStopped() Handles MyFileDownload.FileDownloadStopped
        UpdateCancelled = True
        CancelDisable = True
        LabelMessage = "Update Cancelled"
        ProgCurrent = 0
        Dispatcher.BeginInvoke(New UpdateUIDelegate(AddressOf UpdateUI))
    End Sub

    ''' <summary>
    ''' Runs the whole check-and-install job on the worker thread. Control moves through labels:
    ''' UpdateFiles rebuilds the queue and is re-entered at most once, when alternate mode switches
    ''' on; GetPermissions retries one file copy; CheckQuietInstall is the common exit.
    ''' </summary>
    Private Sub BackgroundWorker_DoWork(sender As Object, e As DoWorkEventArgs) Handles BackgroundWorker.DoWork
        ' Reset on every run, including the rerun started by the force button, so an earlier
        ' cancel or up-to-date result does not carry over.
        UpdateCancelled = False
        ShowForceUpdate = False
        ProgCurrent = 0
        ProgMax = 100
        ProgressMessage = "Waiting..."
        Dim UserPersonalPath As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Dim UpdateDirtemp As String = UserPersonalPath & "\BradeRia Files\Updates\"
        ' Cache folder for the ini files and the downloaded DLLs; CreateDirectory does nothing
        ' when it already exists.
        My.Computer.FileSystem.CreateDirectory(UpdateDirtemp)

        'Compare version numbers
        Dim UpdateDir As String = UpdateDirtemp & "Updates" & VersionYear & ".ini"
        ' A missing local ini means nothing has been recorded yet, so every library starts at the
        ' baseline 1.0.0.00.
        If File.Exists(UpdateDir) Then
            CurrentVersion_ParameterXfmr = FileRoutines.GetValueFromUpdateIni(VersionYear & "ParameterXfmr", UpdateDir)
            CurrentVersion_AddIns = FileRoutines.GetValueFromUpdateIni(VersionYear & "AddIns", UpdateDir)
            CurrentVersion_Bridge = FileRoutines.GetValueFromUpdateIni(VersionYear & "Bridge", UpdateDir)
            CurrentVersion_Ribbon = FileRoutines.GetValueFromUpdateIni(VersionYear & "Ribbon", UpdateDir)
            CurrentVersion_CodeAnalysis_CSharp = FileRoutines.GetValueFromUpdateIni("CodeAnalysis_CSharp", UpdateDir)
            CurrentVersion_CodeAnalysis = FileRoutines.GetValueFromUpdateIni("CodeAnalysis", UpdateDir)
        Else
            FileRoutines.CreateNewUpdateIni()
            CurrentVersion_ParameterXfmr = "1.0.0.00"
            CurrentVersion_AddIns = "1.0.0.00"
            CurrentVersion_Bridge = "1.0.0.00"
            CurrentVersion_Ribbon = "1.0.0.00"
            CurrentVersion_CodeAnalysis_CSharp = "1.0.0.00"
            CurrentVersion_CodeAnalysis = "1.0.0.00"
        End If

        Dim WebUpdateDir As String = UpdateDirtemp & "WebUpdates" & VersionYear & ".ini"
        ' The updates folder's address is [WebUpdatesAddress] in RFSettings.ini, by default the vendor's.
        Dim WebUpdatesAddress As String = FileRoutines.GetValueFromUpdateIni("WebUpdatesAddress", UserPersonalPath & "\BradeRia Files\RFSettings.ini")
        ' An empty setting falls back to the built-in updates address.
        If WebUpdatesAddress = "" Then WebUpdatesAddress = "https://www.vendor-tools.example/updates/"
        ' A failed web ini download is reported but does not stop the run; the File.Exists test
        ' below decides what is compared.
        Try
            MyFileDownload = New WebFileDownloader()
            MyFileDownload.DownloadFile(WebUpdatesAddress & "WebUpdates" & VersionYear & ".ini", WebUpdateDir)
        Catch ex As Exception
            MsgBox("Error retrieving updates: " & ex.Message,, "Unable To Connect To Web Updates")
        End Try
        If File.Exists(WebUpdateDir) Then
            WebVersion_ParameterXfmr = FileRoutines.GetValueFromUpdateIni(VersionYear & "ParameterXfmr", WebUpdateDir)
            WebVersion_AddIns = FileRoutines.GetValueFromUpdateIni(VersionYear & "AddIns", WebUpdateDir)
            WebVersion_Bridge = FileRoutines.GetValueFromUpdateIni(VersionYear & "Bridge", WebUpdateDir)
            WebVersion_Ribbon = FileRoutines.GetValueFromUpdateIni(VersionYear & "Ribbon", WebUpdateDir)
            WebVersion_CodeAnalysis_CSharp = FileRoutines.GetValueFromUpdateIni("CodeAnalysis_CSharp", WebUpdateDir)
            WebVersion_CodeAnalysis = FileRoutines.GetValueFromUpdateIni("CodeAnalysis", WebUpdateDir)
        Else
            WebVersion_ParameterXfmr = "1.0.0.00"
            WebVersion_AddIns = "1.0.0.00"
            WebVersion_Bridge = "1.0.0.00"
            WebVersion_Ribbon = "1.0.0.00"
            WebVersion_CodeAnalysis_CSharp = "1.0.0.00"
            WebVersion_CodeAnalysis = "1.0.0.00"
        End If

        ' Alternate-mode flag. Once True, it queues the first three libraries unconditionally and
        ' sends non-ribbon files to the updated-libraries folder under Documents. Every branch
        ' that sets it first checks that it is still False, so the queue is rebuilt at most once.
        Dim UpdateFilesChecked As Boolean = False
UpdateFiles:
        'Download Update Files
        Dim myFiles() As String
        ' The queue is rebuilt from scratch on every pass through UpdateFiles; ReDim Preserve
        ' grows it one slot per accepted file, so its length equals myFilesIndex whenever at least
        ' one file is queued.
        ReDim Preserve myFiles(0)

        Dim myFilesIndex As Integer = 0
        If IsNewerVersion(WebVersion_ParameterXfmr, CurrentVersion_ParameterXfmr) Or PerformForceUpdate Or UpdateFilesChecked Then
            ReDim Preserve myFiles(myFilesIndex)
            myFiles(myFilesIndex) = VersionYear & "ParameterXfmr.dll"
            myFilesIndex += 1
        End If

        If IsNewerVersion(WebVersion_AddIns, CurrentVersion_AddIns) Or PerformForceUpdate Or UpdateFilesChecked Then
            ReDim Preserve myFiles(myFilesIndex)
            myFiles(myFilesIndex) = VersionYear & "AddIns.dll"
            myFilesIndex += 1
        End If

        If IsNewerVersion(WebVersion_Bridge, CurrentVersion_Bridge) Or PerformForceUpdate Or UpdateFilesChecked Then
            ReDim Preserve myFiles(myFilesIndex)
            myFiles(myFilesIndex) = VersionYear & "Bridge.dll"
            myFilesIndex += 1
        End If

        ' The ribbon and the two code-analysis libraries are never added by alternate mode alone,
        ' only by a newer version or a forced run.
        If IsNewerVersion(WebVersion_Ribbon, CurrentVersion_Ribbon) Or PerformForceUpdate Then
            ReDim Preserve myFiles(myFilesIndex)
            myFiles(myFilesIndex) = VersionYear & "Ribbon.dll"
            myFilesIndex += 1
        End If

        If IsNewerVersion(WebVersion_CodeAnalysis_CSharp, CurrentVersion_CodeAnalysis_CSharp) Or PerformForceUpdate Then
            ReDim Preserve myFiles(myFilesIndex)
            myFiles(myFilesIndex) = "Microsoft.CodeAnalysis.CSharp.dll"
            myFilesIndex += 1
        End If

        If IsNewerVersion(WebVersion_CodeAnalysis, CurrentVersion_CodeAnalysis) Or PerformForceUpdate Then
            ReDim Preserve myFiles(myFilesIndex)
            myFiles(myFilesIndex) = "Microsoft.CodeAnalysis.dll"
            myFilesIndex += 1
        End If

        Dim UpdateError As Boolean = False
        ' Empty queue: report all installed versions, keep Cancel disabled, enable the force
        ' button and jump to the exit without the finish messages, so the window stays open unless
        ' the run is quiet.
        If myFilesIndex = 0 Then
            LabelMessage = "All Files Are Up To Date"
            ProgressMessage = "File versions: " & CurrentVersion_ParameterXfmr & ", " & CurrentVersion_AddIns & ", " & CurrentVersion_Bridge & ", " & CurrentVersion_Ribbon & ", " & CurrentVersion_CodeAnalysis_CSharp & ", " & CurrentVersion_CodeAnalysis
            CancelDisable = True
            ShowForceUpdate = True
            Dispatcher.BeginInvoke(New UpdateUIDelegate(AddressOf UpdateUI))
            GoTo CheckQuietInstall
        Else
            Try
                Dim InstallDir As String
                ' A per-user add-in manifest selects the per-user install folder; otherwise the
                ' per-computer one is used.
                If File.Exists(PerUserAddinFolder & "ZenvarexToolsForRevit" & VersionYear & ".addin") Then
                    'Select User Install
                    InstallDir = PerUserInstallFolder
                Else
                    'Select Per Computer Install
                    InstallDir = PerComputerInstallFolder
                End If

                ' These probes run only in normal mode, before any download.
                If UpdateFilesChecked = False Then
                    ' An updated Bridge library already present in either updated-libraries
                    ' location means alternate mode was used before, so switch to it straight away
                    ' and rebuild the queue.
                    If File.Exists(UserPersonalPath & "\BradeRia Files\Updates\" & VersionYear & "UpdatedLibraries\" & VersionYear & "Bridge.dll") Or File.Exists("C:\BradeRia\" & VersionYear & "UpdatedLibraries\" & VersionYear & "Bridge.dll") Then
                        UpdateFilesChecked = True
                        GoTo UpdateFiles
                    End If

                    Dim fNum As Short
                    Dim errfound As Exception
                    Try
                        ' Opens the cached copy with an exclusive lock and closes it at once. A
                        ' message containing "is denied." is taken as access denial and switches
                        ' to alternate mode; any other failure, such as the file not existing yet,
                        ' is ignored and the next probe runs.
                        fNum = FreeFile()
                        FileOpen(fNum, UpdateDirtemp & VersionYear & "ParameterXfmr.dll", OpenMode.Binary, OpenAccess.ReadWrite, OpenShare.LockReadWrite)
                        FileClose(fNum)
                    Catch errfound
                        If errfound.Message.ToLower.Contains("is denied.") Then
                            UpdateFilesChecked = True
                            GoTo UpdateFiles
                        End If
                    End Try
                    Try
                        fNum = FreeFile()
                        FileOpen(fNum, UpdateDirtemp & VersionYear & "AddIns.dll", OpenMode.Binary, OpenAccess.ReadWrite, OpenShare.LockReadWrite)
                        FileClose(fNum)
                    Catch errfound
                        If errfound.Message.ToLower.Contains("is denied.") Then
                            UpdateFilesChecked = True
                            GoTo UpdateFiles
                        End If
                    End Try
                    Try
                        fNum = FreeFile()
                        FileOpen(fNum, UpdateDirtemp & VersionYear & "Bridge.dll", OpenMode.Binary, OpenAccess.ReadWrite, OpenShare.LockReadWrite)
                        FileClose(fNum)
                    Catch errfound
                        If errfound.Message.ToLower.Contains("is denied.") Then
                            UpdateFilesChecked = True
                            GoTo UpdateFiles
                        End If
                    End Try
                    Try
                        fNum = FreeFile()
                        FileOpen(fNum, UpdateDirtemp & "Microsoft.CodeAnalysis.CSharp.dll", OpenMode.Binary, OpenAccess.ReadWrite, OpenShare.LockReadWrite)
                        FileClose(fNum)
                    Catch errfound
                        If errfound.Message.ToLower.Contains("is denied.") Then
                            UpdateFilesChecked = True
                            GoTo UpdateFiles
                        End If
                    End Try
                    Try
                        fNum = FreeFile()
                        FileOpen(fNum, UpdateDirtemp & "Microsoft.CodeAnalysis.dll", OpenMode.Binary, OpenAccess.ReadWrite, OpenShare.LockReadWrite)
                        FileClose(fNum)
                    Catch errfound
                        If errfound.Message.ToLower.Contains("is denied.") Then
                            UpdateFilesChecked = True
                            GoTo UpdateFiles
                        End If
                    End Try
                End If

                'Download Each File
                MyFileDownload = New WebFileDownloader()
                ' Only files whose download reports success are copied; a file that is not copied
                ' keeps its old recorded version, so the next run queues it again.
                Dim mySuccessfulFiles As New List(Of String)
                Dim tempInt As Integer = 1
                For Each sfile As String In myFiles
                    ' Checked before each file; a Cancel click stops the current download through
                    ' StopDownload, and the stopped handler sets this flag.
                    If UpdateCancelled Then
                        Exit For
                    End If
                    ' Enables Cancel for each download; the completion handler disables it again.
                    CancelDisable = False
                    LabelMessage = "Downloading file " & tempInt & " of " & myFiles.Length
                    Dispatcher.BeginInvoke(New UpdateUIDelegate(AddressOf UpdateUI))
                    If MyFileDownload.DownloadFileWithProgress(WebUpdatesAddress & sfile, UpdateDirtemp & sfile) Then
                        mySuccessfulFiles.Add(sfile)
                    End If
                    tempInt += 1
                Next

                ' Leaves without the finish messages or the quiet-mode close; the stopped handler
                ' has already shown Update Cancelled.
                If UpdateCancelled Then
                    Exit Sub
                End If

                Try
                    ' Failures are swallowed here; a folder that could not be created shows up
                    ' later as a copy error.
                    My.Computer.FileSystem.CreateDirectory(InstallDir)
                    If UpdateFilesChecked Then
                        My.Computer.FileSystem.CreateDirectory(UserPersonalPath & "\BradeRia Files\Updates\" & VersionYear & "UpdatedLibraries\")
                    End If
                Catch ex As Exception
                End Try

                'Copy Each File
                Dim tempInt2 As Integer = 1
                ' The counter text divides by myFiles.Length, the number queued, while the loop
                ' walks only the successful downloads.
                For Each sfile As String In mySuccessfulFiles
' Re-entry point after waiting for a destination that is in use.
GetPermissions:
                    LabelMessage = "Updating File " & tempInt2 & " of " & myFiles.Length
                    Dispatcher.BeginInvoke(New UpdateUIDelegate(AddressOf UpdateUI))
                    Dim sDestination As String = InstallDir & sfile
                    ' Non-ribbon files go to the updated-libraries folder in alternate mode, or
                    ' when an earlier alternate copy of that file exists there; the ribbon library
                    ' always targets InstallDir. For example, with UpdateFilesChecked True, the
                    ' AddIns DLL lands under Documents while the Ribbon DLL still goes to the
                    ' install folder.
                    If (UpdateFilesChecked Or File.Exists(UserPersonalPath & "\BradeRia Files\Updates\" & VersionYear & "UpdatedLibraries\" & sfile)) AndAlso sfile.Contains(VersionYear & "Ribbon") = False Then sDestination = UserPersonalPath & "\BradeRia Files\Updates\" & VersionYear & "UpdatedLibraries\" & sfile
                    ' In normal mode a file is only replaced, never newly placed, so a missing
                    ' destination is reported as a missing install; alternate mode copies even
                    ' when the target does not exist.
                    If File.Exists(sDestination) Or UpdateFilesChecked Then
                        Dim FileOpenError As Boolean = False
                        Try
                            Dim fNum As Short
                            fNum = FreeFile()
                            ' The exclusive open tests whether the destination is in use before
                            ' overwriting it.
                            FileOpen(fNum, sDestination, OpenMode.Binary, OpenAccess.ReadWrite, OpenShare.LockReadWrite)
                            FileClose(fNum)
                        Catch errfound As System.Exception
                            ' Access denied on a non-ribbon file in normal mode switches to
                            ' alternate mode and restarts the queue; in alternate mode, or for the
                            ' ribbon, it falls through to the copy attempt, whose failure is
                            ' handled below.
                            If errfound.Message.ToLower.Contains("is denied.") Then
                                If UpdateFilesChecked = False And sfile.Contains(VersionYear & "Ribbon") = False Then
                                    UpdateFilesChecked = True
                                    GoTo UpdateFiles
                                End If
                            Else
                                FileOpenError = True
                            End If
                        End Try
                        ' Any other open failure is treated as the file being in use: show the
                        ' prompt, wait 3 seconds and retry the same file, with no limit on
                        ' attempts.
                        If FileOpenError Then
                            LabelMessage = "Keep this window open and close Revit to continue..."
                            Dispatcher.BeginInvoke(New UpdateUIDelegate(AddressOf UpdateUI))
                            Thread.Sleep(3000)
                            GoTo GetPermissions
                        End If
                        Try
                            ' Overwrites the destination, then records the web version for that
                            ' library in the local ini, so the next comparison treats it as
                            ' current.
                            File.Copy(UpdateDirtemp & sfile, sDestination, True) 'replace
                            If sfile.Contains(VersionYear & "ParameterXfmr") Then
                                FileRoutines.WriteValueToIni(UpdateDir, VersionYear & "ParameterXfmr", WebVersion_ParameterXfmr)
                            ElseIf sfile.Contains(VersionYear & "AddIns") Then
                                FileRoutines.WriteValueToIni(UpdateDir, VersionYear & "AddIns", WebVersion_AddIns)
                            ElseIf sfile.Contains(VersionYear & "Bridge") Then
                                FileRoutines.WriteValueToIni(UpdateDir, VersionYear & "Bridge", WebVersion_Bridge)
                            ElseIf sfile.Contains(VersionYear & "Ribbon") Then
                                FileRoutines.WriteValueToIni(UpdateDir, VersionYear & "Ribbon", WebVersion_Ribbon)
                            ElseIf sfile.Contains("Microsoft.CodeAnalysis.CSharp") Then
                                FileRoutines.WriteValueToIni(UpdateDir, "CodeAnalysis_CSharp", WebVersion_CodeAnalysis_CSharp)
                            ElseIf sfile.Contains("Microsoft.CodeAnalysis") Then
                                FileRoutines.WriteValueToIni(UpdateDir, "CodeAnalysis", WebVersion_CodeAnalysis)
                            End If
                        Catch ex As Exception
                            'If there was an error copying the file, try again using the Updates folder
                            If UpdateFilesChecked = False Then
                                ' The first copy failure in normal mode switches to alternate mode
                                ' and rebuilds the queue, which queues the first three libraries
                                ' again even if some were already copied.
                                UpdateFilesChecked = True
                                If Not QuietInstall Then MsgBox("Failed to update using the default method.  This could be caused by lack of admin privileges.  The updater will now attempt the update using an alternate method.",, "Update Alternate Method")
                                GoTo UpdateFiles
                            End If

                            'If the Admin version copy failed, then try again with permissions elevated
                            If sfile.Contains(VersionYear & "Ribbon") Then
                                If UpdateError = False Then
                                    If Not QuietInstall Then
                                        If PerformForceUpdate = False Then
                                            MsgBox("Tools have been updated, but the ribbon interface has not.  You may need administrator privileges to update this file." & vbNewLine & vbNewLine & "THIS UPDATER WILL NOW RETRY THE FILE UPDATE AS ADMINISTRATOR." & vbNewLine & vbNewLine & "You may also try re-installing the latest version of the application from www.vendor-tools.example" & vbNewLine & vbNewLine & ex.Message)
                                            FileRoutines.WriteValueToIni(UpdateDir, VersionYear & "Ribbon", WebVersion_Ribbon)
                                            ' Relaunches this program's own assembly through the
                                            ' shell with the runas verb, which asks for elevation.
                                            Dim vbPath As String = GetType(MainWindow).Assembly.Location
                                            Dim vbStartInfo As New ProcessStartInfo
                                            vbStartInfo.Verb = "runas"
                                            vbStartInfo.UseShellExecute = True
                                            vbStartInfo.FileName = vbPath
                                            vbStartInfo.Arguments = " -force"
                                            System.Diagnostics.Process.Start(vbStartInfo)
                                            ' Makes this instance close silently at the end,
                                            ' leaving the work to the elevated one.
                                            QuietInstall = True
                                        Else
                                            MsgBox("Tools have been updated, but the ribbon interface has not." & vbNewLine & vbNewLine & "You may try re-installing the latest version of the application from www.vendor-tools.example" & vbNewLine & vbNewLine & ex.Message)
                                        End If
                                    End If
                                    ' Records the ribbon version even though the copy failed, so
                                    ' later runs stop offering it; UpdateError stays False on this
                                    ' branch, so the run still ends as Finished Update.
                                    FileRoutines.WriteValueToIni(UpdateDir, VersionYear & "Ribbon", WebVersion_Ribbon)
                                Else
                                    'Not the first time
                                    If Not QuietInstall Then
                                        MsgBox("There was an error updating the file " & sfile & ".  Try running the Update again or contact support@vendor-tools.example if the problem persists.  You may also try re-installing the latest version of the applications from www.vendor-tools.example" & vbNewLine & vbNewLine & ex.Message)
                                    End If
                                    UpdateError = True
                                End If
                            Else
                                If Not QuietInstall Then
                                    MsgBox("There was an error updating the file " & sfile & ".  Try running the Update again or contact support@vendor-tools.example if the problem persists.  You may also try re-installing the latest version of the applications from www.vendor-tools.example" & vbNewLine & vbNewLine & ex.Message)
                                End If
                                UpdateError = True
                            End If
                        End Try
                    Else
                        If Not QuietInstall Then
                            MsgBox("Unable to locate the install folder on this computer.  Verify that the tools are installed correctly or contact support@vendor-tools.example if the problem persists.",, "Install Files not Found")
                        End If
                        ' A destination missing in normal mode also marks the run as completed
                        ' with errors.
                        UpdateError = True
                    End If
                    tempInt2 += 1
                Next
            Catch ex As Exception
                ' Errors outside the per-file handling end the attempt but still fall through to
                ' the finish message below.
                If Not QuietInstall Then MsgBox("Error: " & ex.Message)
            End Try
        End If

        ' UpdateUI matches these exact strings to show the final box and close the window.
        If UpdateError Then
            LabelMessage = "Update Completed With Errors"
        Else
            LabelMessage = "Finished Update"
        End If
        Dispatcher.BeginInvoke(New UpdateUIDelegate(AddressOf UpdateUI))

CheckQuietInstall:
        ' Quiet runs, including one made quiet by the self-relaunch, close the window through the
        ' Dispatcher, since the worker thread cannot call Close.
        If QuietInstall Then
            Dispatcher.BeginInvoke(New CloseUIDelegate(AddressOf CloseUI))
        End If
    End Sub

    Private Delegate Sub CloseUIDelegate()
    Private Sub CloseUI()
        Close()
    End Sub

    Private Delegate Sub UpdateUIDelegate()
    ''' <summary>
    ''' Runs on the UI thread: it copies the shared fields to the controls, and on either final
    ''' message it shows one box, unless quiet, and then closes the window.
    ''' </summary>
    Private Sub UpdateUI()
        ProgBar.Value = ProgCurrent
        ProgBar.Maximum = ProgMax
        Label1.Content = LabelMessage
        lblProgress.Content = ProgressMessage
        CancelButton.IsEnabled = Not CancelDisable
        ForceUpdateButton.IsEnabled = ShowForceUpdate

        If LabelMessage = "Update Completed With Errors" Then
            If Not QuietInstall Then
                MsgBox("Update Completed With Errors",, "BradeRia Updater")
                ' Set so that a later queued UpdateUI with the same message closes the window
                ' without a second box.
                QuietInstall = True
            End If
            Me.Close()
        ElseIf LabelMessage = "Finished Update" Then
            If Not QuietInstall Then
                MsgBox("Finished Update",, "BradeRia Updater")
                QuietInstall = True
            End If
            Me.Close()
        End If
    End Sub

    Private Sub BackgroundWorker_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles BackgroundWorker.RunWorkerCompleted

    End Sub

    ''' <summary>
    ''' Only stops a download; the stopped handler and the UpdateCancelled check in DoWork handle
    ''' the rest.
    ''' </summary>
    Private Sub CancelButton_Click_1(sender As Object, e As RoutedEventArgs) Handles CancelButton.Click
        If MyFileDownload IsNot Nothing Then
            MyFileDownload.StopDownload()
        End If
    End Sub

    Private Sub LinkLabel_MouseDown(sender As Object, e As Input.MouseButtonEventArgs) Handles LinkLabel.MouseDown
        Try
            ' Hands the address to the shell to open with its default handler; any failure shows
            ' the address in a box instead.
            Process.Start("www.vendor-tools.example")
        Catch ex As Exception
            MsgBox("Unable to open web page.  Please go to www.vendor-tools.example",, "Web error")
        End Try
    End Sub

    ''' <summary>
    ''' Enabled only after an up-to-date result; setting the flag before RunWorkerAsync makes the
    ''' rerun queue every file.
    ''' </summary>
    Private Sub ForceUpdateButton_Click(sender As Object, e As RoutedEventArgs) Handles ForceUpdateButton.Click
        PerformForceUpdate = True
        BackgroundWorker.RunWorkerAsync()
    End Sub

    Private Sub ProxyLabel_MouseDown(sender As Object, e As Input.MouseButtonEventArgs) Handles ProxyLabel.MouseDown
        Dim oForm As New ProxySettings
        ' Modal, so the window waits until the proxy dialog closes, while DoWork keeps running on
        ' its own thread.
        oForm.ShowDialog()
    End Sub

    ' Versions are compared part by part as numbers, so 1.0.0.10 is newer than 1.0.0.9; a value that is
    ' empty or not a version counts as the lowest.
    Private Shared Function IsNewerVersion(WebVersion As String, CurrentVersion As String) As Boolean
        Dim Web As Version = Nothing, Current As Version = Nothing
        If Not Version.TryParse(WebVersion, Web) Then Web = New Version()
        If Not Version.TryParse(CurrentVersion, Current) Then Current = New Version()
        Return Web > Current
    End Function
End Class
