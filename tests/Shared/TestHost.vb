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
    End Sub

    ''' <summary>
    ''' Runs the action; each modal window it opens (a message box, a form's ShowDialog) is handed to drive
    ''' (later, from the window's own loop, so drive may open another), then closed with Cancel unless drive
    ''' answered it. Gives back each window's title, with a message box's text after a colon.
    ''' </summary>
    Public Function Answering(run As Action, Optional drive As Action(Of Form) = Nothing) As List(Of String)
        Dim seen As New List(Of String)
        Dim handled As New HashSet(Of Form)
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                Dim dialog = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Modal AndAlso f.Visible AndAlso Not handled.Contains(f))
                If dialog Is Nothing Then Return
                handled.Add(dialog)
                Dim text = dialog.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                seen.Add(dialog.Text & If(text Is Nothing, "", ": " & CStr(text.GetValue(dialog))))
                dialog.BeginInvoke(Sub()
                                       If drive IsNot Nothing Then drive(dialog)
                                       If dialog.Visible AndAlso dialog.DialogResult = DialogResult.None Then dialog.DialogResult = DialogResult.Cancel
                                   End Sub)
            End Sub
        timer.Start()
        Try
            run()
        Finally
            timer.Dispose()
        End Try
        Return seen
    End Function

End Module
