Imports Autodesk.Revit.UI

' A ribbon click runs a Bridge command, which passes the licence gate and hands the command data on to the
' tool's class in the library beside the Bridge.
Public Class ForwardingTests

    ' The tests run with a fresh home folder, so the first command starts the trial; every command in the
    ' trial shows its countdown.
    <Fact>
    Public Sub BridgeCommandPassesTheGateAndRunsTheToolBesideIt()
        Dim host = NewHost()
        Dim shown = Countdowns()

        Dim forwarded = Forward(host, "UpdateShowSelection")

        Assert.Equal(Result.Cancelled, forwarded.Item1)
        Assert.Equal("2025AddIns ShowSelection ", forwarded.Item2)
        Dim countdown = Countdowns().Except(shown).Single()
        Assert.StartsWith("You have 30 days left in your trial", countdown.Controls.Cast(Of Control)().Single(Function(c) c.Text <> "").Text)
        CloseCountdowns()
    End Sub

    <Fact>
    Public Sub EveryCommandReachesItsTargetWithItsMode()
        Dim host = NewHost()
        Dim wrong As New List(Of String)

        Dim dialogs = Answering(Sub() ForwardAll(host, wrong))

        Assert.Empty(dialogs)
        Assert.Empty(wrong)
        CloseCountdowns()
    End Sub

    ' The third-party plug-in is not beside the Bridge and no share is named to copy it from.
    <Fact>
    Public Sub AshraeViewerWithoutItsPlugInLoadsNothing()
        Dim host = NewHost()

        Assert.Equal(Result.Succeeded, host.RunCommand(Bridge, "Revit.GARRILOR.UpdateAshraeViewer"))
    End Sub

    Private Sub ForwardAll(host As RevitHost.HostSession, wrong As List(Of String))
        For Each line In Forwards
            Dim f = line.Split({" "c}, 4)
            Dim forwarded = Forward(host, f(0))
            If forwarded.Item1 <> Result.Cancelled OrElse forwarded.Item2 <> "2025" & f(1) & " " & f(2) & " " & f(3) Then wrong.Add(f(0) & ": " & forwarded.ToString())
        Next
        For Each line In AppForwards
            Dim f = line.Split(" "c)
            File.Delete(Calls)
            Dim command = Reflection.Assembly.LoadFrom(Bridge).CreateInstance("Revit.GARRILOR." & f(0))
            Dim r = command.GetType().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, command, New Object() {host.UIApplication})
            If CType(r, Result) <> Result.Cancelled OrElse File.ReadAllText(Calls) <> "2025" & f(1) & " " & f(2) Then wrong.Add(f(0))
        Next
    End Sub

End Class
