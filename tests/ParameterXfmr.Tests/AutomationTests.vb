Imports Autodesk.Revit.UI

' RF Automation (the Ribbon's notice at the host's start, the Bridge's UpdateRFAutomation, RFAutomation.Execute) and the
' RF Automator (the ribbon's button, the Bridge's UpdateRunRFAutomator). RF Automation ends by killing its own process,
' as it ends the host: it runs in the host stand-in started by ./start as a child process with a home folder of its
' own, and what it leaves (outputs, models, log, task list) is read back.
Public Class AutomationTests

    Private Shared ReadOnly Header As String = String.Join(vbTab, {"ModelName", "CentralPath", "RevitVersion", "ProjectGUID", "ModelGUID", "Tool", "RFFunction", "FunctionParameters", "CSFilePath", "Creator", "OpenDetached", "BIM360CloudRegion", "SyncBeforeClose", "LeaveOpen"})

    Private Shared Function Model(title As String, sheet As String) As String
        Return "<Model title=""" & title & """><Element id=""20"" class=""ViewSheet"" category=""OST_Sheets"" name=""Power""><Parameter bip=""SHEET_NUMBER"">" & sheet & "</Parameter></Element></Model>"
    End Function

    ''' <summary>A task line: the 14 columns, not detached, no cloud model, not left open.</summary>
    Private Shared Function Task(model As String, version As String, tool As String, parameters As String, sync As String) As String
        Return String.Join(vbTab, {Path.GetFileNameWithoutExtension(model), model, version, "", "", tool, tool, parameters, "", "tester", "0", "", sync, "0"})
    End Function

    ''' <summary>
    ''' Writes the task list as RFAutomationTaskTemplate writes it and starts the host (./start) in <paramref name="home"/>
    ''' with the add-in that runs it at start-up; the run ends the host. Returns the run's log lines without their times.
    ''' </summary>
    Private Shared Function RunAtHostStart(home As String, ParamArray rows As String()) As IEnumerable(Of String)
        Dim tasks = Path.Combine(home, "BradeRia Files", "RFAutomation", "RFAutomationTaskList.txt")
        Directory.CreateDirectory(Path.GetDirectoryName(tasks))
        File.WriteAllLines(tasks, {Header}.Concat(rows), Text.Encoding.Unicode)
        Dim addins = Path.Combine(home, ".config", "Autodesk", "Revit", "Addins", "2025")
        Directory.CreateDirectory(addins)
        File.WriteAllText(Path.Combine(addins, "PressStartRFAutomation.addin"), "<RevitAddIns><AddIn Type=""Application""><Assembly>" & GetType(PressStartRFAutomation).Assembly.Location &
                          "</Assembly><FullClassName>" & GetType(PressStartRFAutomation).FullName & "</FullClassName></AddIn></RevitAddIns>")
        Dim output = Path.Combine(home, "host.txt")
        Dim start As New ProcessStartInfo("bash", "-c ""exec ./start > '" & output & "' 2>&1""") With {.UseShellExecute = False, .WorkingDirectory = Root}
        start.EnvironmentVariables("HOME") = home
        start.EnvironmentVariables.Remove("XDG_CONFIG_HOME")

        Using host = Process.Start(start)
            Dim ended = host.WaitForExit(120000)
            If Not ended Then host.Kill()
            Assert.True(ended AndAlso host.ExitCode = 137, "The host was not killed: " & File.ReadAllText(output))
        End Using
        Return File.ReadAllLines(Path.Combine(home, "BradeRia Files", "RFAutomation", "Logs", Date.Now.Year & "-" & Date.Now.Month & "_RFAutomationLog.txt")).Select(Function(l) l.Substring(l.IndexOf(vbTab) + 1))
    End Function

    ' Two models with a task each (the RVT/NWC export; the sheets printed to one PDF, then synced), a task for another
    ' version and one whose model is missing: at the host's next start the notice is pressed, each model is opened and
    ' its task run, only the synced model is saved, the month's log tells each step, the done lines leave the list,
    ' and the host is killed. The first model's Display Clashes, whose defaults name no category, is logged, left in the
    ' list, and leaves no transaction open (the model closes: no error is logged).
    <Fact>
    Public Sub RFAutomationRunsTheTaskListAtTheHostsNextStartAndEndsTheHost()
        Dim home = NewFolder(), models = NewFolder(), out = NewFolder()
        Dim tower = Path.Combine(models, "Tower.xml"), annex = Path.Combine(models, "Annex.xml")
        File.WriteAllText(tower, Model("Tower", "E-101"))
        File.WriteAllText(annex, Model("Annex", "E-201"))
        Dim export = Task(tower, "2025", "RVT/NWC Export", "1,,1,0,0,,1,1,1,0,,0," & out, "0")
        Dim clash = Task(tower, "2025", "Display Clashes", "AllSheets,,0,AllSheetsCombined,0," & out & "/Clash.pdf,0,0", "0") ' its defaults name no category
        Dim print = Task(annex, "2025", "Print Sheets", "AllSheets,,0,AllSheetsCombined,0," & out & "/Set.pdf,UseSheetSize,Zoom,100,Center,Auto,High,Color,Vector,1,1,1,0,1,1,0,DPI600,0,0", "1")
        Dim other = Task(tower, "2024", "Open", "", "0")
        Dim gone = Task(Path.Combine(models, "Gone.xml"), "2025", "Open", "", "0")
        Dim tasks = Path.Combine(home, "BradeRia Files", "RFAutomation", "RFAutomationTaskList.txt")
        Directory.CreateDirectory(Path.GetDirectoryName(tasks))
        File.WriteAllLines(Path.Combine(home, "BradeRia Files", "RFSettings.ini"), {"[DefaultClashCategoryIDs]=-1"})
        Dim log = RunAtHostStart(home, export, clash, print, other, gone)

        Assert.True({"Tower.rvt", "Tower.nwc", "Set.pdf"}.All(Function(f) File.Exists(Path.Combine(out, f))))
        Assert.Equal(Model("Tower", "E-101"), File.ReadAllText(tower))
        Assert.Contains("E-201", File.ReadAllText(annex))
        Assert.NotEqual(Model("Annex", "E-201"), File.ReadAllText(annex))
        Dim logged = Function(what As String, row As String) "[Revit 2025: " & what & "]" & vbTab & row & vbTab & vbTab
        Assert.Equal({logged("STARTING TASK", export), logged("COMPLETED TASK", export), logged("STARTING TASK", clash), "[Revit 2025: STARTING CLASH OPERATIONS]",
                      "[Revit 2025: NO CATEGORIES TO CLASH AGAINST ARE SELECTED IN YOUR DEFAULTS.  OPEN THE DISPLAY CLASHES TOOL TO SET DEFAULTS.]", logged("STARTING TASK", print), "[Revit 2025: FINISHED PRINTING PDF TO FILE: " & out & "\Set.pdf]", logged("COMPLETED TASK", print),
                      "[Revit 2025: TASK ERROR]" & vbTab & "Model path not valid: " & Path.Combine(models, "Gone.xml"), logged("STARTING TASK", gone), logged("COMPLETED TASK", gone)}, log)
        Assert.Equal({Header, clash, other}, File.ReadAllLines(tasks, Text.Encoding.Unicode))
    End Sub

    ' An Open Project Folder task runs without stopping for a message, so the run goes on to its end and ends the host
    ' (here, with no Windows explorer to start, the task's error is logged).
    <Fact>
    Public Sub RFAutomationOpenProjectFolderTaskDoesNotWaitForAUser()
        Dim home = NewFolder(), models = NewFolder()
        Dim tower = Path.Combine(models, "Tower.xml")
        File.WriteAllText(tower, Model("Tower", "E-101"))
        Dim folder = Task(tower, "2025", "Open Project Folder", "", "0")
        Dim log = RunAtHostStart(home, folder)
        Assert.Equal("[Revit 2025: STARTING TASK]" & vbTab & folder & vbTab & vbTab, log.First())
    End Sub

    ' Without the program in the add-ins network folder (BradeRia.ini) the user is told; with it, it is copied into
    ' Documents\BradeRia Files\RFAutomation and started from there.
    <Fact>
    Public Sub RFAutomatorCopiesTheProgramFromTheNetworkFolderAndStartsIt()
        Dim network = NewFolder()
        Dim ini = Path.Combine(Machine, "C:", "Revit", "Common", "BradeRia.ini")
        Directory.CreateDirectory(Path.GetDirectoryName(ini))
        File.WriteAllLines(ini, {"[2025AddinsNetworkPath]=" & network})
        Try
            Dim host = NewHost()
            Dim missing = Answering(Sub() host.RunCommand(BridgeDll, "Revit.GARRILOR.UpdateRunRFAutomator"))
            Dim record = Path.Combine(network, "started.txt")
            File.WriteAllText(Path.Combine(network, "RFAutomator.exe"), "#!/bin/sh" & vbLf & "echo ""$0"" > '" & record & "'" & vbLf)
            Process.Start("chmod", "+x '" & Path.Combine(network, "RFAutomator.exe") & "'").WaitForExit()

            Dim started = Answering(Sub() host.RunCommand(BridgeDll, "Revit.GARRILOR.UpdateRunRFAutomator"))
            CloseCountdowns()

            Dim copy = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "BradeRia Files", "RFAutomation", "RFAutomator.exe")
            For i = 1 To 50
                If File.Exists(record) AndAlso File.ReadAllText(record) <> "" Then Exit For
                Threading.Thread.Sleep(100)
            Next
            Assert.Equal({": The RF Automator could not be found on your computer or the network drive."}, missing.Select(Function(d) d.Substring(d.IndexOf(":"c))))
            Assert.Empty(started)
            Assert.Equal(File.ReadAllText(Path.Combine(network, "RFAutomator.exe")), File.ReadAllText(copy))
            Assert.Equal(copy, File.ReadAllText(record).Trim())
        Finally
            File.Delete(ini)
        End Try
    End Sub

End Class

''' <summary>
''' Installed beside the suite in the child host (AutomationTests): presses the RF Automation notice's button once it
''' shows, as the user does.
''' </summary>
Public Class PressStartRFAutomation
    Implements IExternalApplication

    Private WithEvents Poll As New System.Windows.Forms.Timer With {.Interval = 200}

    Public Function OnStartup(application As UIControlledApplication) As Result Implements IExternalApplication.OnStartup
        Poll.Start()
        Return Result.Succeeded
    End Function

    Private Sub Press() Handles Poll.Tick
        Dim notice = System.Windows.Forms.Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "ModelessRFAutomationNotice")
        If notice Is Nothing Then Return
        Poll.Stop()
        notice.Controls.OfType(Of Button)().Single().PerformClick()
    End Sub

    Public Function OnShutdown(application As UIControlledApplication) As Result Implements IExternalApplication.OnShutdown
        Return Result.Succeeded
    End Function
End Class
