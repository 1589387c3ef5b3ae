Imports RevitHost

' What the VB test suites share (linked into each): the repository's root, a started host, and the
' windows its commands open.
Module TestHost

    Public ReadOnly Root As String = FindRoot()

    Private Function FindRoot() As String
        Dim dir = AppDomain.CurrentDomain.BaseDirectory
        Do Until File.Exists(Path.Combine(dir, "GARRILOR.slnx"))
            dir = Path.GetDirectoryName(dir)
        Loop
        Return dir
    End Function

    ''' <summary>
    ''' This machine's drive root: on Mono a drive path ("C:\Revit\Common\BradeRia.ini") is taken from the
    ''' current directory, so the tests point it at a folder of their own.
    ''' </summary>
    Public ReadOnly Machine As String = MakeMachine()

    Private Function MakeMachine() As String
        Dim folder = Path.Combine(Path.GetTempPath(), "tests-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Environment.CurrentDirectory = folder
        Return folder
    End Function

    ''' <summary>A new folder for a test's files.</summary>
    Public Function NewFolder() As String
        Dim folder = Path.Combine(Machine, Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    Public Function AllControls(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control)().SelectMany(Function(x) {x}.Concat(AllControls(x)))
    End Function

    ''' <summary>The form's control of this name (at any depth).</summary>
    Public Function C(Of T As Control)(f As Form, name As String) As T
        Return DirectCast(f.Controls.Find(name, True).Single(), T)
    End Function

    ''' <summary>
    ''' Answers Mono's file dialog with this path (its editable plain combo box is the file name); a window
    ''' without one (a message box) is left as it is.
    ''' </summary>
    Public Sub ChooseFile(dialog As Form, file As String)
        Dim box = AllControls(dialog).OfType(Of ComboBox)().FirstOrDefault(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown)
        If box Is Nothing Then Return
        box.Text = file
        AllControls(dialog).OfType(Of Button)().First(Function(b) b.Text = "Save" OrElse b.Text = "Open").PerformClick()
    End Sub

    ''' <summary>A started host with no add-ins installed (the tests run the Bridge's commands).</summary>
    Public Function NewHost() As HostSession
        Dim host As New HostSession With {.ManifestFolders = New List(Of String)}
        host.Start()
        Return host
    End Function

    ''' <summary>The trial countdowns now open (each command in the trial shows one).</summary>
    Public Function Countdowns() As List(Of Form)
        Return Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Text = "BradeRia License is in Trial Mode").ToList()
    End Function

    Public Sub CloseCountdowns()
        Countdowns().ForEach(Sub(f) f.Close())
        FailOnUnanswered()
    End Sub

    ''' <summary>
    ''' A modal window that nothing drives would stop the whole test run: a watchdog closes one that stays open
    ''' half a minute or more, and the next Answering or CloseCountdowns fails with its title and text.
    ''' </summary>
    Private ReadOnly Unanswered As New List(Of String)
    Private ReadOnly Watchdog As New Threading.Timer(AddressOf CloseUnanswered, New HashSet(Of Form), 30000, 30000)

    Private Sub CloseUnanswered(state As Object)
        Try
            Dim openBefore = DirectCast(state, HashSet(Of Form))
            Dim open = Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal AndAlso f.Visible).ToList()
            For Each dialog In open.Where(AddressOf openBefore.Contains)
                SyncLock Unanswered
                    Unanswered.Add(Describe(dialog))
                End SyncLock
                dialog.BeginInvoke(Sub() dialog.DialogResult = DialogResult.Cancel)
            Next
            openBefore.Clear()
            openBefore.UnionWith(open)
        Catch ex As Exception ' the window list changed, or a window closed, while they were read: next time
        End Try
    End Sub

    Private Sub FailOnUnanswered()
        SyncLock Unanswered
            If Unanswered.Count = 0 Then Return
            Dim titles = String.Join("; ", Unanswered)
            Unanswered.Clear()
            Throw New Xunit.Sdk.XunitException("A window nobody answered was closed: " & titles)
        End SyncLock
    End Sub

    ''' <summary>A window's title, with a message box's text after a colon.</summary>
    Private Function Describe(dialog As Form) As String
        Dim text = dialog.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Return dialog.Text & If(text Is Nothing, "", ": " & CStr(text.GetValue(dialog)))
    End Function

    ''' <summary>
    ''' Runs the action; each modal window it opens (a message box, a form's ShowDialog) is handed to drive
    ''' (later, from the window's own loop, so drive may open another), then closed with Cancel unless drive
    ''' answered it. Gives back each window's title, with a message box's text after a colon.
    ''' </summary>
    Public Function Answering(run As Action, Optional drive As Action(Of Form) = Nothing) As List(Of String)
        Dim seen As New List(Of String)
        Dim handled As New HashSet(Of Form)
        Dim failure As Exception = Nothing
        ' Earlier runs' windows are finalized now, not while this run makes its own: Mono's engine-less WebBrowsers share
        ' one "initialized" flag that a finalized one can clear, and a new one then has nothing to navigate with.
        GC.Collect()
        GC.WaitForPendingFinalizers()
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                Dim dialog = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Modal AndAlso f.Visible AndAlso Not handled.Contains(f))
                If dialog Is Nothing Then Return
                handled.Add(dialog)
                seen.Add(Describe(dialog))
                dialog.BeginInvoke(Sub()
                                       Try
                                           If drive IsNot Nothing Then drive(dialog)
                                       Catch ex As Exception ' a failed check inside drive fails the test, and the window still closes
                                           If failure Is Nothing Then failure = ex
                                       Finally
                                           If dialog.Visible AndAlso dialog.DialogResult = DialogResult.None Then dialog.DialogResult = DialogResult.Cancel
                                       End Try
                                   End Sub)
            End Sub
        timer.Start()
        Try
            run()
        Finally
            timer.Dispose()
        End Try
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
        FailOnUnanswered()
        Return seen
    End Function

End Module
