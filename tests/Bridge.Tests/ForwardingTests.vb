Imports System.CodeDom.Compiler
Imports Autodesk.Revit.UI
Imports RevitHost

' A ribbon click runs a Bridge command, which passes the licence gate and hands the command data on to the
' tool's class in the library beside the Bridge.
Public Class ForwardingTests

    Private Shared Function FindRoot() As String
        Dim dir = AppDomain.CurrentDomain.BaseDirectory
        Do Until File.Exists(Path.Combine(dir, "GARRILOR.slnx"))
            dir = Path.GetDirectoryName(dir)
        Loop
        Return dir
    End Function

    ' The Bridge in a folder of its own, beside a 2025AddIns.dll whose ShowSelection records the call it gets.
    Private Shared Function BridgeBesideRecordingAddIns(record As String) As String
        Dim folder = Path.Combine(Path.GetTempPath(), "bridge-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        File.Copy(Path.Combine(FindRoot(), "build", "2025Bridge.dll"), Path.Combine(folder, "2025Bridge.dll"))
        Dim source = "namespace Revit.GARRILOR { public class ShowSelection {" &
            " public Autodesk.Revit.UI.Result Execute(Autodesk.Revit.UI.ExternalCommandData revit, ref string message, Autodesk.Revit.DB.ElementSet elements) {" &
            " System.IO.File.WriteAllText(@""" & record & """, revit.Application.Application.VersionNumber + "" "" + (elements != null));" &
            " return Autodesk.Revit.UI.Result.Cancelled; } } }"
        Dim options As New CompilerParameters({GetType(ExternalCommandData).Assembly.Location}, Path.Combine(folder, "2025AddIns.dll"))
        Dim compiled = New Microsoft.CSharp.CSharpCodeProvider().CompileAssemblyFromSource(options, source)
        Assert.Empty(compiled.Errors.Cast(Of CompilerError).Where(Function(e) Not e.IsWarning))
        Return Path.Combine(folder, "2025Bridge.dll")
    End Function

    ' The tests run with a fresh home folder, so this first command starts the trial and shows its countdown.
    <Fact>
    Public Sub BridgeCommandPassesTheGateAndRunsTheToolBesideIt()
        Dim record = Path.GetTempFileName()
        File.Delete(record)
        Dim host As New HostSession With {.ManifestFolders = New List(Of String)}
        host.Start()

        Dim result = host.RunCommand(BridgeBesideRecordingAddIns(record), "Revit.GARRILOR.UpdateShowSelection")

        Assert.Equal(Result.Cancelled, result)
        Assert.Equal("2025 True", File.ReadAllText(record))
        Dim countdown = System.Windows.Forms.Application.OpenForms.Cast(Of System.Windows.Forms.Form)().Single(Function(f) f.Text = "BradeRia License is in Trial Mode")
        Assert.StartsWith("You have 30 days left in your trial", countdown.Controls.Cast(Of System.Windows.Forms.Control)().Single(Function(c) c.Text <> "").Text)
    End Sub

End Class
