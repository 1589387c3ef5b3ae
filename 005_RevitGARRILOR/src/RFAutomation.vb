' Runs queued batch jobs against Revit models. It reads a tab-separated task list from the user's
' Documents folder and acts only on rows whose Revit version matches the running instance. Execute
' parses the list, hooks dialog and failure suppression, and hands the tasks to
' RunAllRFAutomationTasks. That method groups the rows into unique models, opens each model once
' (cloud path, fresh local or plain file) and calls RunAllTasksForModel, which sends each row to
' its tool: export, folder opening, compiled C# script, PDF printing or clash display. Each
' finished row is logged to a monthly log file and removed from the task list. Afterwards Execute
' closes the documents and ends the Revit process unless a task asked to leave its model open.
Imports System.IO
Imports Autodesk.Revit.DB

Public Class RFAutomation
    Private Declare Auto Function SendMessage Lib "user32.dll" Alias "SendMessage" (ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wParam As Integer, ByVal lParam As IntPtr) As IntPtr
    ''' <summary>
    ''' Win32 PostMessage puts a message in a window's queue and returns without waiting for it to
    ''' be handled. Closing Revit this way therefore cannot block the command that is still running
    ''' on Revit's own thread.
    ''' </summary>
    Private Declare Auto Function PostMessage Lib "user32.dll" Alias "PostMessage" (ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wParam As Integer, ByVal lParam As IntPtr) As IntPtr
    ''' <summary>
    ''' WM_CLOSE is the standard Windows close request, the same message a window receives when its
    ''' close button is clicked.
    ''' </summary>
    Private Shared WM_CLOSE As System.UInt32 = &H10

    ''' <summary>
    ''' Cached main window handle of the hosting process. IntPtr.Zero means both "not looked up yet"
    ''' and "no window", so when Revit has no window the lookup is repeated on each access.
    ''' </summary>
    Private _hWndRevit As IntPtr = IntPtr.Zero
    ''' <summary>
    ''' Reads the main window handle of the current process on first use. A zero result means Revit
    ''' was started without a visible main window. Execute uses that to choose between a background
    ''' run, where the process is killed at the end, and an interactive run, where WM_CLOSE is
    ''' posted and the log is shown.
    ''' </summary>
    Private ReadOnly Property RevitWndHandle() As IntPtr
        Get
            If (_hWndRevit = IntPtr.Zero) Then
                Dim p As Process = Process.GetCurrentProcess()
                _hWndRevit = p.MainWindowHandle
            End If
            Return _hWndRevit
        End Get
    End Property

    ''' <summary>
    ''' Entry point of a run. It builds the log path, reads the whole task list into
    ''' RFAutomationTask objects and runs those for this Revit version through
    ''' RunAllRFAutomationTasks, with dialog and failure handlers attached. It then closes the
    ''' documents and ends Revit. Problems reach only the log file: the method returns Succeeded in
    ''' every path that gets to the end.
    ''' </summary>
    Public Function Execute(ByVal uiapp As Autodesk.Revit.UI.UIApplication) As Autodesk.Revit.UI.Result
        Dim RFAppDataFolder As String = Nothing
        ' SpecialFolder.Personal is the user's Documents folder, so the log folder, the task list
        ' and the local copies of central models all live under the per-user Documents tree,
        ' despite the variable name.
        RFAppDataFolder = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal)
        ' Paths are built by plain concatenation with backslashes, so the log folder is kept with
        ' a trailing backslash and the file name is appended directly to it.
        Dim AppDataLogFolder = RFAppDataFolder & "\BradeRia Files\RFAutomation\Logs\"
        ' CreateDirectory creates every missing level and does nothing when the folder already
        ' exists, so repeating it in each method has no effect beyond the first call.
        My.Computer.FileSystem.CreateDirectory(AppDataLogFolder)
        ' Log files roll over monthly: the name is the year, a dash and the unpadded month number.
        ' The third month gives '<year>-3_RFAutomationLog.txt', which sorts by name after the
        ' tenth month's '-10_' file because '1' comes before '3'.
        Dim RFAutomationLogPath As String = AppDataLogFolder & Date.Now.Year.ToString & "-" & Date.Now.Month.ToString & "_RFAutomationLog.txt"

        'If Revit has no main window it was started in the background, so it will be closed before exiting the function
        Dim UseTimer = False
        ' A zero handle prints as the string '0'. When it does, Revit is treated as a background
        ' instance and the process is killed at the end instead of showing the log.
        If (Me.RevitWndHandle.ToString = "0") Then UseTimer = True

        'Set when a task for this Revit version asks to leave its model open, so Revit is not closed afterwards
        Dim SuppressCloseAfterOtherTasksComplete = False

        ' The outer Try guards reading and running the tasks. Whatever it catches is logged as
        ' ERROR RUNNING AUTOMATION, and control still falls through to the process shutdown block
        ' after it, so a failure here still reaches the step that ends Revit.
        Try
            'Make the list of RFAutomation Tasks from the File by reading the file
            Dim RFTaskFilePath As String = RFAppDataFolder & "\BradeRia Files\RFAutomation\RFAutomationTaskList.txt"
            ' Holds every parsed row, including rows for other Revit versions. The version filter
            ' is applied later in RunAllRFAutomationTasks, and RunAllTasksForModel scans this full
            ' list again for each model.
            Dim AllRFAutomationTasks As New List(Of RFAutomationTask)

            AllRFAutomationTasks.Clear()

            ' With no task file there is nothing to do: no handler is attached, no model is
            ' opened, and execution goes straight to the shutdown block after the Try.
            If IO.File.Exists(RFTaskFilePath) Then
                ' ReadAllLines reads the whole file before any task runs, so rows removed later
                ' through RemoveLineFromRFAutomationFile do not change this in-memory list while
                ' the run is going.
                Dim arrTasks As String() = IO.File.ReadAllLines(RFTaskFilePath)
                For Each sTask As String In arrTasks
                    ' Columns are tab separated in a fixed order: model name, central path, Revit
                    ' version, project GUID, model GUID, tool, function, function parameters, C#
                    ' file path, creator, open-detached flag, cloud region, sync flag and
                    ' leave-open flag. Split always returns at least one element, so column 0
                    ' always exists.
                    Dim arrTask As String() = sTask.Split(vbTab)

                    Dim ModelName As String = ""
                    Dim CentralPath As String = ""
                    Dim RevitVersion As String = ""
                    Dim ProjectGUID As String = ""
                    Dim ModelGUID As String = ""
                    Dim Tool As String = ""
                    Dim RFFunction As String = ""
                    Dim FunctionParameters As String = ""
                    Dim CSFilePath As String = ""
                    Dim Creator As String = ""
                    ' The boolean columns default to False. Only the exact text '1' or 'True'
                    ' counts as true, so 'true', 'yes' or 'TRUE' all read as False.
                    Dim OpenDetached As Boolean = False
                    Dim BIM360CloudRegion As String = ""
                    Dim SyncBeforeClose As Boolean = False
                    Dim LeaveOpen As Boolean = False

                    ' Short rows are accepted: each column after the first is read only if the row
                    ' is long enough, and missing columns keep the empty or False defaults above.
                    ' Any exception drops the row silently through the empty Catch.
                    Try
                        ModelName = arrTask(0)
                        If arrTask.Length > 1 Then CentralPath = arrTask(1)
                        If arrTask.Length > 2 Then RevitVersion = arrTask(2)
                        If arrTask.Length > 3 Then ProjectGUID = arrTask(3)
                        If arrTask.Length > 4 Then ModelGUID = arrTask(4)
                        If arrTask.Length > 5 Then Tool = arrTask(5)
                        If arrTask.Length > 6 Then RFFunction = arrTask(6)
                        If arrTask.Length > 7 Then FunctionParameters = arrTask(7)
                        If arrTask.Length > 8 Then CSFilePath = arrTask(8)
                        If arrTask.Length > 9 Then Creator = arrTask(9)
                        If arrTask.Length > 10 Then
                            Dim OpenDetachedString = arrTask(10)
                            ' Or evaluates both string comparisons, which costs nothing here.
                            ' Because the match is exact, this flag follows the same '1' or 'True'
                            ' rule as the other boolean columns.
                            If OpenDetachedString = "1" Or OpenDetachedString = "True" Then OpenDetached = True
                        End If
                        If arrTask.Length > 11 Then BIM360CloudRegion = arrTask(11)
                        If arrTask.Length > 12 Then
                            Dim SyncBeforeCloseString = arrTask(12)
                            If SyncBeforeCloseString = "1" Or SyncBeforeCloseString = "True" Then SyncBeforeClose = True
                        End If
                        If arrTask.Length > 13 Then
                            Dim LeaveOpenString = arrTask(13)
                            If LeaveOpenString = "1" Or LeaveOpenString = "True" Then
                                LeaveOpen = True
                                ' Leave-open blocks the final close only when the row targets this
                                ' Revit version. A leave-open row for another version is stored on
                                ' the task but does not affect this instance's shutdown. The check
                                ' runs while parsing, before any model is opened, so it does not
                                ' depend on whether the task later succeeds.
                                If RevitVersion = uiapp.Application.VersionNumber Then SuppressCloseAfterOtherTasksComplete = True
                            End If
                        End If
                        ' A row whose first column is literally 'ModelName' is the header and is
                        ' skipped. A blank line is not skipped: it becomes a task with an empty
                        ' version, which never equals the running version and so never runs.
                        If ModelName = "ModelName" Then Continue For 'This is the column header row so skip it

                        ' Each row becomes its own task object even when several rows name the
                        ' same model. RunAllRFAutomationTasks later collapses them into one model,
                        ' so the file is opened once and all its tasks run in file order.
                        Dim NewRFTask As New RFAutomationTask
                        NewRFTask.ModelName = ModelName
                        NewRFTask.CentralPath = CentralPath
                        NewRFTask.RevitVersion = RevitVersion
                        NewRFTask.ProjectGUID = ProjectGUID
                        NewRFTask.ModelGUID = ModelGUID
                        NewRFTask.Tool = Tool
                        NewRFTask.RFFunction = RFFunction
                        NewRFTask.FunctionParameters = FunctionParameters
                        NewRFTask.CSFilePath = CSFilePath
                        NewRFTask.Creator = Creator
                        NewRFTask.OpenDetached = OpenDetached
                        NewRFTask.BIM360CloudRegion = BIM360CloudRegion
                        NewRFTask.SyncBeforeClose = SyncBeforeClose
                        NewRFTask.LeaveOpen = LeaveOpen

                        AllRFAutomationTasks.Add(NewRFTask)

                    Catch ex As Exception

                    End Try
                Next

                ' The handlers are attached only around the task run. DialogBoxShowing answers
                ' dialogs automatically and FailuresProcessing resolves transaction failures, so
                ' no modal prompt stalls an unattended run. Both are detached after the close step
                ' below.
                AddHandler uiapp.DialogBoxShowing, AddressOf AppDialogShowingHandler
                'Must subscribe to failures handler in case a failure pops up so to dismiss it
                AddHandler uiapp.Application.FailuresProcessing, AddressOf Application_FailuresProcessing

                Dim ModelsOpen As New System.Collections.Generic.List(Of String)
                ' Runs everything for this Revit version. The returned list holds the error texts
                ' recorded while opening models; the same texts have already been written to the
                ' log.
                ModelsOpen = RunAllRFAutomationTasks(uiapp, AllRFAutomationTasks)

                'Close the models and then Revit, unless a model is to be left open
                If Not SuppressCloseAfterOtherTasksComplete Then
                    Try
                        ' RelinquishOptions(True) marks elements and every kind of workset for
                        ' release. The same object is reused for every document relinquished
                        ' below.
                        Dim RelOp As New RelinquishOptions(True)

                        'Shared worksets that are checked in are not caught during the all tasks closure so the following code was added to relinquish everything first
                        For Each Doc As Autodesk.Revit.DB.Document In uiapp.Application.Documents
                            ' Each document is handled in its own Try, so one failure does not
                            ' stop the others. Errors whose message contains 'referenced object'
                            ' are skipped without a log entry; every other error is logged as
                            ' RELINQUISH ERROR with the Revit version.
                            Try
                                ' Linked documents are not closed directly. The active document,
                                ' recognised by its path name, is left for the separate step after
                                ' the loop.
                                If Not Doc.IsLinked Then
                                    If Doc.PathName <> uiapp.ActiveUIDocument.Document.PathName Then
                                        If Doc.IsWorkshared Then
                                            Try
                                                ' Passing Nothing for the central-transaction
                                                ' options uses Revit's defaults. Relinquishing
                                                ' before Close(False) returns borrowed elements and
                                                ' worksets to central, because the close itself
                                                ' discards changes and does not touch ownership.
                                                WorksharingUtils.RelinquishOwnership(Doc, RelOp, Nothing)
                                            Catch ex As Exception
                                                Dim ErrText = ""
                                            End Try
                                        End If

                                        ' Close(False) discards unsaved changes. Saving, where a
                                        ' task asked for it, has already happened through
                                        ' SyncCurrentModel inside the task loop.
                                        Doc.Close(False)
                                        ' A one-second pause after each close gives Revit time to
                                        ' finish before the next document is touched. This adds
                                        ' one second per closed document to the shutdown.
                                        Threading.Thread.Sleep(1000)
                                    End If
                                End If

                            Catch ex As Exception
                                Dim ErrText = ""
                                If ex.Message.Contains("referenced object") Then
                                Else
                                    FileRoutines.WriteorCreateLog(RFAutomationLogPath, "[Revit " & uiapp.Application.VersionNumber & ": RELINQUISH ERROR]" & vbTab & ex.Message)
                                End If
                            End Try
                        Next

                        'Close last model worked with (which may not be of every doc above)
                        If Not uiapp.ActiveUIDocument.Document Is Nothing Then
                            ' The active document goes through the same relinquish step and the
                            ' same 'referenced object' filtering as the loop above.
                            If uiapp.ActiveUIDocument.Document.IsWorkshared Then
                                Try
                                    WorksharingUtils.RelinquishOwnership(uiapp.ActiveUIDocument.Document, RelOp, Nothing)
                                Catch ex As Exception
                                    Dim ErrText = ""
                                    If ex.Message.Contains("referenced object") Then
                                    Else
                                        FileRoutines.WriteorCreateLog(RFAutomationLogPath, "[Revit " & uiapp.Application.VersionNumber & ": RELINQUISH ERROR]" & vbTab & ex.Message)
                                    End If
                                End Try
                            End If
                            Try
                                ' A failure closing the active document is ignored, because the
                                ' process is ended further down anyway, through WM_CLOSE or
                                ' through Kill.
                                uiapp.ActiveUIDocument.Document.Close(False)
                            Catch ex As Exception

                            End Try

                        End If

                        ' Final pause after the last document close, before Revit is asked to
                        ' close.
                        Threading.Thread.Sleep(1000)

                        ' WM_CLOSE is posted only when there is a main window to receive it. A
                        ' background instance has none and is ended by Kill in the shutdown block
                        ' instead.
                        If Me.RevitWndHandle.ToString() <> "0" Then
                            ' PostMessage returns at once, so this method continues to the
                            ' shutdown block while the close request waits in Revit's message
                            ' queue.
                            PostMessage(Me.RevitWndHandle, RFAutomation.WM_CLOSE, IntPtr.Zero, IntPtr.Zero)
                        End If
                    Catch ex As Exception
                        Dim ErrMsg = ""
                        ' Errors in the close sequence are logged but do not stop the handler
                        ' removal or the shutdown block that follow.
                        FileRoutines.WriteorCreateLog(RFAutomationLogPath, "[Revit " & uiapp.Application.VersionNumber & ": ERROR CLOSING REVIT]" & vbTab & ex.Message)

                    End Try
                End If

                ' Detaching restores Revit's normal dialog and failure behaviour, which matters in
                ' a session that stays alive because a model was left open.
                RemoveHandler uiapp.DialogBoxShowing, AddressOf AppDialogShowingHandler
                RemoveHandler uiapp.Application.FailuresProcessing, AddressOf Application_FailuresProcessing

            End If
        Catch ex As Exception
            ' Catches anything thrown while reading or running, including exceptions that
            ' RunAllRFAutomationTasks and RunAllTasksForModel do not catch themselves. The Revit
            ' version is recorded so that logs from several installed versions writing to the same
            ' file can be told apart.
            FileRoutines.WriteorCreateLog(RFAutomationLogPath, "[Revit " & uiapp.Application.VersionNumber & ": ERROR RUNNING AUTOMATION]" & vbTab & ex.Message)

        End Try

        'If Revit runs in the background then close it; otherwise show the log and close Revit unless a model is to be left open
        If UseTimer Then
            ' Background instance: the process is terminated here even when a task asked to leave
            ' its model open, since a windowless session has no user to work in it.
            Try
                ' GetCurrentProcess is the Revit process hosting this code, so Kill ends Revit
                ' itself. Anything unsaved in still-open documents is lost.
                Dim p As Process = Process.GetCurrentProcess()
                If Not p Is Nothing Then
                    ' This note is written only when a leave-open request is being overridden, so
                    ' the log explains why the model did not stay open.
                    If SuppressCloseAfterOtherTasksComplete Then
                        FileRoutines.WriteorCreateLog(RFAutomationLogPath, "[Revit " & uiapp.Application.VersionNumber & ": INITIATING REVIT CLOSE SINCE IT WAS INITIATED AS A BACKGROUND PROCESS BY THE TASK SCHEDULER OPTION TO RUN EVEN IF LOGGED OFF]" & vbTab & "")
                    End If
                    p.Kill()
                End If
            Catch ex As Exception
                FileRoutines.WriteorCreateLog(RFAutomationLogPath, "[Revit " & uiapp.Application.VersionNumber & ": ERROR CLOSING REVIT]" & vbTab & ex.Message.ToString)
            End Try
        Else
            ' Interactive instance: the log file is handed to the shell, which opens it with the
            ' program associated with its extension so the user sees the run's results.
            ' UseShellExecute must be True for a document path, rather than an executable, to be
            ' opened this way.
            Dim prs As ProcessStartInfo = New ProcessStartInfo()
            prs.UseShellExecute = True
            prs.FileName = RFAutomationLogPath
            Process.Start(prs)
            ' Unless a model is to be left open, the process is killed right after the log is
            ' opened, even though WM_CLOSE was already posted. Kill does not wait for that queued
            ' close request.
            If SuppressCloseAfterOtherTasksComplete = False Then
                Try
                    Dim p As Process = Process.GetCurrentProcess()
                    If Not p Is Nothing Then
                        p.Kill()
                    End If
                Catch ex As Exception
                End Try
            End If
        End If


        ' When Kill has run, the process is terminating. The result therefore matters only when a
        ' model is left open in an interactive session.
        Return Autodesk.Revit.UI.Result.Succeeded

    End Function


    ''' <summary>
    ''' Groups this version's tasks by model, opens each model once, runs its tasks through
    ''' RunAllTasksForModel and closes the models behind it. Opening a model makes it the active
    ''' document, and each model is closed only after the next one has become active. Returns the
    ''' texts of errors met while opening models.
    ''' </summary>
    Private Function RunAllRFAutomationTasks(ByVal uiapp As Autodesk.Revit.UI.UIApplication, ByVal ListOfAllRFAutomationTasks As List(Of RFAutomationTask)) As System.Collections.Generic.List(Of String)
        Dim RFTaskErrors As New System.Collections.Generic.List(Of String)

        Dim ModelAlreadyWorkedWith As Boolean = False

        'Write the log file
        Dim RFAppDataFolder As String = Nothing
        RFAppDataFolder = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal)
        Dim AppDataLogFolder = RFAppDataFolder & "\BradeRia Files\RFAutomation\Logs\"
        My.Computer.FileSystem.CreateDirectory(AppDataLogFolder)
        ' Same monthly log path as in Execute, rebuilt here because each method computes its own.
        Dim RFAutomationLogPath As String = AppDataLogFolder & Date.Now.Year.ToString & "-" & Date.Now.Month.ToString & "_RFAutomationLog.txt"

        'Get list of unique models
        Dim ListOfRFAutomationModels As New List(Of RFAutomationModel)
        ListOfRFAutomationModels.Clear()
        ' Tasks for other Revit versions are skipped. Several installed Revit versions can
        ' therefore share one task list, with each instance taking only its own rows.
        For Each CurrentRFAutomationTask As RFAutomationTask In ListOfAllRFAutomationTasks
            If CurrentRFAutomationTask.RevitVersion = uiapp.Application.VersionNumber Then
                Dim CurrentRFAutomationModel As RFAutomationModel = GetRFAutomationModelFromTask(CurrentRFAutomationTask)
                Dim ModelAlreadyAdded As Boolean = False
                For Each model As RFAutomationModel In ListOfRFAutomationModels
                    ' Two tasks share a model when central path, model GUID, model name, project
                    ' GUID and version all match. Open settings such as OpenDetached, LeaveOpen
                    ' and workset status come from the first task seen for the model. Example: two
                    ' rows with the same central path but different model names produce two
                    ' models, and that file is opened twice.
                    If model.CentralPath = CurrentRFAutomationModel.CentralPath And model.ModelGUID = CurrentRFAutomationModel.ModelGUID And model.ModelName = CurrentRFAutomationModel.ModelName And model.ProjectGUID = CurrentRFAutomationModel.ProjectGUID And model.RevitVersion = CurrentRFAutomationModel.RevitVersion Then
                        ModelAlreadyAdded = True
                        Exit For
                    End If
                Next
                ' The list keeps first-seen order, so models are processed in the order in which
                ' their first task appears in the file.
                If Not ModelAlreadyAdded Then ListOfRFAutomationModels.Add(CurrentRFAutomationModel)
            End If
        Next


        'For each of the models do all the tasks
        Dim ModelToLeaveOpen As Autodesk.Revit.DB.Document = Nothing
        ' ModelToLeaveOpen, despite its name, holds the previous model that still has to be
        ' closed. It is set to Nothing after closing and is never set for models marked
        ' leave-open.
        For Each CurrentRFAutomationModel As RFAutomationModel In ListOfRFAutomationModels
            'Open the model
            Dim CurrentModel As Autodesk.Revit.DB.Document = Nothing
            ' Fresh OpenOptions for each model, so detach and workset settings from one model
            ' never carry into the next.
            Dim CurrentOpenOp As OpenOptions = New OpenOptions()
            ' Detached models are opened with DetachAndPreserveWorksets: they lose their tie to
            ' the central file but keep their worksets. Nothing done to them can be synchronised
            ' back, and RunAllTasksForModel refuses to sync them.
            If CurrentRFAutomationModel.OpenDetached Then
                CurrentOpenOp.DetachFromCentralOption = DetachFromCentralOption.DetachAndPreserveWorksets
            Else
                CurrentOpenOp.DetachFromCentralOption = DetachFromCentralOption.DoNotDetach
            End If
            ' Worksets default to all open. The '[WorksetsClosed]' and '[WorksetsLastViewed]' tags
            ' in the task's function column, turned into 'None' and 'LastViewed' by
            ' GetRFAutomationModelFromTask, switch this to all closed or to the last viewed set.
            Dim wsc As WorksetConfiguration = New WorksetConfiguration(WorksetConfigurationOption.OpenAllWorksets)
            If CurrentRFAutomationModel.WorksetStatus = "None" Then
                wsc = New WorksetConfiguration(WorksetConfigurationOption.CloseAllWorksets)
            ElseIf CurrentRFAutomationModel.WorksetStatus = "LastViewed" Then
                wsc = New WorksetConfiguration(WorksetConfigurationOption.OpenLastViewed)
            End If
            CurrentOpenOp.SetOpenWorksetsConfiguration(wsc)

            Dim CurrentDocument As Autodesk.Revit.UI.UIDocument = Nothing
            ' A model counts as cloud-hosted only when both GUIDs are present; with either one
            ' empty, the central path is used instead. New Guid throws on malformed text, and this
            ' method does not catch that, so it ends the run through Execute's outer Catch.
            If CurrentRFAutomationModel.ProjectGUID <> "" And CurrentRFAutomationModel.ModelGUID <> "" Then
                Dim ProjectGUID = New System.Guid(CurrentRFAutomationModel.ProjectGUID)
                Dim ModelGUID = New System.Guid(CurrentRFAutomationModel.ModelGUID)
                Dim CloudPath As ModelPath
                ' The region starts as the US region constant and is replaced by the task's region
                ' when the column holds one, so an empty region column means US.
                Dim ThisModelCloudRegion = Autodesk.Revit.DB.ModelPathUtils.CloudRegionUS
                If CurrentRFAutomationModel.ModelGUID <> "" Then
                    ThisModelCloudRegion = CurrentRFAutomationModel.BIM360CloudRegion
                    If ThisModelCloudRegion = "" Then ThisModelCloudRegion = Autodesk.Revit.DB.ModelPathUtils.CloudRegionUS
                End If
                ' ConvertCloudGUIDsToCloudPath combines the region with the project and model
                ' GUIDs into the ModelPath that the open call needs.
                CloudPath = ModelPathUtils.ConvertCloudGUIDsToCloudPath(ThisModelCloudRegion, ProjectGUID, ModelGUID)
                ' DefaultOpenFromCloudCallback supplies Revit's default decision for the choices a
                ' cloud open can raise, so the open goes ahead without a prompt.
                Dim openCallback As IOpenFromCloudCallback = New DefaultOpenFromCloudCallback()
                ' Opening through the UI application activates the model. That is the precondition
                ' for closing the previous model later in this loop.
                CurrentDocument = uiapp.OpenAndActivateDocument(CloudPath, CurrentOpenOp, False, openCallback)
            Else

                ' File-based models must exist on disk. For a central file a fresh local copy is
                ' made first, so the tasks work in a local rather than in the central file itself.
                If IO.File.Exists(CurrentRFAutomationModel.CentralPath) Then
                    Dim CurrentModelPath As ModelPath = Autodesk.Revit.DB.ModelPathUtils.ConvertUserVisiblePathToModelPath(CurrentRFAutomationModel.CentralPath)

                    Try
                        ' BasicFileInfo.Extract reads file information without opening the model.
                        ' That is how central files are told apart from locals and standalone
                        ' files.
                        Dim info As Autodesk.Revit.DB.BasicFileInfo = BasicFileInfo.Extract(CurrentRFAutomationModel.CentralPath)
                        If info.IsCentral = True Then
                            ' GetFileName keeps only the file name, so central files with the same
                            ' name in different folders map to the same local path.
                            Dim CurrentModelNameNoExt = IO.Path.GetFileName(CurrentRFAutomationModel.CentralPath)
                            ' Dropping the last four characters removes the '.rvt' extension.
                            ' Example: central 'Tower.rvt' with Revit user name 'user1' gives the
                            ' local '<Documents>\Tower_user1.rvt'.
                            CurrentModelNameNoExt = CurrentModelNameNoExt.Substring(0, CurrentModelNameNoExt.Length - 4)
                            Dim LocalSuffix = "_" & uiapp.Application.Username & ".rvt"
                            ' The local goes straight into the Documents folder, beside the tool's
                            ' own folder rather than inside it.
                            Dim uvPath As String = RFAppDataFolder & "\" & CurrentModelNameNoExt & LocalSuffix
                            Dim mpLocal As ModelPath = Autodesk.Revit.DB.ModelPathUtils.ConvertUserVisiblePathToModelPath(uvPath)
                            ' A local left by an earlier run is deleted so that CreateNewLocal
                            ' copies the current central state. If the deletion throws, the target
                            ' path is switched to the central path itself.
                            If IO.File.Exists(uvPath) Then
                                Try
                                    IO.File.Delete(uvPath)
                                Catch ex As Exception
                                    mpLocal = CurrentModelPath
                                End Try
                            End If
                            ' CreateNewLocal copies the central model to the local path, and the
                            ' open below uses that local path, so the tasks and any later sync go
                            ' through a normal local copy.
                            Autodesk.Revit.DB.WorksharingUtils.CreateNewLocal(CurrentModelPath, mpLocal)
                            CurrentModelPath = mpLocal
                        End If
                    Catch ex As Exception
                        Dim ErrText = "[Revit " & uiapp.Application.VersionNumber & ": TASK ERROR]" & vbTab & "Unable to create new local of: " & CurrentRFAutomationModel.CentralPath & " ERROR TEXT: " & ex.Message
                        RFTaskErrors.Add(ErrText)
                        FileRoutines.WriteorCreateLog(RFAutomationLogPath, ErrText)
                    End Try

                    ' Non-central files, and central files whose local could not be made, are
                    ' opened from the path as it stands. An exception from the open itself is not
                    ' caught here and ends the run through Execute's outer Catch.
                    CurrentDocument = uiapp.OpenAndActivateDocument(CurrentModelPath, CurrentOpenOp, False)

                Else
                    ' A missing file is logged and recorded as an error. CurrentDocument stays
                    ' Nothing, and RunAllTasksForModel still runs: it logs this model's tasks as
                    ' started and completed and removes them from the list without doing their
                    ' work.
                    Dim ErrText = "[Revit " & uiapp.Application.VersionNumber & ": TASK ERROR]" & vbTab & "Model path not valid: " & CurrentRFAutomationModel.CentralPath
                    RFTaskErrors.Add(ErrText)
                    FileRoutines.WriteorCreateLog(RFAutomationLogPath, ErrText)
                    ModelAlreadyWorkedWith = True
                End If
            End If

            ' CurrentModel stays Nothing when no document was opened, and RunAllTasksForModel
            ' checks for that before any tool work.
            If Not CurrentDocument Is Nothing Then
                CurrentModel = CurrentDocument.Document
            End If


            ModelAlreadyWorkedWith = True
            ' Runs every task for this model, in file order, while it is the active document.
            Call RunAllTasksForModel(uiapp, CurrentModel, CurrentRFAutomationModel, ListOfAllRFAutomationTasks)

            'Close previous model cause the next one is to be open
            If Not ModelToLeaveOpen Is Nothing Then
                ' The model from the previous iteration is closed now, after the current one has
                ' been opened and activated. Revit will not close the active document through the
                ' API. Closing without saving relies on SyncBeforeClose having saved any wanted
                ' changes during the tasks.
                Try
                    ModelToLeaveOpen.Close(False)
                    ' Resetting the variable keeps a model closed here from being closed again in
                    ' the final step after the loop.
                    ModelToLeaveOpen = Nothing
                Catch ex As Exception
                    Dim ErrText = ""
                End Try
            End If

            'Remember this model to close it later unless it is to be left open
            If CurrentRFAutomationModel.LeaveOpen Then
            Else
                ' Leave-open models are never stored here, so nothing later in this method closes
                ' them. Execute's own final close pass is also skipped when such a task targets
                ' this version.
                ModelToLeaveOpen = CurrentModel
            End If

        Next

        'Close the last model
        If Not ModelToLeaveOpen Is Nothing Then
            ' The last model is still active after the loop, so it is relinquished before the
            ' close attempt. An exception from Close is ignored.
            If ModelToLeaveOpen.IsWorkshared Then
                Try
                    Dim RelOp As New RelinquishOptions(True)
                    WorksharingUtils.RelinquishOwnership(ModelToLeaveOpen, RelOp, Nothing)
                Catch ex As Exception
                    Dim ErrText = ""
                    If ex.Message.Contains("referenced object") Then
                    Else
                        FileRoutines.WriteorCreateLog(RFAutomationLogPath, "[Revit " & uiapp.Application.VersionNumber & ": RELINQUISH ERROR]" & vbTab & ex.Message)
                    End If
                End Try
            End If
            Try
                ModelToLeaveOpen.Close(False)
            Catch ex As Exception

            End Try
        End If

        ' Only open errors are collected. Task errors inside RunAllTasksForModel go to the log but
        ' not into this list.
        Return RFTaskErrors

    End Function



    ''' <summary>
    ''' Runs, in file order, every task whose model matches CurrentRFAutomationModel and chooses the
    ''' work by the Tool column. Each task is logged as started and completed and then removed from
    ''' the task file, whether or not its tool did any work. CurrentModel may be Nothing when the
    ''' model failed to open; tool work and syncing are then skipped.
    ''' </summary>
    Private Sub RunAllTasksForModel(ByVal uiapp As Autodesk.Revit.UI.UIApplication, ByVal CurrentModel As Autodesk.Revit.DB.Document, ByVal CurrentRFAutomationModel As RFAutomationModel, ByVal ListOfAllRFAutomationTasks As List(Of RFAutomationTask))
        'Write the log file
        Dim RFAppDataFolder As String = Nothing
        RFAppDataFolder = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal)
        Dim AppDataLogFolder = RFAppDataFolder & "\BradeRia Files\RFAutomation\Logs\"
        My.Computer.FileSystem.CreateDirectory(AppDataLogFolder)
        Dim RFAutomationLogPath As String = AppDataLogFolder & Date.Now.Year.ToString & "-" & Date.Now.Month.ToString & "_RFAutomationLog.txt"

        'Loop through all tasks for the selected model to run them
        For Each CurrentRFAutomationTask As RFAutomationTask In ListOfAllRFAutomationTasks

            ' The match uses the same five identity fields as the grouping in
            ' RunAllRFAutomationTasks, so the tasks that were grouped into this model are the ones
            ' that run here.
            Dim RFModelFromTask As RFAutomationModel = GetRFAutomationModelFromTask(CurrentRFAutomationTask)
            If RFModelFromTask.CentralPath = CurrentRFAutomationModel.CentralPath And RFModelFromTask.ModelGUID = CurrentRFAutomationModel.ModelGUID And RFModelFromTask.ModelName = CurrentRFAutomationModel.ModelName And RFModelFromTask.ProjectGUID = CurrentRFAutomationModel.ProjectGUID And RFModelFromTask.RevitVersion = CurrentRFAutomationModel.RevitVersion Then

                Dim SyncBeforeClose As String
                ' Booleans are written back as '1' or '0', so the rebuilt row uses one spelling
                ' whether the file said '1' or 'True'.
                If CurrentRFAutomationTask.SyncBeforeClose Then SyncBeforeClose = "1" Else SyncBeforeClose = "0"
                Dim LeaveOpen As String
                If CurrentRFAutomationTask.LeaveOpen Then LeaveOpen = "1" Else LeaveOpen = "0"
                Dim OpenDetached As String
                If CurrentRFAutomationTask.OpenDetached Then OpenDetached = "1" Else OpenDetached = "0"

                ' Rebuilds the task's row in file column order with tabs, followed by two empty
                ' trailing columns, for sixteen fields in all. The row is both the log record and
                ' the text passed to RemoveLineFromRFAutomationFile to drop this task from the
                ' list once it has run.
                Dim CurrentFileRow As String = CurrentRFAutomationTask.ModelName & vbTab & CurrentRFAutomationTask.CentralPath & vbTab & CurrentRFAutomationTask.RevitVersion & vbTab & CurrentRFAutomationTask.ProjectGUID & vbTab & CurrentRFAutomationTask.ModelGUID & vbTab & CurrentRFAutomationTask.Tool & vbTab & CurrentRFAutomationTask.RFFunction & vbTab & CurrentRFAutomationTask.FunctionParameters & vbTab & CurrentRFAutomationTask.CSFilePath & vbTab & CurrentRFAutomationTask.Creator & vbTab & OpenDetached & vbTab & CurrentRFAutomationTask.BIM360CloudRegion & vbTab & SyncBeforeClose & vbTab & LeaveOpen & vbTab & "" & vbTab & ""
                ' STARTING TASK is logged before any check, so tasks for a model that failed to
                ' open still show up in the log.
                FileRoutines.WriteorCreateLog(RFAutomationLogPath, "[Revit " & uiapp.Application.VersionNumber & ": STARTING TASK]" & vbTab & CurrentFileRow)


                ' Tool work and syncing need an open model. Without one, the task goes straight to
                ' the completion logging below.
                If Not CurrentModel Is Nothing Then
                    ' Tool names are matched as exact strings. A task whose tool matches none of
                    ' the branches does nothing, but it is still logged as completed and removed.
                    If CurrentRFAutomationTask.Tool = "RVT/NWC Export" Then
                        Dim CurrentExportType = ""
                        Dim CurrentLinks = ""
                        Dim CurrentExportRVT = ""
                        Dim CurrentRemoveCADLinks = ""
                        Dim CurrentCreateLocalsSubfolder = ""
                        Dim CurrentRVTSubfolder = ""
                        Dim CurrentExportNWC = ""
                        Dim CurrentNWCCoordinates = ""
                        Dim CurrentNWCExportRange = ""
                        Dim CurrentSplitLevels = ""
                        Dim CurrentNWCViewName = ""
                        Dim CurrentIncludeLinks = ""
                        Dim CurrentExportLocation = ""
                        ' FunctionParameters is one comma-separated line. TextFieldParser honours
                        ' quoted fields, so a value that itself holds commas, such as a link list,
                        ' can be quoted. Example: 1,"A.rvt,B.rvt",1 yields A.rvt,B.rvt as the
                        ' second field.
                        Using FunctionParamsReader2 As New FileIO.TextFieldParser(New StringReader(CurrentRFAutomationTask.FunctionParameters))

                            With FunctionParamsReader2

                                ' Read and close stream.
                                .Delimiters = New String() {","}
                                .HasFieldsEnclosedInQuotes = True

                                Dim s As String() = .ReadFields()
                                ' At least thirteen fields are required; with fewer, the export is
                                ' skipped silently and the task still counts as completed.
                                ' ReadFields returns Nothing when there is no input, so an empty
                                ' parameters string makes s.Length throw and ends the run through
                                ' Execute's outer Catch.
                                If s.Length > 12 Then
                                    CurrentExportType = s(0)
                                    CurrentLinks = s(1)
                                    CurrentExportRVT = s(2)
                                    CurrentRemoveCADLinks = s(3)
                                    CurrentCreateLocalsSubfolder = s(4)
                                    CurrentRVTSubfolder = s(5)
                                    CurrentExportNWC = s(6)
                                    CurrentNWCCoordinates = s(7)
                                    CurrentNWCExportRange = s(8)
                                    CurrentSplitLevels = s(9)
                                    CurrentNWCViewName = s(10)
                                    CurrentIncludeLinks = s(11)
                                    CurrentExportLocation = s(12)

                                    ' The export form is never shown here. Its controls are set
                                    ' from the parameter fields, and RunExportTask is then called
                                    ' on the same instance.
                                    Dim RFExportForm As New ExportForm(uiapp, "RFProjects")

                                    ' Field 0: '0' clears the current-model option, and any other
                                    ' value, including empty, sets it. Several fields below
                                    ' default the other way and treat only '1' as on, so parameter
                                    ' strings should use exactly '0' and '1'.
                                    If CurrentExportType = "0" Then
                                        RFExportForm.CurrentModelCheckBox.Checked = False
                                    Else
                                        RFExportForm.CurrentModelCheckBox.Checked = True
                                    End If

                                    ' All link entries are unchecked first, so only links named in
                                    ' field 1 end up checked. The field is split on commas, and
                                    ' '[ALL]' anywhere in it checks every link. Example:
                                    ' 'A.rvt,B.rvt' checks those two entries, and only if the list
                                    ' shows exactly those texts.
                                    For i As Integer = 0 To RFExportForm.LinksCheckedListBox.Items.Count - 1
                                        RFExportForm.LinksCheckedListBox.SetItemChecked(i, False)
                                    Next
                                    Dim CurrentLinksCheckedList As New List(Of Integer)
                                    Dim LinksToCheck As String() = CurrentLinks.Split(",")
                                    For Each strLink As String In RFExportForm.LinksCheckedListBox.Items
                                        For Each CompareLinkName As String In LinksToCheck
                                            If strLink = CompareLinkName Or CompareLinkName = "[ALL]" Then
                                                CurrentLinksCheckedList.Add(RFExportForm.LinksCheckedListBox.Items.IndexOf(strLink))
                                                Exit For
                                            End If
                                        Next
                                    Next
                                    For Each curLinkIndex As Integer In CurrentLinksCheckedList
                                        RFExportForm.LinksCheckedListBox.SetItemChecked(curLinkIndex, True)
                                    Next

                                    ' Field 2 turns RVT export off only on '0'. Fields 3, 4 and 6
                                    ' turn their options (remove CAD links, links subfolder, NWC
                                    ' export) on only on '1'.
                                    If CurrentExportRVT = "0" Then
                                        RFExportForm.ExportRVTCheckBox.Checked = False
                                    Else
                                        RFExportForm.ExportRVTCheckBox.Checked = True
                                    End If
                                    If CurrentRemoveCADLinks = "1" Then
                                        RFExportForm.RemoveCADLinksCheckBox.Checked = True
                                    Else
                                        RFExportForm.RemoveCADLinksCheckBox.Checked = False
                                    End If
                                    If CurrentCreateLocalsSubfolder = "1" Then
                                        RFExportForm.CreateLinksSubfolderCheckBox.Checked = True
                                    Else
                                        RFExportForm.CreateLinksSubfolderCheckBox.Checked = False
                                    End If
                                    ' An empty subfolder field leaves the form's existing
                                    ' subfolder text in place instead of clearing it.
                                    If CurrentRVTSubfolder <> "" Then
                                        RFExportForm.LinkSubfolderTextBox.Text = CurrentRVTSubfolder
                                    End If
                                    If CurrentExportNWC = "1" Then
                                        RFExportForm.ExportNWCCheckBox.Checked = True
                                    Else
                                        RFExportForm.ExportNWCCheckBox.Checked = False
                                    End If
                                    ' Both buttons of each radio pair are set explicitly so the
                                    ' pair ends in a consistent state. Field 7 set to '0' selects
                                    ' internal coordinates and anything else shared coordinates;
                                    ' field 8 set to '0' selects the chosen views and anything
                                    ' else the whole project.
                                    If CurrentNWCCoordinates = "0" Then
                                        RFExportForm.RadioButtonSharedCoordinates.Checked = False
                                        RFExportForm.RadioButtonInternalCoordinates.Checked = True
                                    Else
                                        RFExportForm.RadioButtonSharedCoordinates.Checked = True
                                        RFExportForm.RadioButtonInternalCoordinates.Checked = False
                                    End If
                                    If CurrentNWCExportRange = "0" Then
                                        RFExportForm.WholeProjectRadioButton.Checked = False
                                        RFExportForm.SelectedViewsRadioButton.Checked = True
                                    Else
                                        RFExportForm.WholeProjectRadioButton.Checked = True
                                        RFExportForm.SelectedViewsRadioButton.Checked = False
                                    End If
                                    If CurrentSplitLevels = "1" Then
                                        RFExportForm.AutoSplitLevelsCheckBox.Checked = True
                                    Else
                                        RFExportForm.AutoSplitLevelsCheckBox.Checked = False
                                    End If

                                    ' View selection works like the link list but without an
                                    ' '[ALL]' keyword. Field 10 is split on commas, each exact
                                    ' match is checked, and names not in the list are ignored.
                                    For i As Integer = 0 To RFExportForm.ViewNamesCheckedListBox.Items.Count - 1
                                        RFExportForm.ViewNamesCheckedListBox.SetItemChecked(i, False)
                                    Next
                                    Dim CurrentViewNamesCheckedList As New List(Of Integer)
                                    Dim ViewNamesToCheck As String() = CurrentNWCViewName.Split(",")
                                    For Each strView As String In RFExportForm.ViewNamesCheckedListBox.Items
                                        For Each CompareViewName As String In ViewNamesToCheck
                                            If strView = CompareViewName Then
                                                CurrentViewNamesCheckedList.Add(RFExportForm.ViewNamesCheckedListBox.Items.IndexOf(strView))
                                                Exit For
                                            End If
                                        Next
                                    Next
                                    For Each curViewIndex As Integer In CurrentViewNamesCheckedList
                                        RFExportForm.ViewNamesCheckedListBox.SetItemChecked(curViewIndex, True)
                                    Next

                                    If CurrentIncludeLinks = "1" Then
                                        RFExportForm.IncludeNWCLinksCheckBox.Checked = True
                                    Else
                                        RFExportForm.IncludeNWCLinksCheckBox.Checked = False
                                    End If
                                    ' Adding the location as an entry before setting Text lets it
                                    ' be selected even when the combo box accepts only listed
                                    ' entries. An empty field keeps the form's own location.
                                    If CurrentExportLocation <> "" Then
                                        RFExportForm.SaveLocationComboBox.Items.Add(CurrentExportLocation)
                                        RFExportForm.SaveLocationComboBox.Text = CurrentExportLocation
                                    End If

                                    ' RunExportTask reports failure through its returned text
                                    ' rather than by throwing. A non-empty text is written to the
                                    ' log as a task error.
                                    Dim RFExportError = RFExportForm.RunExportTask()
                                    If RFExportError <> "" Then
                                        Dim haserror = ""
                                        FileRoutines.WriteorCreateLog(RFAutomationLogPath, "[Revit " & uiapp.Application.VersionNumber & ": TASK ERROR]" & vbTab & RFExportError)
                                    End If
                                End If
                            End With
                        End Using
                    ElseIf CurrentRFAutomationTask.Tool = "Open Project Folder" Then
                        ' Works on the active document, which at this point is the model just
                        ' opened by RunAllRFAutomationTasks.
                        Dim ThisDoc = uiapp.ActiveUIDocument.Document
                        Dim centralFolderPath As String
                        Dim GeneralToolSet As New GeneralTools
                        ' GeneralTools supplies the folder for the model. Explorer gets the path
                        ' in quotes so that a path with spaces arrives as one argument, and Shell
                        ' returns without waiting, so the task completes at once.
                        centralFolderPath = GeneralToolSet.GetOrSetCentralSharedFilesFolderPath(ThisDoc)
                        Shell("C:\WINDOWS\explorer.exe """ & centralFolderPath & """", AppWinStyle.NormalFocus)

                    ElseIf CurrentRFAutomationTask.Tool = "Run C# Code" Then

                        ' A missing script file is logged, and the task still counts as completed.
                        If Not IO.File.Exists(CurrentRFAutomationTask.CSFilePath) Then
                            FileRoutines.WriteorCreateLog(RFAutomationLogPath, "[Revit " & uiapp.Application.VersionNumber & ": C# File Missing]" & vbTab & CurrentRFAutomationTask.CSFilePath & " does not exist.")
                        Else
                            Dim FunctionParams As New List(Of String)
                            ' The compiler and its parameters are held in Object variables, so
                            ' their members are bound late at run time. CompilerVersion 'v4.0'
                            ' selects the .NET 4 C# compiler.
                            Dim Options As Object = New Microsoft.CSharp.CSharpCodeProvider(New Dictionary(Of String, String) From {{"CompilerVersion", "v4.0"}})
                            ' GenerateInMemory keeps the compiled assembly in memory instead of
                            ' writing a file to disk, and GenerateExecutable False builds a
                            ' library rather than a program.
                            Dim compilerParams As Object = New System.CodeDom.Compiler.CompilerParameters() With {.GenerateExecutable = False, .GenerateInMemory = True}
                            Dim ThisAssembly = System.Reflection.Assembly.GetExecutingAssembly()
                            ' The script is compiled against this code's own assembly and every
                            ' assembly it references, including the Revit API assemblies it
                            ' imports. Script code can therefore use the same types as this code.
                            compilerParams.ReferencedAssemblies.Add(ThisAssembly.Location)
                            For Each AssmName As System.Reflection.AssemblyName In ThisAssembly.GetReferencedAssemblies()
                                ' Assembly.Load resolves each referenced assembly by name so that
                                ' its location on disk can be handed to the compiler.
                                compilerParams.ReferencedAssemblies.Add(System.Reflection.Assembly.Load(AssmName).Location)
                            Next

                            ' The whole script file is compiled as one source unit each time the
                            ' task runs; nothing is kept between tasks.
                            Dim CompileResults = Options.CompileAssemblyFromSource(compilerParams, IO.File.ReadAllText(CurrentRFAutomationTask.CSFilePath))
                            'compile errors?
                            If CompileResults.Errors.Count = 0 Then
                                Dim MyType As Object
                                Try
                                    ' CreateInstance with a bare name finds only a public class
                                    ' named exactly BradeRiaAutomation outside any namespace. A
                                    ' script that puts the class in a namespace gets Nothing and
                                    ' the "missing" message.
                                    MyType = CompileResults.CompiledAssembly.CreateInstance("BradeRiaAutomation")
                                    If MyType Is Nothing Then
                                        FileRoutines.WriteorCreateLog(RFAutomationLogPath, "[Revit " & CurrentModel.Application.VersionNumber & ": ERROR IN C# CODE]" & vbTab & "Class name 'BradeRiaAutomation' is missing which is required for the tool to function.")
                                    Else
                                        ' The script's Execute method is looked up by name on the
                                        ' created object and called with two arguments, the string
                                        ' 'Built' and the UIApplication. The script's Execute must
                                        ' therefore accept exactly those two parameters in that
                                        ' order.
                                        Dim MethodParams() As Object = {"Built", uiapp}
                                        ' Exceptions thrown inside the script arrive wrapped by
                                        ' reflection, so the message logged below is the wrapper's
                                        ' and not the script's own.
                                        MyType.GetType.GetMethod("Execute").Invoke(MyType, MethodParams)
                                    End If
                                Catch ex As Exception
                                    ' Any failure creating or running the script object is logged
                                    ' with the ERROR IN C# CODE tag. The task then goes on to sync
                                    ' and completion logging like any other.
                                    FileRoutines.WriteorCreateLog(RFAutomationLogPath, "[Revit " & CurrentModel.Application.VersionNumber & ": ERROR IN C# CODE]" & vbTab & ex.Message)
                                End Try
                            Else
                                ' The compiler's Errors collection also holds warnings, so a
                                ' script that compiles with only warnings still takes this branch
                                ' and is not run. Each entry is logged on its own line.
                                For Each CompileError In CompileResults.Errors
                                    FileRoutines.WriteorCreateLog(RFAutomationLogPath, "[Revit " & CurrentModel.Application.VersionNumber & ": COMPILE ERROR IN C# CODE]" & vbTab & CompileError.ToString)
                                Next
                            End If

                        End If

                    ElseIf CurrentRFAutomationTask.Tool = "Open" Then
                        'Nothing more to do here.  Will sync before close if checked on ThisRFTask.SyncBeforeClose
                    ElseIf CurrentRFAutomationTask.Tool = "Print Sheets" Then
                        ' The print settings start from defaults, but they are used only when the
                        ' parameter string has at least twenty-four fields. With fewer fields the
                        ' whole print step is skipped and the task still counts as completed.
                        Dim CurrentSheetsExportOption = "AllSheets"
                        Dim CurrentSheetsToPrint = ""
                        Dim CurrentIncludeLinks = "0"
                        Dim CurrentNewSubfolder = "0"
                        Dim CurrentGroupOrCombine = "AllSheetsCombined"
                        Dim CurrentGroupingNumber = "0"
                        Dim CurrentFilePath = ""
                        Dim CurrentNamingOption = "UseSheetSize"
                        Dim CurrentZoom = "Zoom"
                        Dim CurrentZoomPercentage = "100"
                        Dim CurrentCenterOrCorner = "Center"
                        Dim CurrentAllLayers = "Auto"
                        Dim CurrentRasterQuality = ""
                        Dim CurrentColorDepth = ""
                        Dim CurrentViewOption = "Vector"
                        Dim CurrentLinksInBlue = "1"
                        Dim CurrentHideRefPlanes = "1"
                        Dim CurrentHideUnrefViewTags = "1"
                        Dim CurrentMaskCoincidentLines = "0"
                        Dim CurrentHideScopeBoxes = "1"
                        Dim CurrentHideCropBoundaries = "1"
                        Dim CurrentReplaceHalftone = "0"
                        Dim CurrentCompositionOption = "DPI600"
                        Dim CurrentFileType = "0"
                        Dim CurrentHLRandFloorAndLinework = "0"

                        Using FunctionParamsReader As New FileIO.TextFieldParser(New StringReader(CurrentRFAutomationTask.FunctionParameters))
                            With FunctionParamsReader

                                ' Read and close stream.
                                .Delimiters = New String() {","}
                                .HasFieldsEnclosedInQuotes = True

                                Dim s As String() = .ReadFields()
                                ' Fields 0 to 23 are required and field 24, the dated-subfolder
                                ' flag, is optional. A twenty-four-field string therefore works
                                ' and keeps the default of no subfolder.
                                If s.Length > 23 Then
                                    CurrentSheetsExportOption = s(0)
                                    CurrentSheetsToPrint = s(1)
                                    CurrentIncludeLinks = s(2)
                                    CurrentGroupOrCombine = s(3)
                                    CurrentGroupingNumber = s(4)
                                    CurrentFilePath = s(5)
                                    CurrentNamingOption = s(6)
                                    CurrentZoom = s(7)
                                    CurrentZoomPercentage = s(8)
                                    CurrentCenterOrCorner = s(9)
                                    CurrentAllLayers = s(10)
                                    CurrentRasterQuality = s(11)
                                    CurrentColorDepth = s(12)
                                    CurrentViewOption = s(13)
                                    CurrentLinksInBlue = s(14)
                                    CurrentHideRefPlanes = s(15)
                                    CurrentHideUnrefViewTags = s(16)
                                    CurrentMaskCoincidentLines = s(17)
                                    CurrentHideScopeBoxes = s(18)
                                    CurrentHideCropBoundaries = s(19)
                                    CurrentReplaceHalftone = s(20)
                                    CurrentCompositionOption = s(21)
                                    CurrentFileType = s(22)
                                    CurrentHLRandFloorAndLinework = s(23)
                                    If s.Length > 24 Then
                                        CurrentNewSubfolder = s(24)
                                    End If

                                    'Do the tool and create pdfs
                                    Try
                                        'Create the path folder if it doesn't exist
                                        Dim CurrentPath As String
                                        ' Field 5 is a full output file path. Its directory
                                        ' becomes the export folder and its file name, without
                                        ' '.pdf', becomes the base PDF name. Example:
                                        ' 'C:\Out\Set.pdf' gives folder 'C:\Out\' and base name
                                        ' 'Set'.
                                        Dim finfo As New IO.FileInfo(CurrentFilePath)
                                        Dim dinfo As IO.DirectoryInfo = finfo.Directory
                                        ' FileInfo does not require the file to exist, and
                                        ' Directory is the parent folder of the given path. A
                                        ' relative path resolves against the process's current
                                        ' directory.
                                        CurrentPath = dinfo.FullName
                                        If CurrentPath <> "" Then
                                            My.Computer.FileSystem.CreateDirectory(CurrentPath)
                                            ' The trailing backslash is needed because later code
                                            ' builds full paths by plain concatenation of folder,
                                            ' name and '.pdf'.
                                            If Right(CurrentPath, 1) <> "\" Then
                                                CurrentPath = CurrentPath & "\"
                                            End If
                                            If CurrentNewSubfolder = "1" Then
                                                ' With the subfolder flag set, output goes into a
                                                ' subfolder named year-month-day with zero-padded
                                                ' month and day, so the seventh day of the third
                                                ' month ends in '-03-07' and the folders sort by
                                                ' date. Unlike the log file name, the month here is
                                                ' padded.
                                                CurrentPath = CurrentPath & Date.Now.Year.ToString & "-" & Date.Now.Month.ToString("D2") & "-" & Date.Now.Day.ToString("D2") & "\"
                                                My.Computer.FileSystem.CreateDirectory(CurrentPath)
                                            End If
                                        End If

                                        Dim CurrentPDFOptions As New PDFExportOptions
                                        ' StopOnError False lets the export go on past a sheet
                                        ' that fails instead of ending the whole PDF.
                                        CurrentPDFOptions.StopOnError = False
                                        ' Only the exact text 'Raster' forces raster output.
                                        ' Anything else, including an empty field, exports as
                                        ' vector.
                                        If CurrentViewOption = "Raster" Then
                                            CurrentPDFOptions.AlwaysUseRaster = True
                                        Else
                                            CurrentPDFOptions.AlwaysUseRaster = False
                                        End If
                                        ' 'Color' and 'Grayscale' map to their modes. Any other
                                        ' text, including empty, gives black lines.
                                        If CurrentColorDepth = "Color" Then
                                            CurrentPDFOptions.ColorDepth = ColorDepthType.Color
                                        ElseIf CurrentColorDepth = "Grayscale" Then
                                            CurrentPDFOptions.ColorDepth = ColorDepthType.GrayScale
                                        Else
                                            CurrentPDFOptions.ColorDepth = ColorDepthType.BlackLine
                                        End If
                                        CurrentPDFOptions.ExportQuality = PDFExportQualityType.DPI600
                                        CurrentPDFOptions.FileName = finfo.Name
                                        ' The '.pdf' ending is removed, ignoring case, because the
                                        ' name is used without its extension: the per-sheet and
                                        ' group names below are built from it, and the log lines
                                        ' append '.pdf' themselves.
                                        If CurrentPDFOptions.FileName.ToLower.EndsWith(".pdf") Then CurrentPDFOptions.FileName = CurrentPDFOptions.FileName.Substring(0, CurrentPDFOptions.FileName.Length - 4)

                                        ' Crop boundaries, reference planes, scope boxes and
                                        ' unreferenced view tags are shown only when their field
                                        ' is exactly '0', so an empty field hides them. Mask
                                        ' coincident lines and halftone replacement are on only
                                        ' for '1'.
                                        If CurrentHideCropBoundaries = "0" Then
                                            CurrentPDFOptions.HideCropBoundaries = False
                                        Else
                                            CurrentPDFOptions.HideCropBoundaries = True
                                        End If
                                        If CurrentHideRefPlanes = "0" Then
                                            CurrentPDFOptions.HideReferencePlane = False
                                        Else
                                            CurrentPDFOptions.HideReferencePlane = True
                                        End If
                                        If CurrentHideScopeBoxes = "0" Then
                                            CurrentPDFOptions.HideScopeBoxes = False
                                        Else
                                            CurrentPDFOptions.HideScopeBoxes = True
                                        End If
                                        If CurrentHideUnrefViewTags = "0" Then
                                            CurrentPDFOptions.HideUnreferencedViewTags = False
                                        Else
                                            CurrentPDFOptions.HideUnreferencedViewTags = True
                                        End If
                                        If CurrentMaskCoincidentLines = "1" Then
                                            CurrentPDFOptions.MaskCoincidentLines = True
                                        Else
                                            CurrentPDFOptions.MaskCoincidentLines = False
                                        End If
                                        ' Placement is fixed for every sheet: no origin offset,
                                        ' default paper format, automatic orientation and centred
                                        ' on the page.
                                        CurrentPDFOptions.OriginOffsetX = 0
                                        CurrentPDFOptions.OriginOffsetY = 0
                                        CurrentPDFOptions.PaperFormat = ExportPaperFormat.Default
                                        CurrentPDFOptions.PaperOrientation = PageOrientationType.Auto
                                        CurrentPDFOptions.PaperPlacement = PaperPlacementType.Center

                                        ' 'Low', 'Medium' and 'Presentation' map directly.
                                        ' Anything else, including an empty field, means High.
                                        If CurrentRasterQuality = "Low" Then
                                            CurrentPDFOptions.RasterQuality = RasterQualityType.Low
                                        ElseIf CurrentRasterQuality = "Medium" Then
                                            CurrentPDFOptions.RasterQuality = RasterQualityType.Medium
                                        ElseIf CurrentRasterQuality = "Presentation" Then
                                            CurrentPDFOptions.RasterQuality = RasterQualityType.Presentation
                                        Else
                                            CurrentPDFOptions.RasterQuality = RasterQualityType.High
                                        End If

                                        If CurrentReplaceHalftone = "1" Then
                                            CurrentPDFOptions.ReplaceHalftoneWithThinLines = True
                                        Else
                                            CurrentPDFOptions.ReplaceHalftoneWithThinLines = False
                                        End If
                                        ' Links in blue default to on; only '0' turns them off.
                                        If CurrentLinksInBlue = "0" Then
                                            CurrentPDFOptions.ViewLinksInBlue = False
                                        Else
                                            CurrentPDFOptions.ViewLinksInBlue = True
                                        End If
                                        CurrentPDFOptions.ZoomPercentage = 100
                                        CurrentPDFOptions.ZoomType = ZoomType.Zoom
                                        CurrentGroupOrCombine = s(3)
                                        CurrentGroupingNumber = s(4)
                                        ' With Combine on, each Export call produces one PDF from
                                        ' all the sheets passed to it. Per-sheet files therefore
                                        ' come from exporting one sheet at a time, and grouped
                                        ' files from exporting one group at a time.
                                        CurrentPDFOptions.Combine = True

                                        'Get list of Sheet ID's to be printed and set print options
                                        Dim AllTheSheetIDs As New List(Of ElementId)
                                        ' Collects every ViewSheet in the model; the False
                                        ' argument keeps the class filter non-inverted. The sheets
                                        ' are then sorted by sheet number as text. Example: 'A-10'
                                        ' sorts before 'A-2' because the comparison goes character
                                        ' by character, not by number.
                                        Dim collectorSheets As ICollection(Of Autodesk.Revit.DB.Element) = New FilteredElementCollector(CurrentModel).WherePasses(New ElementClassFilter(GetType(ViewSheet), False)).ToElements()
                                        Dim SheetList As New List(Of ViewSheet)
                                        For Each tmp In collectorSheets
                                            Dim tmpVS As ViewSheet = TryCast(tmp, ViewSheet)
                                            ' TryCast cannot return Nothing here because the class
                                            ' filter admits only ViewSheet elements. Sheets that
                                            ' Revit reports as not printable are left out of every
                                            ' selection below.
                                            If tmpVS.CanBePrinted Then SheetList.Add(tmpVS)
                                        Next
                                        SheetList = SheetList.OrderBy(Function(c) c.SheetNumber).ToList
                                        ' 'SheetsThatStartWith' keeps sheets whose number starts
                                        ' with any comma-separated prefix, each trimmed of spaces,
                                        ' and an empty list prints every sheet. Example: 'A, S1'
                                        ' keeps 'A-101' and 'S101' but not 'M101'. A trailing
                                        ' comma adds an empty prefix, which every sheet number
                                        ' starts with.
                                        If CurrentSheetsExportOption = "SheetsThatStartWith" Then
                                            Dim SheetIDsToStartWith = CurrentSheetsToPrint.Split(",")
                                            For Each CurrentSheet As Element In SheetList
                                                If CurrentSheetsToPrint <> "" Then
                                                    Dim CurrentViewSheet = TryCast(CurrentSheet, ViewSheet)
                                                    For Each ShortSheetID In SheetIDsToStartWith
                                                        If CurrentViewSheet.SheetNumber.StartsWith(ShortSheetID.Trim) Then
                                                            AllTheSheetIDs.Add(CurrentSheet.Id)
                                                            Exit For
                                                        End If
                                                    Next
                                                Else
                                                    AllTheSheetIDs.Add(CurrentSheet.Id)
                                                End If
                                            Next
                                        ElseIf CurrentSheetsExportOption = "PrintSetNamed" Then
                                            ' 'PrintSetNamed' looks for a saved sheet set with
                                            ' exactly the given name and prints its views in the
                                            ' set's own order, dropping any that are not sheets.
                                            ' When no set has that name, the failure is logged and
                                            ' every printable sheet is printed instead.
                                            Dim CollectorSheetSets As New FilteredElementCollector(CurrentModel)
                                            Dim SheetSetList = CollectorSheetSets.OfClass(GetType(ViewSheetSet)).Cast(Of ViewSheetSet)().ToList()
                                            Dim CurrentSheetSet As ViewSheetSet = Nothing
                                            For Each SheetSet In SheetSetList
                                                If SheetSet.Name = CurrentSheetsToPrint Then
                                                    CurrentSheetSet = SheetSet
                                                    Exit For
                                                End If
                                            Next
                                            If Not CurrentSheetSet Is Nothing Then
                                                For Each v In CurrentSheetSet.OrderedViewList
                                                    Dim vs As ViewSheet = TryCast(v, ViewSheet)

                                                    'Skip if not a viewSheet
                                                    If Not vs Is Nothing Then
                                                        AllTheSheetIDs.Add(vs.Id)
                                                    End If
                                                Next
                                            Else
                                                FileRoutines.WriteorCreateLog(RFAutomationLogPath, "[Revit " & uiapp.Application.VersionNumber & ": TASK ERROR: UNABLE TO FIND SHEET SET NAMED: " & CurrentSheetsToPrint & ", SO PRINTING ALL SHEETS IN MODEL]")
                                                For Each cSheet In SheetList
                                                    AllTheSheetIDs.Add(cSheet.Id)

                                                Next

                                            End If
                                        Else
                                            For Each CurrentSheet As Element In SheetList
                                                AllTheSheetIDs.Add(CurrentSheet.Id)
                                            Next
                                        End If

                                        'print the sheets
                                        If CurrentGroupOrCombine = "IndividualSheets" Then
                                            ' Per-sheet naming modes: IndividualSheets gives
                                            ' '<number> - <base>', IndividualSheetsReverseName
                                            ' gives '<base> - <number>', IndividualSheetsNumOnly
                                            ' gives '<number>' and IndividualSheetsNumAndName
                                            ' gives '<number> - <sheet name>'. Example: sheet A101
                                            ' with base 'Set' gives 'A101 - Set.pdf' in this first
                                            ' mode.
                                            Dim PrintOrigFileName = CurrentPDFOptions.FileName
                                            ' Each sheet is exported alone by passing a
                                            ' one-element list, which with Combine on yields
                                            ' exactly one file per sheet.
                                            For Each CurrentSheet As ElementId In AllTheSheetIDs
                                                Dim ThisElementIDList As New List(Of ElementId)
                                                ThisElementIDList.Add(CurrentSheet)
                                                ' GetElement returns Nothing for an id that no
                                                ' longer resolves, and such ids are skipped without
                                                ' a log entry.
                                                Dim sht As Element = CurrentModel.GetElement(CurrentSheet)
                                                If Not sht Is Nothing Then
                                                    Dim vs As ViewSheet = TryCast(sht, ViewSheet)
                                                    'Skip if not a viewSheet
                                                    If Not vs Is Nothing Then
                                                        'Print the PDF
                                                        CurrentPDFOptions.FileName = vs.SheetNumber & " - " & PrintOrigFileName
                                                        CurrentModel.Export(CurrentPath, ThisElementIDList, CurrentPDFOptions)
                                                        ' The logged path is built from folder, name and
                                                        ' '.pdf', not read back from the exported file.
                                                        FileRoutines.WriteorCreateLog(RFAutomationLogPath, "[Revit " & uiapp.Application.VersionNumber & ": FINISHED PRINTING PDF TO FILE: " & CurrentPath & CurrentPDFOptions.FileName & ".pdf]")
                                                    End If
                                                End If
                                            Next
                                        ElseIf CurrentGroupOrCombine = "IndividualSheetsReverseName" Then
                                            ' Same loop with the order reversed, e.g. 'Set -
                                            ' A101.pdf', so every file begins with the shared base
                                            ' name.
                                            Dim PrintOrigFileName = CurrentPDFOptions.FileName
                                            For Each CurrentSheet As ElementId In AllTheSheetIDs
                                                Dim ThisElementIDList As New List(Of ElementId)
                                                ThisElementIDList.Add(CurrentSheet)
                                                Dim sht As Element = CurrentModel.GetElement(CurrentSheet)
                                                If Not sht Is Nothing Then
                                                    Dim vs As ViewSheet = TryCast(sht, ViewSheet)
                                                    'Skip if not a viewSheet
                                                    If Not vs Is Nothing Then
                                                        'Print the PDF
                                                        CurrentPDFOptions.FileName = PrintOrigFileName & " - " & vs.SheetNumber
                                                        CurrentModel.Export(CurrentPath, ThisElementIDList, CurrentPDFOptions)
                                                        FileRoutines.WriteorCreateLog(RFAutomationLogPath, "[Revit " & uiapp.Application.VersionNumber & ": FINISHED PRINTING PDF TO FILE: " & CurrentPath & CurrentPDFOptions.FileName & ".pdf]")
                                                    End If
                                                End If
                                            Next
                                        ElseIf CurrentGroupOrCombine = "IndividualSheetsNumOnly" Then
                                            ' The base name from field 5 is not used in this mode;
                                            ' only the folder part of that path matters.
                                            For Each CurrentSheet As ElementId In AllTheSheetIDs
                                                Dim ThisElementIDList As New List(Of ElementId)
                                                ThisElementIDList.Add(CurrentSheet)
                                                Dim sht As Element = CurrentModel.GetElement(CurrentSheet)
                                                If Not sht Is Nothing Then
                                                    Dim vs As ViewSheet = TryCast(sht, ViewSheet)
                                                    'Skip if not a viewSheet
                                                    If Not vs Is Nothing Then
                                                        'Print the PDF
                                                        CurrentPDFOptions.FileName = vs.SheetNumber
                                                        CurrentModel.Export(CurrentPath, ThisElementIDList, CurrentPDFOptions)
                                                        FileRoutines.WriteorCreateLog(RFAutomationLogPath, "[Revit " & uiapp.Application.VersionNumber & ": FINISHED PRINTING PDF TO FILE: " & CurrentPath & CurrentPDFOptions.FileName & ".pdf]")
                                                    End If
                                                End If
                                            Next
                                        ElseIf CurrentGroupOrCombine = "IndividualSheetsNumAndName" Then
                                            ' Number and sheet name, e.g. sheet A101 named 'Plan'
                                            ' gives 'A101 - Plan.pdf'.
                                            For Each CurrentSheet As ElementId In AllTheSheetIDs
                                                Dim ThisElementIDList As New List(Of ElementId)
                                                ThisElementIDList.Add(CurrentSheet)
                                                Dim sht As Element = CurrentModel.GetElement(CurrentSheet)
                                                If Not sht Is Nothing Then
                                                    Dim vs As ViewSheet = TryCast(sht, ViewSheet)
                                                    'Skip if not a viewSheet
                                                    If Not vs Is Nothing Then
                                                        'Print the PDF
                                                        CurrentPDFOptions.FileName = vs.SheetNumber & " - " & vs.Name
                                                        CurrentModel.Export(CurrentPath, ThisElementIDList, CurrentPDFOptions)
                                                        FileRoutines.WriteorCreateLog(RFAutomationLogPath, "[Revit " & uiapp.Application.VersionNumber & ": FINISHED PRINTING PDF TO FILE: " & CurrentPath & CurrentPDFOptions.FileName & ".pdf]")
                                                    End If
                                                End If
                                            Next
                                        ElseIf CurrentGroupOrCombine = "GroupSheets" Then
                                            ' GroupSheets combines sheets whose numbers share the
                                            ' same first N characters, N being field 4. When that
                                            ' field does not parse or is not positive, all
                                            ' selected sheets go into one combined file.
                                            Dim PrintOrigFileName = CurrentPDFOptions.FileName
                                            Dim maxgroupchars = 0
                                            Try
                                                maxgroupchars = Integer.Parse(CurrentGroupingNumber)
                                            Catch ex As Exception
                                            End Try

                                            If maxgroupchars > 0 Then
                                                Dim Dict As New Dictionary(Of String, List(Of ElementId))
                                                For Each CurrentSheet As ElementId In AllTheSheetIDs
                                                    Dim sht As Element = CurrentModel.GetElement(CurrentSheet)
                                                    If Not sht Is Nothing Then
                                                        Dim vs As ViewSheet = TryCast(sht, ViewSheet)
                                                        'Skip if not a viewSheet
                                                        If Not vs Is Nothing Then
                                                            ' Substring throws when a sheet number is shorter
                                                            ' than N. The outer Catch then logs a print error
                                                            ' and skips everything left in this task, linked
                                                            ' models included. Example: N = 1 with sheets A101,
                                                            ' A102 and S201 gives group 'A' with two sheets and
                                                            ' group 'S' with one.
                                                            Dim SheetNumStart = vs.SheetNumber.Substring(0, maxgroupchars)
                                                            If Not Dict.ContainsKey(SheetNumStart) Then
                                                                Dict.Add(SheetNumStart, New List(Of ElementId))
                                                            End If
                                                            Dict(SheetNumStart).Add(vs.Id)
                                                        End If
                                                    End If
                                                Next
                                                ' One PDF per group, named '<prefix> - <base>';
                                                ' continuing the example, 'A - Set.pdf' and 'S -
                                                ' Set.pdf'.
                                                For Each ElementGroup As KeyValuePair(Of String, List(Of ElementId)) In Dict
                                                    Dim AllElementsInGroupBatch As New List(Of ElementId)
                                                    For Each CurrentElementID As ElementId In ElementGroup.Value
                                                        AllElementsInGroupBatch.Add(CurrentElementID)
                                                    Next
                                                    CurrentPDFOptions.FileName = ElementGroup.Key & " - " & PrintOrigFileName
                                                    CurrentModel.Export(CurrentPath, AllElementsInGroupBatch, CurrentPDFOptions)
                                                    FileRoutines.WriteorCreateLog(RFAutomationLogPath, "[Revit " & uiapp.Application.VersionNumber & ": FINISHED PRINTING PDF TO FILE: " & CurrentPath & CurrentPDFOptions.FileName & ".pdf]")
                                                Next
                                            Else
                                                CurrentModel.Export(CurrentPath, AllTheSheetIDs, CurrentPDFOptions)
                                                FileRoutines.WriteorCreateLog(RFAutomationLogPath, "[Revit " & uiapp.Application.VersionNumber & ": FINISHED PRINTING PDF TO FILE: " & CurrentPath & CurrentPDFOptions.FileName & ".pdf]")
                                            End If

                                        ElseIf CurrentGroupOrCombine = "GroupSheetsReverseName" Then
                                            ' Same grouping with the prefix placed after the base
                                            ' name, e.g. 'Set - A.pdf'.
                                            Dim PrintOrigFileName = CurrentPDFOptions.FileName
                                            Dim maxgroupchars = 0
                                            Try
                                                maxgroupchars = Integer.Parse(CurrentGroupingNumber)
                                            Catch ex As Exception
                                            End Try

                                            If maxgroupchars > 0 Then
                                                Dim Dict As New Dictionary(Of String, List(Of ElementId))
                                                For Each CurrentSheet As ElementId In AllTheSheetIDs
                                                    Dim sht As Element = CurrentModel.GetElement(CurrentSheet)
                                                    If Not sht Is Nothing Then
                                                        Dim vs As ViewSheet = TryCast(sht, ViewSheet)
                                                        'Skip if not a viewSheet
                                                        If Not vs Is Nothing Then
                                                            Dim SheetNumStart = vs.SheetNumber.Substring(0, maxgroupchars)
                                                            If Not Dict.ContainsKey(SheetNumStart) Then
                                                                Dict.Add(SheetNumStart, New List(Of ElementId))
                                                            End If
                                                            Dict(SheetNumStart).Add(vs.Id)
                                                        End If
                                                    End If
                                                Next
                                                For Each ElementGroup As KeyValuePair(Of String, List(Of ElementId)) In Dict
                                                    Dim AllElementsInGroupBatch As New List(Of ElementId)
                                                    For Each CurrentElementID As ElementId In ElementGroup.Value
                                                        AllElementsInGroupBatch.Add(CurrentElementID)
                                                    Next
                                                    CurrentPDFOptions.FileName = PrintOrigFileName & " - " & ElementGroup.Key
                                                    CurrentModel.Export(CurrentPath, AllElementsInGroupBatch, CurrentPDFOptions)
                                                    FileRoutines.WriteorCreateLog(RFAutomationLogPath, "[Revit " & uiapp.Application.VersionNumber & ": FINISHED PRINTING PDF TO FILE: " & CurrentPath & CurrentPDFOptions.FileName & ".pdf]")
                                                Next
                                            Else
                                                CurrentModel.Export(CurrentPath, AllTheSheetIDs, CurrentPDFOptions)
                                                FileRoutines.WriteorCreateLog(RFAutomationLogPath, "[Revit " & uiapp.Application.VersionNumber & ": FINISHED PRINTING PDF TO FILE: " & CurrentPath & CurrentPDFOptions.FileName & ".pdf]")
                                            End If

                                        Else
                                            ' Any other grouping value, including the default
                                            ' 'AllSheetsCombined', exports every selected sheet
                                            ' into one file named by the base name.
                                            CurrentModel.Export(CurrentPath, AllTheSheetIDs, CurrentPDFOptions)
                                            FileRoutines.WriteorCreateLog(RFAutomationLogPath, "[Revit " & uiapp.Application.VersionNumber & ": FINISHED PRINTING PDF TO FILE: " & CurrentPath & CurrentPDFOptions.FileName & ".pdf]")
                                        End If

                                        'Print the links too if checked (note doing links in this way means sheets and links will all be grouped, assuming the sheets were grouped)
                                        If CurrentIncludeLinks = "1" Then
                                            ' Linked models are printed into the same folder with
                                            ' the same naming mode, each under its own base name.
                                            ' Every printable sheet of a link is included, because
                                            ' the sheet filters above apply only to the host
                                            ' model.
                                            Dim DocsSet As DocumentSet = GetLinkedDocuments(CurrentModel)
                                            ' Each link has its own Try, so a failure on one link
                                            ' is logged and the next link is still printed.
                                            For Each ThisDoc As Autodesk.Revit.DB.Document In DocsSet
                                                Try
                                                    ' The link's central file name replaces the host's
                                                    ' base name. Example: a link whose central file is
                                                    ' 'Structure.rvt' prints as 'Structure.pdf' in the
                                                    ' combined mode.
                                                    CurrentPDFOptions.FileName = GetDocCentralName(ThisDoc)
                                                    If CurrentPDFOptions.FileName.ToLower.EndsWith(".rvt") Then CurrentPDFOptions.FileName = CurrentPDFOptions.FileName.Substring(0, CurrentPDFOptions.FileName.Length - 4)

                                                    'Get list of Sheet ID's to be printed
                                                    Dim AllTheLinksSheetIDs As New List(Of ElementId)
                                                    ' A link's sheets are collected, filtered for
                                                    ' printability and sorted by number exactly as the
                                                    ' host's are.
                                                    Dim LinkCollectorSheets As ICollection(Of Autodesk.Revit.DB.Element) = New FilteredElementCollector(ThisDoc).WherePasses(New ElementClassFilter(GetType(ViewSheet), False)).ToElements()
                                                    Dim LinkSheetList As New List(Of ViewSheet)
                                                    For Each tmp In LinkCollectorSheets
                                                        Dim tmpVS As ViewSheet = TryCast(tmp, ViewSheet)
                                                        If tmpVS.CanBePrinted Then LinkSheetList.Add(tmpVS)
                                                    Next
                                                    LinkSheetList = LinkSheetList.OrderBy(Function(c) c.SheetNumber).ToList
                                                    For Each CurrentSheet As Element In LinkSheetList
                                                        AllTheLinksSheetIDs.Add(CurrentSheet.Id)
                                                    Next

                                                    ' These branches repeat the host-model naming modes,
                                                    ' using the link document for element lookup and
                                                    ' export and the same field 4 group length.
                                                    If CurrentGroupOrCombine = "IndividualSheets" Then
                                                        Dim PrintOrigFileName = CurrentPDFOptions.FileName
                                                        For Each CurrentSheet As ElementId In AllTheLinksSheetIDs
                                                            Dim ThisElementIDList As New List(Of ElementId)
                                                            ThisElementIDList.Add(CurrentSheet)
                                                            Dim sht As Element = ThisDoc.GetElement(CurrentSheet)
                                                            If Not sht Is Nothing Then
                                                                Dim vs As ViewSheet = TryCast(sht, ViewSheet)
                                                                'Skip if not a viewSheet
                                                                If Not vs Is Nothing Then
                                                                    'Print the PDF
                                                                    CurrentPDFOptions.FileName = vs.SheetNumber & " - " & PrintOrigFileName
                                                                    ThisDoc.Export(CurrentPath, ThisElementIDList, CurrentPDFOptions)
                                                                    FileRoutines.WriteorCreateLog(RFAutomationLogPath, "[Revit " & uiapp.Application.VersionNumber & ": FINISHED PRINTING PDF TO FILE: " & CurrentPath & CurrentPDFOptions.FileName & ".pdf]")
                                                                End If
                                                            End If
                                                        Next
                                                    ElseIf CurrentGroupOrCombine = "IndividualSheetsReverseName" Then
                                                        Dim PrintOrigFileName = CurrentPDFOptions.FileName
                                                        For Each CurrentSheet As ElementId In AllTheLinksSheetIDs
                                                            Dim ThisElementIDList As New List(Of ElementId)
                                                            ThisElementIDList.Add(CurrentSheet)
                                                            Dim sht As Element = ThisDoc.GetElement(CurrentSheet)
                                                            If Not sht Is Nothing Then
                                                                Dim vs As ViewSheet = TryCast(sht, ViewSheet)
                                                                'Skip if not a viewSheet
                                                                If Not vs Is Nothing Then
                                                                    'Print the PDF
                                                                    CurrentPDFOptions.FileName = PrintOrigFileName & " - " & vs.SheetNumber
                                                                    ThisDoc.Export(CurrentPath, ThisElementIDList, CurrentPDFOptions)
                                                                    FileRoutines.WriteorCreateLog(RFAutomationLogPath, "[Revit " & uiapp.Application.VersionNumber & ": FINISHED PRINTING PDF TO FILE: " & CurrentPath & CurrentPDFOptions.FileName & ".pdf]")
                                                                End If
                                                            End If
                                                        Next
                                                    ElseIf CurrentGroupOrCombine = "IndividualSheetsNumOnly" Then
                                                        For Each CurrentSheet As ElementId In AllTheLinksSheetIDs
                                                            Dim ThisElementIDList As New List(Of ElementId)
                                                            ThisElementIDList.Add(CurrentSheet)
                                                            Dim sht As Element = ThisDoc.GetElement(CurrentSheet)
                                                            If Not sht Is Nothing Then
                                                                Dim vs As ViewSheet = TryCast(sht, ViewSheet)
                                                                'Skip if not a viewSheet
                                                                If Not vs Is Nothing Then
                                                                    'Print the PDF
                                                                    CurrentPDFOptions.FileName = vs.SheetNumber
                                                                    ThisDoc.Export(CurrentPath, ThisElementIDList, CurrentPDFOptions)
                                                                    FileRoutines.WriteorCreateLog(RFAutomationLogPath, "[Revit " & uiapp.Application.VersionNumber & ": FINISHED PRINTING PDF TO FILE: " & CurrentPath & CurrentPDFOptions.FileName & ".pdf]")
                                                                End If
                                                            End If
                                                        Next
                                                    ElseIf CurrentGroupOrCombine = "IndividualSheetsNumAndName" Then
                                                        For Each CurrentSheet As ElementId In AllTheLinksSheetIDs
                                                            Dim ThisElementIDList As New List(Of ElementId)
                                                            ThisElementIDList.Add(CurrentSheet)
                                                            Dim sht As Element = ThisDoc.GetElement(CurrentSheet)
                                                            If Not sht Is Nothing Then
                                                                Dim vs As ViewSheet = TryCast(sht, ViewSheet)
                                                                'Skip if not a viewSheet
                                                                If Not vs Is Nothing Then
                                                                    'Print the PDF
                                                                    CurrentPDFOptions.FileName = vs.SheetNumber & " - " & vs.Name
                                                                    ThisDoc.Export(CurrentPath, ThisElementIDList, CurrentPDFOptions)
                                                                    FileRoutines.WriteorCreateLog(RFAutomationLogPath, "[Revit " & uiapp.Application.VersionNumber & ": FINISHED PRINTING PDF TO FILE: " & CurrentPath & CurrentPDFOptions.FileName & ".pdf]")
                                                                End If
                                                            End If
                                                        Next
                                                    ElseIf CurrentGroupOrCombine = "GroupSheets" Then
                                                        Dim PrintOrigFileName = CurrentPDFOptions.FileName
                                                        Dim maxgroupchars = 0
                                                        Try
                                                            maxgroupchars = Integer.Parse(CurrentGroupingNumber)
                                                        Catch ex As Exception
                                                        End Try

                                                        If maxgroupchars > 0 Then
                                                            Dim Dict As New Dictionary(Of String, List(Of ElementId))
                                                            For Each CurrentSheet As ElementId In AllTheLinksSheetIDs
                                                                Dim sht As Element = ThisDoc.GetElement(CurrentSheet)
                                                                If Not sht Is Nothing Then
                                                                    Dim vs As ViewSheet = TryCast(sht, ViewSheet)
                                                                    'Skip if not a viewSheet
                                                                    If Not vs Is Nothing Then
                                                                        ' As in the host model, a sheet number shorter than
                                                                        ' the group length throws. Here the per-link Catch
                                                                        ' handles it, so only that link's remaining output
                                                                        ' is lost.
                                                                        Dim SheetNumStart = vs.SheetNumber.Substring(0, maxgroupchars)
                                                                        If Not Dict.ContainsKey(SheetNumStart) Then
                                                                            Dict.Add(SheetNumStart, New List(Of ElementId))
                                                                        End If
                                                                        Dict(SheetNumStart).Add(vs.Id)
                                                                    End If
                                                                End If
                                                            Next
                                                            For Each ElementGroup As KeyValuePair(Of String, List(Of ElementId)) In Dict
                                                                Dim AllElementsInGroupBatch As New List(Of ElementId)
                                                                For Each CurrentElementID As ElementId In ElementGroup.Value
                                                                    AllElementsInGroupBatch.Add(CurrentElementID)
                                                                Next
                                                                CurrentPDFOptions.FileName = ElementGroup.Key & " - " & PrintOrigFileName
                                                                ThisDoc.Export(CurrentPath, AllElementsInGroupBatch, CurrentPDFOptions)
                                                                FileRoutines.WriteorCreateLog(RFAutomationLogPath, "[Revit " & uiapp.Application.VersionNumber & ": FINISHED PRINTING PDF TO FILE: " & CurrentPath & CurrentPDFOptions.FileName & ".pdf]")
                                                            Next
                                                        Else
                                                            ThisDoc.Export(CurrentPath, AllTheLinksSheetIDs, CurrentPDFOptions)
                                                            FileRoutines.WriteorCreateLog(RFAutomationLogPath, "[Revit " & uiapp.Application.VersionNumber & ": FINISHED PRINTING PDF TO FILE: " & CurrentPath & CurrentPDFOptions.FileName & ".pdf]")
                                                        End If

                                                    ElseIf CurrentGroupOrCombine = "GroupSheetsReverseName" Then
                                                        Dim PrintOrigFileName = CurrentPDFOptions.FileName
                                                        Dim maxgroupchars = 0
                                                        Try
                                                            maxgroupchars = Integer.Parse(CurrentGroupingNumber)
                                                        Catch ex As Exception
                                                        End Try

                                                        If maxgroupchars > 0 Then
                                                            Dim Dict As New Dictionary(Of String, List(Of ElementId))
                                                            For Each CurrentSheet As ElementId In AllTheLinksSheetIDs
                                                                Dim sht As Element = ThisDoc.GetElement(CurrentSheet)
                                                                If Not sht Is Nothing Then
                                                                    Dim vs As ViewSheet = TryCast(sht, ViewSheet)
                                                                    'Skip if not a viewSheet
                                                                    If Not vs Is Nothing Then
                                                                        Dim SheetNumStart = vs.SheetNumber.Substring(0, maxgroupchars)
                                                                        If Not Dict.ContainsKey(SheetNumStart) Then
                                                                            Dict.Add(SheetNumStart, New List(Of ElementId))
                                                                        End If
                                                                        Dict(SheetNumStart).Add(vs.Id)
                                                                    End If
                                                                End If
                                                            Next
                                                            For Each ElementGroup As KeyValuePair(Of String, List(Of ElementId)) In Dict
                                                                Dim AllElementsInGroupBatch As New List(Of ElementId)
                                                                For Each CurrentElementID As ElementId In ElementGroup.Value
                                                                    AllElementsInGroupBatch.Add(CurrentElementID)
                                                                Next
                                                                CurrentPDFOptions.FileName = PrintOrigFileName & " - " & ElementGroup.Key
                                                                ThisDoc.Export(CurrentPath, AllElementsInGroupBatch, CurrentPDFOptions)
                                                                FileRoutines.WriteorCreateLog(RFAutomationLogPath, "[Revit " & uiapp.Application.VersionNumber & ": FINISHED PRINTING PDF TO FILE: " & CurrentPath & CurrentPDFOptions.FileName & ".pdf]")
                                                            Next
                                                        Else
                                                            ThisDoc.Export(CurrentPath, AllTheLinksSheetIDs, CurrentPDFOptions)
                                                            FileRoutines.WriteorCreateLog(RFAutomationLogPath, "[Revit " & uiapp.Application.VersionNumber & ": FINISHED PRINTING PDF TO FILE: " & CurrentPath & CurrentPDFOptions.FileName & ".pdf]")
                                                        End If

                                                    Else
                                                        ThisDoc.Export(CurrentPath, AllTheLinksSheetIDs, CurrentPDFOptions)
                                                        FileRoutines.WriteorCreateLog(RFAutomationLogPath, "[Revit " & uiapp.Application.VersionNumber & ": FINISHED PRINTING PDF TO FILE: " & CurrentPath & CurrentPDFOptions.FileName & ".pdf]")
                                                    End If
                                                Catch ex As Exception
                                                    FileRoutines.WriteorCreateLog(RFAutomationLogPath, "[Revit " & uiapp.Application.VersionNumber & ": TASK ERROR WHILE PRINTING TO PDF]" & vbTab & ex.Message)
                                                End Try
                                            Next
                                        End If
                                    Catch ex As Exception
                                        ' Catches failures of the whole print task, including
                                        ' folder creation and the host model's exports. The task
                                        ' still goes on to sync and completion logging.
                                        FileRoutines.WriteorCreateLog(RFAutomationLogPath, "[Revit " & uiapp.Application.VersionNumber & ": TASK ERROR WHILE PRINTING TO PDF]" & vbTab & ex.Message)
                                    End Try

                                End If
                            End With
                        End Using
                    ElseIf CurrentRFAutomationTask.Tool = "Display Clashes" Then
                        ' Display Clashes uses eight fields: selection option, sheet list,
                        ' include-links flag, grouping mode, group length, output path, a seventh
                        ' field that decides whether only clashing sheets print, and the
                        ' dated-subfolder flag.
                        Dim CurrentSheetsExportOption = "AllSheets"
                        Dim CurrentSheetsToPrint = ""
                        Dim CurrentIncludeLinks = "0"
                        Dim CurrentNewSubfolder = "0"
                        Dim CurrentHideExisting = "0"
                        Dim CurrentGroupOrCombine = "AllSheetsCombined"
                        Dim CurrentGroupingNumber = "0"
                        Dim CurrentFilePath = ""

                        'Show the clashes
                        Dim StartColorFilters As New Transaction(CurrentModel, "Show Clashes In View")
                        ' One transaction wraps the whole clash display and is rolled back at the
                        ' end. The clash colouring, temporary view settings and analysis results
                        ' made during the task are all undone, so this tool leaves no change in
                        ' the model.
                        StartColorFilters.Start()
                        Using FunctionParamsReader As New FileIO.TextFieldParser(New StringReader(CurrentRFAutomationTask.FunctionParameters))
                            With FunctionParamsReader

                                ' Read and close stream.
                                .Delimiters = New String() {","}
                                .HasFieldsEnclosedInQuotes = True

                                Dim s As String() = .ReadFields()
                                ' With fewer than eight fields no work is done, but the
                                ' transaction opened above is still rolled back after the Using
                                ' block.
                                If s.Length > 7 Then
                                    CurrentSheetsExportOption = s(0)
                                    CurrentSheetsToPrint = s(1)
                                    CurrentIncludeLinks = s(2)
                                    CurrentGroupOrCombine = s(3)
                                    CurrentGroupingNumber = s(4)
                                    CurrentFilePath = s(5)
                                    CurrentHideExisting = s(6)
                                    CurrentNewSubfolder = s(7)


                                    'Do the tool and create pdfs
                                    Try
                                        'Create the path folder if it doesn't exist
                                        Dim CurrentPath As String
                                        Dim finfo As New IO.FileInfo(CurrentFilePath)
                                        Dim dinfo As IO.DirectoryInfo = finfo.Directory
                                        ' Folder handling matches the print task: the output
                                        ' file's directory, a trailing backslash and an optional
                                        ' zero-padded dated subfolder.
                                        CurrentPath = dinfo.FullName
                                        If CurrentPath <> "" Then
                                            My.Computer.FileSystem.CreateDirectory(CurrentPath)
                                            If Right(CurrentPath, 1) <> "\" Then
                                                CurrentPath = CurrentPath & "\"
                                            End If
                                            If CurrentNewSubfolder = "1" Then
                                                CurrentPath = CurrentPath & Date.Now.Year.ToString & "-" & Date.Now.Month.ToString("D2") & "-" & Date.Now.Day.ToString("D2") & "\"
                                                My.Computer.FileSystem.CreateDirectory(CurrentPath)
                                            End If
                                        End If

                                        CurrentGroupOrCombine = s(3)
                                        CurrentGroupingNumber = s(4)

                                        'Get list of Sheet ID's to be printed and set print options
                                        Dim AllTheSheetIDs As New List(Of ElementId)
                                        Dim collectorSheets As ICollection(Of Autodesk.Revit.DB.Element) = New FilteredElementCollector(CurrentModel).WherePasses(New ElementClassFilter(GetType(ViewSheet), False)).ToElements()
                                        Dim SheetList As New List(Of ViewSheet)
                                        For Each tmp In collectorSheets
                                            Dim tmpVS As ViewSheet = TryCast(tmp, ViewSheet)
                                            If tmpVS.CanBePrinted Then SheetList.Add(tmpVS)
                                        Next
                                        SheetList = SheetList.OrderBy(Function(c) c.SheetNumber).ToList
                                        ' Sheet selection is the same as in the print task:
                                        ' prefixes, a named sheet set with fallback to all
                                        ' printable sheets, or all printable sheets sorted by
                                        ' number.
                                        If CurrentSheetsExportOption = "SheetsThatStartWith" Then
                                            Dim SheetIDsToStartWith = CurrentSheetsToPrint.Split(",")
                                            For Each CurrentSheet As Element In SheetList
                                                If CurrentSheetsToPrint <> "" Then
                                                    Dim CurrentViewSheet = TryCast(CurrentSheet, ViewSheet)
                                                    For Each ShortSheetID In SheetIDsToStartWith
                                                        If CurrentViewSheet.SheetNumber.StartsWith(ShortSheetID.Trim) Then
                                                            AllTheSheetIDs.Add(CurrentSheet.Id)
                                                            Exit For
                                                        End If
                                                    Next
                                                Else
                                                    AllTheSheetIDs.Add(CurrentSheet.Id)
                                                End If
                                            Next
                                        ElseIf CurrentSheetsExportOption = "PrintSetNamed" Then
                                            Dim CollectorSheetSets As New FilteredElementCollector(CurrentModel)
                                            Dim SheetSetList = CollectorSheetSets.OfClass(GetType(ViewSheetSet)).Cast(Of ViewSheetSet)().ToList()
                                            Dim CurrentSheetSet As ViewSheetSet = Nothing
                                            For Each SheetSet In SheetSetList
                                                If SheetSet.Name = CurrentSheetsToPrint Then
                                                    CurrentSheetSet = SheetSet
                                                    Exit For
                                                End If
                                            Next
                                            If Not CurrentSheetSet Is Nothing Then
                                                For Each v In CurrentSheetSet.OrderedViewList
                                                    Dim vs As ViewSheet = TryCast(v, ViewSheet)

                                                    'Skip if not a viewSheet
                                                    If Not vs Is Nothing Then
                                                        AllTheSheetIDs.Add(vs.Id)
                                                    End If
                                                Next
                                            Else
                                                FileRoutines.WriteorCreateLog(RFAutomationLogPath, "[Revit " & uiapp.Application.VersionNumber & ": TASK ERROR: UNABLE TO FIND SHEET SET NAMED: " & CurrentSheetsToPrint & ", SO PRINTING ALL SHEETS IN MODEL]")
                                                For Each cSheet In SheetList
                                                    AllTheSheetIDs.Add(cSheet.Id)

                                                Next

                                            End If
                                        Else
                                            For Each CurrentSheet As Element In SheetList
                                                AllTheSheetIDs.Add(CurrentSheet.Id)
                                            Next
                                        End If

                                        'Post the Clashes
                                        Dim outputName As String = finfo.Name
                                        ' The base name for the HTML report and for the PDFs is
                                        ' the output file name without '.pdf'.
                                        If outputName.ToLower.EndsWith(".pdf") Then outputName = outputName.Substring(0, outputName.Length - 4)


                                        Dim NewCurPDFFileName As String = ""
                                        ' QuickClash prints the clash sheets to PDF below, while
                                        ' QuickClashOptions holds the clash settings and is called
                                        ' once for each view.
                                        Dim ThisQuickClash As New QuickClash
                                        Dim ShowProgress As Boolean = True
                                        If Me.RevitWndHandle.ToString = "0" Then ShowProgress = True
                                        If ShowProgress = True Then
                                            Dim msgtextbtn = "Starting Clash Operations"
                                            ' ModelessMessage is shown without blocking. It is
                                            ' placed in the bottom-right corner of the screen's
                                            ' working area, and if that position cannot be worked
                                            ' out it keeps its default location.
                                            Dim popupBtn As New ModelessMessage(msgtextbtn, "Clash Status Update", 0.75, 4)
                                            popupBtn.StartPosition = System.Windows.Forms.FormStartPosition.Manual
                                            Try
                                                Dim ScreenArea As System.Drawing.Rectangle = System.Windows.Forms.Screen.GetWorkingArea(popupBtn)
                                                popupBtn.Location = New System.Drawing.Point(ScreenArea.Right - popupBtn.Size.Width, ScreenArea.Bottom - popupBtn.Size.Height)
                                            Catch ex As Exception
                                                Dim ErrText = ex.Message
                                            End Try

                                            popupBtn.Show()
                                        End If

                                        FileRoutines.WriteorCreateLog(RFAutomationLogPath, "[Revit " & uiapp.Application.VersionNumber & ": STARTING CLASH OPERATIONS]")


                                        ' The categories to clash come from the checked items of
                                        ' the clash options form as loaded, not from the task's
                                        ' parameters. The log message below points users to that
                                        ' tool's defaults.
                                        Dim AllRFQuickClashes As New QuickClashOptions(uiapp, "RFProjects")
                                        Dim ClashCategories As IList(Of Autodesk.Revit.DB.Category) = New List(Of Autodesk.Revit.DB.Category)
                                        For Each category As String In AllRFQuickClashes.CategoryCheckedListBox.CheckedItems
                                            Dim OneCat As Autodesk.Revit.DB.Category = AllRFQuickClashes.GetCategoryFromString(category)
                                            If Not OneCat Is Nothing Then ClashCategories.Add(OneCat)
                                        Next
                                        Dim ListofBuiltInCats As New List(Of ElementId)
                                        ListofBuiltInCats.Clear()
                                        For Each Cat As Autodesk.Revit.DB.Category In ClashCategories
                                            ListofBuiltInCats.Add(Cat.Id)
                                        Next
                                        ' With no categories there is nothing to clash. The
                                        ' transaction is rolled back and Exit Sub leaves
                                        ' RunAllTasksForModel entirely, so later tasks for this
                                        ' model do not run, and this task is neither logged as
                                        ' completed nor removed from the list.
                                        If ListofBuiltInCats.Count = 0 Then
                                            FileRoutines.WriteorCreateLog(RFAutomationLogPath, "[Revit " & uiapp.Application.VersionNumber & ": NO CATEGORIES TO CLASH AGAINST ARE SELECTED IN YOUR DEFAULTS.  OPEN THE DISPLAY CLASHES TOOL TO SET DEFAULTS.]")
                                            StartColorFilters.RollBack()
                                            Exit Sub
                                        End If
                                        ' The multi-category filter matches elements in any of the
                                        ' chosen categories and is handed to the options object
                                        ' for its clash runs.
                                        AllRFQuickClashes.MyMultiCategoryFilter = New ElementMulticategoryFilter(ListofBuiltInCats)

                                        'Get the linked revit models and add them to clash
                                        Dim LinkedDocs As New DocumentSet
                                        LinkedDocs = GetLinkedDocuments(CurrentModel)
                                        ' The documents to clash are the loaded links first and
                                        ' the host model last.
                                        AllRFQuickClashes.ListOfDocsToClash.Clear()
                                        For Each ThisLinkedDoc As Autodesk.Revit.DB.Document In LinkedDocs
                                            AllRFQuickClashes.ListOfDocsToClash.Add(ThisLinkedDoc)
                                        Next
                                        AllRFQuickClashes.ListOfDocsToClash.Add(CurrentModel)

                                        Dim SheetViewWithClashList As New List(Of ElementId)
                                        Dim TotalSheetsClashed As Integer = 0
                                        ' Each selected sheet is clashed viewport by viewport.
                                        ' Counts are summed per sheet, and sheets with at least
                                        ' one clash are remembered for printing.
                                        For Each CVSheet As ElementId In AllTheSheetIDs
                                            TotalSheetsClashed += 1

                                            Dim vs As ViewSheet = CurrentModel.GetElement(CVSheet)
                                            Dim TotalVPClashes As Integer = 0
                                            Dim ThisSheetClashCount As Integer = 0
                                            Dim VPIDs As ICollection(Of ElementId) = vs.GetAllViewports()
                                            Dim VPCount = 0
                                            For Each vpId In VPIDs
                                                VPCount += 1
                                                Dim vp As Autodesk.Revit.DB.Viewport = CurrentModel.GetElement(vpId)
                                                ' A viewport whose view id does not resolve to a
                                                ' view is skipped and adds nothing to the count.
                                                Dim VPView As View = CurrentModel.GetElement(vp.ViewId)
                                                If Not VPView Is Nothing Then
                                                    Dim ClashCount As String = ""

                                                    ' The clash call returns the clash count as text.
                                                    ' '-1' stops the remaining viewports on this sheet,
                                                    ' and text that is not a number is ignored by the
                                                    ' empty Catch. Example: viewports returning '3', '0'
                                                    ' and '2' give a sheet count of 5.
                                                    ClashCount = AllRFQuickClashes.ClashViewAndActivateTempViewTemplate(VPView)


                                                    If ClashCount <> "-1" Then
                                                        Dim iClashCount As Integer = 0
                                                        Try
                                                            iClashCount = CType(ClashCount, Integer)
                                                            TotalVPClashes += iClashCount
                                                            ThisSheetClashCount += iClashCount
                                                        Catch ex As Exception
                                                            Dim ErrorText As String = ""
                                                        End Try
                                                    Else
                                                        Exit For
                                                    End If
                                                End If
                                            Next
                                            ' Progress is logged after every sheet and, when
                                            ' ShowProgress is on, shown in a new pop-up. DoEvents
                                            ' lets the pop-up paint while Revit's thread stays
                                            ' busy with the task.
                                            FileRoutines.WriteorCreateLog(RFAutomationLogPath, "[Revit " & uiapp.Application.VersionNumber & ": FINISHED CLASHING SHEET " & vs.SheetNumber & "]")
                                            If ShowProgress = True Then
                                                Dim msgtextbtn = "Finished clashing sheet (" & TotalSheetsClashed & "/" & AllTheSheetIDs.Count & ") " & vs.SheetNumber & vbCrLf & vbCrLf & "--You can ignore this message.  It will close itself.--" & vbCrLf & vbCrLf & "A copy of progress updates is also included in the RF Automator Log file."
                                                Dim popupBtn As New ModelessMessage(msgtextbtn, "Clash Status Update", 0.75, 4)
                                                popupBtn.StartPosition = System.Windows.Forms.FormStartPosition.Manual
                                                Try
                                                    Dim ScreenArea As System.Drawing.Rectangle = System.Windows.Forms.Screen.GetWorkingArea(popupBtn)
                                                    popupBtn.Location = New System.Drawing.Point(ScreenArea.Right - popupBtn.Size.Width, ScreenArea.Bottom - popupBtn.Size.Height)
                                                Catch ex As Exception
                                                    Dim ErrText = ex.Message
                                                End Try
                                                popupBtn.Show()
                                                System.Windows.Forms.Application.DoEvents()
                                            End If
                                            If ThisSheetClashCount > 0 Then SheetViewWithClashList.Add(vs.Id)

                                        Next

                                        ' The HTML report covers the clashes gathered by the
                                        ' options object during this task and is written next to
                                        ' the PDFs as '<base>-Report.html'. Encoding.Unicode
                                        ' writes UTF-16 with a byte order mark, and
                                        ' FileMode.Create replaces an earlier report of the same
                                        ' name.
                                        Dim ReportText = AllRFQuickClashes.GenerateHTMLFromCurrentClashes
                                        Dim FullFileName = CurrentPath & outputName & "-Report.html"
                                        Dim fs As New System.IO.FileStream(FullFileName, System.IO.FileMode.Create, System.IO.FileAccess.Write)
                                        Dim sw As New System.IO.StreamWriter(fs, System.Text.Encoding.Unicode)
                                        sw.WriteLine(ReportText)
                                        sw.Close()

                                        'Print the sheets
                                        If CurrentHideExisting <> "1" Then
                                            ' Unless the seventh field is '1', the print list is
                                            ' narrowed to sheets with at least one clash; with '1'
                                            ' every selected sheet prints.
                                            AllTheSheetIDs.Clear()
                                            For Each ID In SheetViewWithClashList
                                                AllTheSheetIDs.Add(ID)
                                            Next
                                        End If

                                        ' The naming modes match the print task, but each file is
                                        ' made by PrintClashSheets with a full path ending in
                                        ' '.pdf'. The progress pop-ups count files printed against
                                        ' the number of sheets.
                                        If CurrentGroupOrCombine = "IndividualSheets" Then
                                            Dim ClashPrintFileName = outputName
                                            TotalSheetsClashed = 0
                                            For Each CurrentSheet As ElementId In AllTheSheetIDs
                                                TotalSheetsClashed += 1
                                                Dim ThisElementIDList As New List(Of ElementId)
                                                ThisElementIDList.Add(CurrentSheet)
                                                Dim sht As Element = CurrentModel.GetElement(CurrentSheet)
                                                If Not sht Is Nothing Then
                                                    Dim vs As ViewSheet = TryCast(sht, ViewSheet)
                                                    'Skip if not a viewSheet
                                                    If Not vs Is Nothing Then
                                                        'Print the PDF
                                                        ClashPrintFileName = vs.SheetNumber & " - " & outputName
                                                        NewCurPDFFileName = CurrentPath & ClashPrintFileName & ".pdf"
                                                        ' PrintClashSheets takes the complete target path,
                                                        ' whereas the print task's Export takes the folder
                                                        ' and the base name separately.
                                                        ThisQuickClash.PrintClashSheets(ThisElementIDList, CurrentModel, NewCurPDFFileName)
                                                        FileRoutines.WriteorCreateLog(RFAutomationLogPath, "[Revit " & uiapp.Application.VersionNumber & ": FINISHED PRINTING PDF TO FILE: " & CurrentPath & ClashPrintFileName & ".pdf]")
                                                        If ShowProgress = True Then
                                                            Dim msgtextbtn = "Finished printing file (" & TotalSheetsClashed & "/" & AllTheSheetIDs.Count & ") " & NewCurPDFFileName & vbCrLf & vbCrLf & "--You can ignore this message.  It will close itself.--" & vbCrLf & vbCrLf & "A copy of progress updates is also included in the RF Automator Log file."
                                                            Dim popupBtn As New ModelessMessage(msgtextbtn, "Clash Status Update", 0.75, 4)
                                                            popupBtn.StartPosition = System.Windows.Forms.FormStartPosition.Manual
                                                            Try
                                                                Dim ScreenArea As System.Drawing.Rectangle = System.Windows.Forms.Screen.GetWorkingArea(popupBtn)
                                                                popupBtn.Location = New System.Drawing.Point(ScreenArea.Right - popupBtn.Size.Width, ScreenArea.Bottom - popupBtn.Size.Height)
                                                            Catch ex As Exception
                                                                Dim ErrText = ex.Message
                                                            End Try
                                                            popupBtn.Show()
                                                            System.Windows.Forms.Application.DoEvents()
                                                        End If
                                                    End If
                                                End If
                                            Next
                                        ElseIf CurrentGroupOrCombine = "IndividualSheetsReverseName" Then
                                            Dim ClashPrintFileName = outputName
                                            TotalSheetsClashed = 0
                                            For Each CurrentSheet As ElementId In AllTheSheetIDs
                                                TotalSheetsClashed += 1
                                                Dim ThisElementIDList As New List(Of ElementId)
                                                ThisElementIDList.Add(CurrentSheet)
                                                Dim sht As Element = CurrentModel.GetElement(CurrentSheet)
                                                If Not sht Is Nothing Then
                                                    Dim vs As ViewSheet = TryCast(sht, ViewSheet)
                                                    'Skip if not a viewSheet
                                                    If Not vs Is Nothing Then
                                                        'Print the PDF
                                                        ClashPrintFileName = outputName & " - " & vs.SheetNumber
                                                        NewCurPDFFileName = CurrentPath & ClashPrintFileName & ".pdf"
                                                        ThisQuickClash.PrintClashSheets(ThisElementIDList, CurrentModel, NewCurPDFFileName)
                                                        FileRoutines.WriteorCreateLog(RFAutomationLogPath, "[Revit " & uiapp.Application.VersionNumber & ": FINISHED PRINTING PDF TO FILE: " & CurrentPath & ClashPrintFileName & ".pdf]")
                                                        If ShowProgress = True Then
                                                            Dim msgtextbtn = "Finished printing file (" & TotalSheetsClashed & "/" & AllTheSheetIDs.Count & ") " & NewCurPDFFileName & vbCrLf & vbCrLf & "--You can ignore this message.  It will close itself.--" & vbCrLf & vbCrLf & "A copy of progress updates is also included in the RF Automator Log file."
                                                            Dim popupBtn As New ModelessMessage(msgtextbtn, "Clash Status Update", 0.75, 4)
                                                            popupBtn.StartPosition = System.Windows.Forms.FormStartPosition.Manual
                                                            Try
                                                                Dim ScreenArea As System.Drawing.Rectangle = System.Windows.Forms.Screen.GetWorkingArea(popupBtn)
                                                                popupBtn.Location = New System.Drawing.Point(ScreenArea.Right - popupBtn.Size.Width, ScreenArea.Bottom - popupBtn.Size.Height)
                                                            Catch ex As Exception
                                                                Dim ErrText = ex.Message
                                                            End Try
                                                            popupBtn.Show()
                                                            System.Windows.Forms.Application.DoEvents()
                                                        End If
                                                    End If
                                                End If
                                            Next

                                        ElseIf CurrentGroupOrCombine = "IndividualSheetsNumOnly" Then
                                            TotalSheetsClashed = 0
                                            For Each CurrentSheet As ElementId In AllTheSheetIDs
                                                TotalSheetsClashed += 1
                                                Dim ThisElementIDList As New List(Of ElementId)
                                                ThisElementIDList.Add(CurrentSheet)
                                                Dim sht As Element = CurrentModel.GetElement(CurrentSheet)
                                                If Not sht Is Nothing Then
                                                    Dim vs As ViewSheet = TryCast(sht, ViewSheet)
                                                    'Skip if not a viewSheet
                                                    If Not vs Is Nothing Then
                                                        'Print the PDF
                                                        Dim ViewSheetOnlyName As String = vs.SheetNumber
                                                        NewCurPDFFileName = CurrentPath & ViewSheetOnlyName & ".pdf"
                                                        ThisQuickClash.PrintClashSheets(ThisElementIDList, CurrentModel, NewCurPDFFileName)
                                                        FileRoutines.WriteorCreateLog(RFAutomationLogPath, "[Revit " & uiapp.Application.VersionNumber & ": FINISHED PRINTING PDF TO FILE: " & CurrentPath & ViewSheetOnlyName & ".pdf]")
                                                        If ShowProgress = True Then
                                                            Dim msgtextbtn = "Finished printing file (" & TotalSheetsClashed & "/" & AllTheSheetIDs.Count & ") " & NewCurPDFFileName & vbCrLf & vbCrLf & "--You can ignore this message.  It will close itself.--" & vbCrLf & vbCrLf & "A copy of progress updates is also included in the RF Automator Log file."
                                                            Dim popupBtn As New ModelessMessage(msgtextbtn, "Clash Status Update", 0.75, 4)
                                                            popupBtn.StartPosition = System.Windows.Forms.FormStartPosition.Manual
                                                            Try
                                                                Dim ScreenArea As System.Drawing.Rectangle = System.Windows.Forms.Screen.GetWorkingArea(popupBtn)
                                                                popupBtn.Location = New System.Drawing.Point(ScreenArea.Right - popupBtn.Size.Width, ScreenArea.Bottom - popupBtn.Size.Height)
                                                            Catch ex As Exception
                                                                Dim ErrText = ex.Message
                                                            End Try
                                                            popupBtn.Show()
                                                            System.Windows.Forms.Application.DoEvents()
                                                        End If
                                                    End If
                                                End If
                                            Next
                                        ElseIf CurrentGroupOrCombine = "IndividualSheetsNumAndName" Then
                                            TotalSheetsClashed = 0
                                            For Each CurrentSheet As ElementId In AllTheSheetIDs
                                                TotalSheetsClashed += 1
                                                Dim ThisElementIDList As New List(Of ElementId)
                                                ThisElementIDList.Add(CurrentSheet)
                                                Dim sht As Element = CurrentModel.GetElement(CurrentSheet)
                                                If Not sht Is Nothing Then
                                                    Dim vs As ViewSheet = TryCast(sht, ViewSheet)
                                                    'Skip if not a viewSheet
                                                    If Not vs Is Nothing Then
                                                        'Print the PDF
                                                        Dim ViewSheetNameNumber = vs.SheetNumber & " - " & vs.Name
                                                        NewCurPDFFileName = CurrentPath & ViewSheetNameNumber & ".pdf"
                                                        ThisQuickClash.PrintClashSheets(ThisElementIDList, CurrentModel, NewCurPDFFileName)
                                                        FileRoutines.WriteorCreateLog(RFAutomationLogPath, "[Revit " & uiapp.Application.VersionNumber & ": FINISHED PRINTING PDF TO FILE: " & CurrentPath & ViewSheetNameNumber & ".pdf]")
                                                        If ShowProgress = True Then
                                                            Dim msgtextbtn = "Finished printing file (" & TotalSheetsClashed & "/" & AllTheSheetIDs.Count & ") " & NewCurPDFFileName & vbCrLf & vbCrLf & "--You can ignore this message.  It will close itself.--" & vbCrLf & vbCrLf & "A copy of progress updates is also included in the RF Automator Log file."
                                                            Dim popupBtn As New ModelessMessage(msgtextbtn, "Clash Status Update", 0.75, 4)
                                                            popupBtn.StartPosition = System.Windows.Forms.FormStartPosition.Manual
                                                            Try
                                                                Dim ScreenArea As System.Drawing.Rectangle = System.Windows.Forms.Screen.GetWorkingArea(popupBtn)
                                                                popupBtn.Location = New System.Drawing.Point(ScreenArea.Right - popupBtn.Size.Width, ScreenArea.Bottom - popupBtn.Size.Height)
                                                            Catch ex As Exception
                                                                Dim ErrText = ex.Message
                                                            End Try
                                                            popupBtn.Show()
                                                            System.Windows.Forms.Application.DoEvents()
                                                        End If
                                                    End If
                                                End If
                                            Next
                                        ElseIf CurrentGroupOrCombine = "GroupSheets" Then
                                            Dim ClashPrintFileName = outputName
                                            Dim maxgroupchars = 0
                                            Try
                                                maxgroupchars = Integer.Parse(CurrentGroupingNumber)
                                            Catch ex As Exception
                                            End Try

                                            If maxgroupchars > 0 Then
                                                Dim Dict As New Dictionary(Of String, List(Of ElementId))
                                                For Each CurrentSheet As ElementId In AllTheSheetIDs
                                                    Dim sht As Element = CurrentModel.GetElement(CurrentSheet)
                                                    If Not sht Is Nothing Then
                                                        Dim vs As ViewSheet = TryCast(sht, ViewSheet)
                                                        'Skip if not a viewSheet
                                                        If Not vs Is Nothing Then
                                                            ' As in the print task, a sheet number shorter than
                                                            ' the group length throws. The Catch below logs it
                                                            ' and ends this task's printing, while the cleanup
                                                            ' and rollback after the Using block still run.
                                                            Dim SheetNumStart = vs.SheetNumber.Substring(0, maxgroupchars)
                                                            If Not Dict.ContainsKey(SheetNumStart) Then
                                                                Dict.Add(SheetNumStart, New List(Of ElementId))
                                                            End If
                                                            Dict(SheetNumStart).Add(vs.Id)
                                                        End If
                                                    End If
                                                Next
                                                TotalSheetsClashed = 0
                                                For Each ElementGroup As KeyValuePair(Of String, List(Of ElementId)) In Dict
                                                    TotalSheetsClashed += 1
                                                    Dim AllElementsInGroupBatch As New List(Of ElementId)
                                                    For Each CurrentElementID As ElementId In ElementGroup.Value
                                                        AllElementsInGroupBatch.Add(CurrentElementID)
                                                    Next
                                                    ClashPrintFileName = ElementGroup.Key & " - " & outputName
                                                    NewCurPDFFileName = CurrentPath & ClashPrintFileName & ".pdf"
                                                    ThisQuickClash.PrintClashSheets(AllElementsInGroupBatch, CurrentModel, NewCurPDFFileName)
                                                    FileRoutines.WriteorCreateLog(RFAutomationLogPath, "[Revit " & uiapp.Application.VersionNumber & ": FINISHED PRINTING PDF TO FILE: " & CurrentPath & ClashPrintFileName & ".pdf]")
                                                    If ShowProgress = True Then
                                                        ' For groups, progress counts against the number of
                                                        ' groups (Dict.Count), not the number of sheets.
                                                        Dim msgtextbtn = "Finished printing file (" & TotalSheetsClashed & "/" & Dict.Count & ") " & NewCurPDFFileName & vbCrLf & vbCrLf & "--You can ignore this message.  It will close itself.--" & vbCrLf & vbCrLf & "A copy of progress updates is also included in the RF Automator Log file."
                                                        Dim popupBtn As New ModelessMessage(msgtextbtn, "Clash Status Update", 0.75, 4)
                                                        popupBtn.StartPosition = System.Windows.Forms.FormStartPosition.Manual
                                                        Try
                                                            Dim ScreenArea As System.Drawing.Rectangle = System.Windows.Forms.Screen.GetWorkingArea(popupBtn)
                                                            popupBtn.Location = New System.Drawing.Point(ScreenArea.Right - popupBtn.Size.Width, ScreenArea.Bottom - popupBtn.Size.Height)
                                                        Catch ex As Exception
                                                            Dim ErrText = ex.Message
                                                        End Try
                                                        popupBtn.Show()
                                                        System.Windows.Forms.Application.DoEvents()
                                                    End If
                                                Next
                                            Else
                                                ' Without a usable group length, all listed sheets
                                                ' go into one file named by the base name.
                                                NewCurPDFFileName = CurrentPath & ClashPrintFileName & ".pdf"
                                                ThisQuickClash.PrintClashSheets(AllTheSheetIDs, CurrentModel, NewCurPDFFileName)
                                                FileRoutines.WriteorCreateLog(RFAutomationLogPath, "[Revit " & uiapp.Application.VersionNumber & ": FINISHED PRINTING PDF TO FILE: " & CurrentPath & ClashPrintFileName & ".pdf]")
                                                If ShowProgress = True Then
                                                    Dim msgtextbtn = "Finished printing file " & NewCurPDFFileName & vbCrLf & vbCrLf & "--You can ignore this message.  It will close itself.--" & vbCrLf & vbCrLf & "A copy of progress updates is also included in the RF Automator Log file."
                                                    Dim popupBtn As New ModelessMessage(msgtextbtn, "Clash Status Update", 0.75, 4)
                                                    popupBtn.StartPosition = System.Windows.Forms.FormStartPosition.Manual
                                                    Try
                                                        Dim ScreenArea As System.Drawing.Rectangle = System.Windows.Forms.Screen.GetWorkingArea(popupBtn)
                                                        popupBtn.Location = New System.Drawing.Point(ScreenArea.Right - popupBtn.Size.Width, ScreenArea.Bottom - popupBtn.Size.Height)
                                                    Catch ex As Exception
                                                        Dim ErrText = ex.Message
                                                    End Try
                                                    popupBtn.Show()
                                                    System.Windows.Forms.Application.DoEvents()
                                                End If
                                            End If

                                        ElseIf CurrentGroupOrCombine = "GroupSheetsReverseName" Then
                                            Dim ClashPrintFileName = outputName
                                            Dim maxgroupchars = 0
                                            Try
                                                maxgroupchars = Integer.Parse(CurrentGroupingNumber)
                                            Catch ex As Exception

                                            End Try

                                            If maxgroupchars > 0 Then
                                                Dim Dict As New Dictionary(Of String, List(Of ElementId))
                                                For Each CurrentSheet As ElementId In AllTheSheetIDs
                                                    Dim sht As Element = CurrentModel.GetElement(CurrentSheet)
                                                    If Not sht Is Nothing Then
                                                        Dim vs As ViewSheet = TryCast(sht, ViewSheet)
                                                        'Skip if not a viewSheet
                                                        If Not vs Is Nothing Then
                                                            Dim SheetNumStart = vs.SheetNumber.Substring(0, maxgroupchars)
                                                            If Not Dict.ContainsKey(SheetNumStart) Then
                                                                Dict.Add(SheetNumStart, New List(Of ElementId))
                                                            End If
                                                            Dict(SheetNumStart).Add(vs.Id)
                                                        End If
                                                    End If
                                                Next
                                                TotalSheetsClashed = 0
                                                For Each ElementGroup As KeyValuePair(Of String, List(Of ElementId)) In Dict
                                                    TotalSheetsClashed += 1
                                                    Dim AllElementsInGroupBatch As New List(Of ElementId)
                                                    For Each CurrentElementID As ElementId In ElementGroup.Value
                                                        AllElementsInGroupBatch.Add(CurrentElementID)
                                                    Next
                                                    ClashPrintFileName = outputName & " - " & ElementGroup.Key
                                                    NewCurPDFFileName = CurrentPath & ClashPrintFileName & ".pdf"
                                                    ThisQuickClash.PrintClashSheets(AllElementsInGroupBatch, CurrentModel, NewCurPDFFileName)
                                                    FileRoutines.WriteorCreateLog(RFAutomationLogPath, "[Revit " & uiapp.Application.VersionNumber & ": FINISHED PRINTING PDF TO FILE: " & CurrentPath & ClashPrintFileName & ".pdf]")
                                                    If ShowProgress = True Then
                                                        Dim msgtextbtn = "Finished printing file (" & TotalSheetsClashed & "/" & Dict.Count & ") " & NewCurPDFFileName & vbCrLf & vbCrLf & "--You can ignore this message.  It will close itself.--" & vbCrLf & vbCrLf & "A copy of progress updates is also included in the RF Automator Log file."
                                                        Dim popupBtn As New ModelessMessage(msgtextbtn, "Clash Status Update", 0.75, 4)
                                                        popupBtn.StartPosition = System.Windows.Forms.FormStartPosition.Manual
                                                        Try
                                                            Dim ScreenArea As System.Drawing.Rectangle = System.Windows.Forms.Screen.GetWorkingArea(popupBtn)
                                                            popupBtn.Location = New System.Drawing.Point(ScreenArea.Right - popupBtn.Size.Width, ScreenArea.Bottom - popupBtn.Size.Height)
                                                        Catch ex As Exception
                                                            Dim ErrText = ex.Message
                                                        End Try
                                                        popupBtn.Show()
                                                        System.Windows.Forms.Application.DoEvents()
                                                    End If
                                                Next
                                            Else
                                                NewCurPDFFileName = CurrentPath & ClashPrintFileName & ".pdf"
                                                ThisQuickClash.PrintClashSheets(AllTheSheetIDs, CurrentModel, NewCurPDFFileName)
                                                FileRoutines.WriteorCreateLog(RFAutomationLogPath, "[Revit " & uiapp.Application.VersionNumber & ": FINISHED PRINTING PDF TO FILE: " & CurrentPath & ClashPrintFileName & ".pdf]")
                                                If ShowProgress = True Then
                                                    Dim msgtextbtn = "Finished printing file " & NewCurPDFFileName & vbCrLf & vbCrLf & "--You can ignore this message.  It will close itself.--" & vbCrLf & vbCrLf & "A copy of progress updates is also included in the RF Automator Log file."
                                                    Dim popupBtn As New ModelessMessage(msgtextbtn, "Clash Status Update", 0.75, 4)
                                                    popupBtn.StartPosition = System.Windows.Forms.FormStartPosition.Manual
                                                    Try
                                                        Dim ScreenArea As System.Drawing.Rectangle = System.Windows.Forms.Screen.GetWorkingArea(popupBtn)
                                                        popupBtn.Location = New System.Drawing.Point(ScreenArea.Right - popupBtn.Size.Width, ScreenArea.Bottom - popupBtn.Size.Height)
                                                    Catch ex As Exception
                                                        Dim ErrText = ex.Message
                                                    End Try
                                                    popupBtn.Show()
                                                    System.Windows.Forms.Application.DoEvents()
                                                End If
                                            End If
                                        Else
                                            ' The default mode prints every listed sheet into one
                                            ' '<base>.pdf'.
                                            NewCurPDFFileName = CurrentPath & outputName & ".pdf"
                                            ThisQuickClash.PrintClashSheets(AllTheSheetIDs, CurrentModel, NewCurPDFFileName)
                                            FileRoutines.WriteorCreateLog(RFAutomationLogPath, "[Revit " & uiapp.Application.VersionNumber & ": FINISHED PRINTING PDF TO FILE: " & CurrentPath & outputName & ".pdf]")
                                            If ShowProgress = True Then
                                                Dim msgtextbtn = "Finished printing file " & NewCurPDFFileName & vbCrLf & vbCrLf & "--You can ignore this message.  It will close itself.--" & vbCrLf & vbCrLf & "A copy of progress updates is also included in the RF Automator Log file."
                                                Dim popupBtn As New ModelessMessage(msgtextbtn, "Clash Status Update", 0.75, 4)
                                                popupBtn.StartPosition = System.Windows.Forms.FormStartPosition.Manual
                                                Try
                                                    Dim ScreenArea As System.Drawing.Rectangle = System.Windows.Forms.Screen.GetWorkingArea(popupBtn)
                                                    popupBtn.Location = New System.Drawing.Point(ScreenArea.Right - popupBtn.Size.Width, ScreenArea.Bottom - popupBtn.Size.Height)
                                                Catch ex As Exception
                                                    Dim ErrText = ex.Message
                                                End Try
                                                popupBtn.Show()
                                                System.Windows.Forms.Application.DoEvents()
                                            End If
                                        End If
                                    Catch ex As Exception
                                        ' Catches failures of the whole clash run and its
                                        ' printing. Unlike the no-categories case, the task then
                                        ' continues to cleanup, rollback, sync and completion
                                        ' logging.
                                        FileRoutines.WriteorCreateLog(RFAutomationLogPath, "[Revit " & uiapp.Application.VersionNumber & ": TASK ERROR WHILE PRINTING TO PDF]" & vbTab & ex.Message)
                                    End Try
                                End If
                            End With
                        End Using


                        'Hide the clashes
                        Dim collector As FilteredElementCollector

                        'Get all views and clear the clash results shown in them
                        collector = New FilteredElementCollector(CurrentModel)
                        ' Cleanup scans every view instance in the model, not just the printed
                        ' ones, for analysis results left by the clash display.
                        Dim ClashViewCategoryFilter As ElementCategoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_Views)
                        Dim collectorViews As ICollection(Of Autodesk.Revit.DB.Element) = collector.WherePasses(ClashViewCategoryFilter).WhereElementIsNotElementType().ToElements()
                        ' For Each with As View casts each collected element. The category filter
                        ' and WhereElementIsNotElementType keep the collection to view instances,
                        ' and the per-view Try ignores any view that fails.
                        For Each collectorView As Autodesk.Revit.DB.View In collectorViews
                            Try
                                'Get the view that holds the analysis results
                                Dim DetailRefView As Autodesk.Revit.DB.View
                                ' For a dependent view, where GetPrimaryViewId is not the invalid
                                ' id -1, the primary view is searched instead of the view itself.
                                If collectorView.GetPrimaryViewId.IntegerValue <> -1 Then
                                    DetailRefView = CurrentModel.GetElement(collectorView.GetPrimaryViewId)
                                Else
                                    DetailRefView = collectorView
                                End If

                                ' GetSpatialFieldManager returns Nothing when the view has no
                                ' analysis manager, and the view is then left alone.
                                Dim manager As Autodesk.Revit.DB.Analysis.SpatialFieldManager = Autodesk.Revit.DB.Analysis.SpatialFieldManager.GetSpatialFieldManager(DetailRefView)
                                If Not manager Is Nothing Then
                                    Dim RegisteredResults As List(Of Integer) = manager.GetRegisteredResults()
                                    For Each resultID As Integer In RegisteredResults
                                        Dim resultSchema As Autodesk.Revit.DB.Analysis.AnalysisResultSchema = manager.GetResultSchema(resultID)
                                        ' Only a result schema with the name checked here starts
                                        ' cleanup: the manager's results are cleared, the manager
                                        ' element is deleted, and the view's temporary view
                                        ' properties mode is turned off. Exit For stops after the
                                        ' first match, since the manager is gone.
                                        If resultSchema.Name = "RF Clashes" Then
                                            manager.Clear()
                                            Try
                                                CurrentModel.Delete(manager.Id)
                                            Catch ex As Exception
                                                Dim ErrText = ex.Message
                                            End Try

                                            collectorView.DisableTemporaryViewMode(Autodesk.Revit.DB.TemporaryViewMode.TemporaryViewProperties)
                                            Exit For
                                        End If
                                    Next
                                End If
                            Catch ex As Exception

                            End Try
                        Next

                        ' Rolling back undoes every change made since Start, including the cleanup
                        ' just done, so the model ends in the state it had before the task.
                        StartColorFilters.RollBack()
                    End If

                    ' Syncing runs after the tool for any task with the sync flag, even after a
                    ' tool failure that was logged. It stays inside the open-model check, so it
                    ' never runs without a model.
                    If CurrentRFAutomationTask.SyncBeforeClose = True Then
                        'Don't sync models that were opened detached
                        If CurrentRFAutomationTask.OpenDetached Then
                            ' A detached model has no central to synchronise with, so the request
                            ' is logged and ignored.
                            FileRoutines.WriteorCreateLog(RFAutomationLogPath, "[Revit " & CurrentModel.Application.VersionNumber & ": UNABLE TO SYNC]" & vbTab & "Model was opened detached, so option to sync is ignored.  Use the RVT/NWC export options to save detached copies of models.")
                        Else
                            Call SyncCurrentModel(CurrentModel, RFAutomationLogPath)

                        End If
                    End If

                End If

                ' Completion is logged and the row removed for every matching task, including
                ' tasks whose tool failed or did nothing and tasks for a model that never opened.
                FileRoutines.WriteorCreateLog(RFAutomationLogPath, "[Revit " & uiapp.Application.VersionNumber & ": COMPLETED TASK]" & vbTab & CurrentFileRow)
                ' The task file path is rebuilt here and must match the path Execute reads from,
                ' so that removals act on the same list.
                Dim AllTasksFilePath As String = RFAppDataFolder & "\BradeRia Files\RFAutomation\RFAutomationTaskList.txt"
                FileRoutines.RemoveLineFromRFAutomationFile(AllTasksFilePath, CurrentFileRow)

            End If
        Next

    End Sub


    ''' <summary>
    ''' Returns each loaded linked model once. Link instances are read from the RVT links category;
    ''' an unloaded link has no document and is skipped, and several instances of one link add its
    ''' document only once.
    ''' </summary>
    Private Function GetLinkedDocuments(ByVal MyCurrentDocument As Autodesk.Revit.DB.Document) As DocumentSet
        Dim LinkedModels As New DocumentSet()
        Dim elem As Autodesk.Revit.DB.Element
        Dim ld As FilteredElementCollector = New FilteredElementCollector(MyCurrentDocument)

        Dim DocHashList As New List(Of String)
        Dim linkedElements As System.Collections.Generic.IList(Of Autodesk.Revit.DB.Element) = ld.OfCategory(BuiltInCategory.OST_RvtLinks).OfClass(GetType(Autodesk.Revit.DB.RevitLinkInstance)).ToElements
        For Each elem In linkedElements
            Try
                Dim rLink As Autodesk.Revit.DB.RevitLinkInstance = TryCast(elem, Autodesk.Revit.DB.RevitLinkInstance)
                ' GetLinkDocument returns Nothing for an unloaded link, and the instance is then
                ' skipped.
                Dim linkDocument As Autodesk.Revit.DB.Document = rLink.GetLinkDocument
                If Not linkDocument Is Nothing Then
                    ' Duplicates are detected by the document's hash code, stored as text, so
                    ' documents with equal hash codes count as one.
                    If Not DocHashList.Contains(linkDocument.GetHashCode) Then
                        LinkedModels.Insert(linkDocument)
                        DocHashList.Add(linkDocument.GetHashCode)
                    End If
                End If
            Catch ex As Exception
                Dim ErrMsg = ""
            End Try
        Next
        Return LinkedModels
    End Function

    ''' <summary>
    ''' Gives the file name, with extension, of a document's central model when it is workshared and
    ''' has a central path, and otherwise of its own path. Example: a local whose central is
    ''' 'C:\Proj\Tower.rvt' yields 'Tower.rvt'. A document that was never saved has an empty path
    ''' and yields an empty name.
    ''' </summary>
    Private Function GetDocCentralName(ByVal CurrentDoc As Autodesk.Revit.DB.Document) As String
        Dim DocName As String = Nothing
        If CurrentDoc.IsWorkshared Then
            If Not CurrentDoc.GetWorksharingCentralModelPath Is Nothing Then
                DocName = ModelPathUtils.ConvertModelPathToUserVisiblePath(CurrentDoc.GetWorksharingCentralModelPath())
            End If
        End If
        ' In Visual Basic a Nothing string compares equal to the empty string, so the document's
        ' own path is also used when the central path converts to empty text.
        If DocName = Nothing Then DocName = CurrentDoc.PathName

        If DocName <> Nothing Then DocName = System.IO.Path.GetFileName(DocName)

        Return DocName
    End Function

    ''' <summary>
    ''' Saves the model's changes. A workshared model is synchronised with central and releases
    ''' everything it borrowed; any other model is saved in place. Failures are logged rather than
    ''' thrown, so a failed sync does not stop the remaining tasks.
    ''' </summary>
    Private Sub SyncCurrentModel(ByVal CurrentModel As Autodesk.Revit.DB.Document, ByVal RFAutomationLogPath As String)
        Try
            Dim TwCenOp As New TransactWithCentralOptions
            Dim SwCenOp As New SynchronizeWithCentralOptions
            ' Every release flag is set in addition to the constructor's all-true argument, so
            ' elements and every kind of workset go back to central after the sync.
            Dim RelOp As New RelinquishOptions(True)
            RelOp.CheckedOutElements = True
            RelOp.FamilyWorksets = True
            RelOp.StandardWorksets = True
            RelOp.UserWorksets = True
            RelOp.ViewWorksets = True
            SwCenOp.SetRelinquishOptions(RelOp)
            If CurrentModel.IsWorkshared Then
                CurrentModel.SynchronizeWithCentral(TwCenOp, SwCenOp)
            Else
                Dim sops = New Autodesk.Revit.DB.SaveOptions
                ' Default SaveOptions save to the document's existing path. A document that was
                ' never saved has no path, and the resulting exception goes to the log.
                CurrentModel.Save(sops)
            End If

        Catch ex As Exception
            FileRoutines.WriteorCreateLog(RFAutomationLogPath, "[Revit " & CurrentModel.Application.VersionNumber & ": TASK ERROR ON SYNC]" & vbTab & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Builds the model key for a task. It copies the five identity fields used for grouping and
    ''' the open settings, and derives a workset status from the function column. GUIDs and region
    ''' that are Nothing become empty strings, so the comparisons and cloud checks in the callers
    ''' always work on text.
    ''' </summary>
    Private Function GetRFAutomationModelFromTask(ByVal CurrentRFAutomationTask As RFAutomationTask) As RFAutomationModel
        Dim CurrentRFAutomationModel As New RFAutomationModel

        CurrentRFAutomationModel.CentralPath = CurrentRFAutomationTask.CentralPath
        CurrentRFAutomationModel.ModelGUID = CurrentRFAutomationTask.ModelGUID
        CurrentRFAutomationModel.ModelName = CurrentRFAutomationTask.ModelName
        CurrentRFAutomationModel.ProjectGUID = CurrentRFAutomationTask.ProjectGUID
        CurrentRFAutomationModel.RevitVersion = CurrentRFAutomationTask.RevitVersion
        CurrentRFAutomationModel.OpenDetached = CurrentRFAutomationTask.OpenDetached
        CurrentRFAutomationModel.BIM360CloudRegion = CurrentRFAutomationTask.BIM360CloudRegion
        CurrentRFAutomationModel.SyncBeforeClose = CurrentRFAutomationTask.SyncBeforeClose
        CurrentRFAutomationModel.LeaveOpen = CurrentRFAutomationTask.LeaveOpen
        If CurrentRFAutomationModel.ModelGUID Is Nothing Then CurrentRFAutomationModel.ModelGUID = ""
        If CurrentRFAutomationModel.ProjectGUID Is Nothing Then CurrentRFAutomationModel.ProjectGUID = ""
        If CurrentRFAutomationModel.BIM360CloudRegion Is Nothing Then CurrentRFAutomationModel.BIM360CloudRegion = ""

        'Set workset status based on function
        CurrentRFAutomationModel.WorksetStatus = "All"
        ' The function column may carry tags. '[WorksetsClosed]' gives 'None',
        ' '[WorksetsLastViewed]' gives 'LastViewed', and the closed tag wins if both appear.
        ' Example: 'Export[WorksetsClosed]' opens the model with all worksets closed.
        If CurrentRFAutomationTask.RFFunction.Contains("[WorksetsClosed]") Then
            CurrentRFAutomationModel.WorksetStatus = "None"
        ElseIf CurrentRFAutomationTask.RFFunction.Contains("[WorksetsLastViewed]") Then
            CurrentRFAutomationModel.WorksetStatus = "LastViewed"
        End If

        Return CurrentRFAutomationModel
    End Function

    ''' <summary>
    ''' Answers every dialog Revit raises while the handler is attached. Task dialogs have their
    ''' message logged first; every dialog, task dialog or not, is then dismissed with result 1.
    ''' </summary>
    Private Sub AppDialogShowingHandler(ByVal sender As Object, ByVal args As Autodesk.Revit.UI.Events.DialogBoxShowingEventArgs)
        Dim DialogId As String = args.DialogId

        'Log the message of task dialogs before dismissing the dialog
        Dim tdArgs As Autodesk.Revit.UI.Events.TaskDialogShowingEventArgs = TryCast(args, Autodesk.Revit.UI.Events.TaskDialogShowingEventArgs)
        Dim MessageContents As String = ""
        If Not tdArgs Is Nothing Then
            ' Only task dialogs expose a message, so other dialogs are dismissed without a log
            ' line.
            MessageContents = tdArgs.Message
            Dim RFAppDataFolder As String = Nothing
            RFAppDataFolder = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal)
            Dim AppDataLogFolder = RFAppDataFolder & "\BradeRia Files\RFAutomation\Logs\"
            My.Computer.FileSystem.CreateDirectory(AppDataLogFolder)
            Dim RFAutomationLogPath As String = AppDataLogFolder & Date.Now.Year.ToString & "-" & Date.Now.Month.ToString & "_RFAutomationLog.txt"
            Try
                FileRoutines.WriteorCreateLog(RFAutomationLogPath, "[SUPPRESS DIALOG]" & vbTab & MessageContents)
            Catch ex As Exception

            End Try
        End If
        ' OverrideResult(1) closes the dialog as if OK had been chosen; 1 is the standard Windows
        ' IDOK code.
        args.OverrideResult(1)
    End Sub


    ''' <summary>
    ''' Resolves transaction failures without user input. Each failure is logged and warnings are
    ''' deleted. Each error gets the first resolution type it supports from a fixed preference list
    ''' and is resolved so the transaction can commit.
    ''' </summary>
    Private Sub Application_FailuresProcessing(ByVal sender As Object, ByVal e As Autodesk.Revit.DB.Events.FailuresProcessingEventArgs)
        Dim failuresAccessor As Autodesk.Revit.DB.FailuresAccessor = e.GetFailuresAccessor()
        Dim failureMessages As System.Collections.Generic.IEnumerable(Of Autodesk.Revit.DB.FailureMessageAccessor) = failuresAccessor.GetFailureMessages()

        For Each failureMessage As Autodesk.Revit.DB.FailureMessageAccessor In failureMessages
            Dim RFAppDataFolder As String = Nothing
            RFAppDataFolder = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal)
            Dim AppDataLogFolder = RFAppDataFolder & "\BradeRia Files\RFAutomation\Logs\"
            My.Computer.FileSystem.CreateDirectory(AppDataLogFolder)
            Dim RFAutomationLogPath As String = AppDataLogFolder & Date.Now.Year.ToString & "-" & Date.Now.Month.ToString & "_RFAutomationLog.txt"
            Try
                Dim errorDialogMessage As String = failureMessage.GetDescriptionText()
                FileRoutines.WriteorCreateLog(RFAutomationLogPath, "[SUPPRESS ERROR]" & vbTab & errorDialogMessage)
            Catch ex As Exception
            End Try

            Dim failureSeverity As Autodesk.Revit.DB.FailureSeverity = failureMessage.GetSeverity()
            ' Deleting a warning removes it from the failure set, and Continue lets the
            ' transaction go on. SetProcessingResult is called once per message, so after the loop
            ' the result set for the last message is the one that counts.
            If failureSeverity = Autodesk.Revit.DB.FailureSeverity.Warning Then
                failuresAccessor.DeleteWarning(failureMessage)
                e.SetProcessingResult(Autodesk.Revit.DB.FailureProcessingResult.Continue)

            Else
                ' The preference order starts with DeleteElements, so an error that deleting the
                ' offending elements can fix is resolved by deleting them rather than by fixing or
                ' skipping them. If none of the listed types is available, ResolveFailure is still
                ' called with whatever resolution the message already has.
                If failureMessage.HasResolutionOfType(Autodesk.Revit.DB.FailureResolutionType.DeleteElements) Then
                    failureMessage.SetCurrentResolutionType(Autodesk.Revit.DB.FailureResolutionType.DeleteElements)
                ElseIf failureMessage.HasResolutionOfType(Autodesk.Revit.DB.FailureResolutionType.FixElements) Then
                    failureMessage.SetCurrentResolutionType(Autodesk.Revit.DB.FailureResolutionType.FixElements)
                ElseIf failureMessage.HasResolutionOfType(Autodesk.Revit.DB.FailureResolutionType.QuitEditMode) Then
                    failureMessage.SetCurrentResolutionType(Autodesk.Revit.DB.FailureResolutionType.QuitEditMode)
                ElseIf failureMessage.HasResolutionOfType(Autodesk.Revit.DB.FailureResolutionType.SaveDocument) Then
                    failureMessage.SetCurrentResolutionType(Autodesk.Revit.DB.FailureResolutionType.SaveDocument)
                ElseIf failureMessage.HasResolutionOfType(Autodesk.Revit.DB.FailureResolutionType.Default) Then
                    failureMessage.SetCurrentResolutionType(Autodesk.Revit.DB.FailureResolutionType.Default)
                ElseIf failureMessage.HasResolutionOfType(Autodesk.Revit.DB.FailureResolutionType.SkipElements) Then
                    failureMessage.SetCurrentResolutionType(Autodesk.Revit.DB.FailureResolutionType.SkipElements)
                ElseIf failureMessage.HasResolutionOfType(Autodesk.Revit.DB.FailureResolutionType.Others) Then
                    failureMessage.SetCurrentResolutionType(Autodesk.Revit.DB.FailureResolutionType.Others)
                ElseIf failureMessage.HasResolutionOfType(Autodesk.Revit.DB.FailureResolutionType.SetValue) Then
                    failureMessage.SetCurrentResolutionType(Autodesk.Revit.DB.FailureResolutionType.SetValue)
                ElseIf failureMessage.HasResolutionOfType(Autodesk.Revit.DB.FailureResolutionType.UnlockConstraints) Then
                    failureMessage.SetCurrentResolutionType(Autodesk.Revit.DB.FailureResolutionType.UnlockConstraints)
                ElseIf failureMessage.HasResolutionOfType(Autodesk.Revit.DB.FailureResolutionType.ShowElements) Then
                    failureMessage.SetCurrentResolutionType(Autodesk.Revit.DB.FailureResolutionType.ShowElements)
                End If
                failuresAccessor.ResolveFailure(failureMessage)

                ' The failure handling options are read, changed and written back.
                ' SetClearAfterRollback(True) clears the failures if the transaction is later
                ' rolled back, and the Object type makes these calls late bound.
                Dim OptionsAfterRB As Object = failuresAccessor.GetFailureHandlingOptions()
                OptionsAfterRB.SetClearAfterRollback(True)
                failuresAccessor.SetFailureHandlingOptions(OptionsAfterRB)

                ' ProceedWithCommit tells Revit to continue committing the transaction once the
                ' chosen resolutions are applied.
                e.SetProcessingResult(Autodesk.Revit.DB.FailureProcessingResult.ProceedWithCommit)

            End If

        Next

    End Sub

End Class
