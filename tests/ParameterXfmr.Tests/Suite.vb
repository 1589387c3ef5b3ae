Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports RevitHost

' The tests share the licence state (Mono's registry), the current directory and the host's pick answers,
' so they run one at a time, on one thread (a window's messages, and those Mono's synchronization context posts,
' go to the thread that made it).
<Assembly: CollectionBehavior(DisableTestParallelization:=True, MaxParallelThreads:=1)>

' The Model Manager / Parameter Transformer runs as the ribbon runs it (FormTests in FilterTests.vb: the Bridge's
' Updateparametermodifier on a model opened in the host, the form driven through its controls while it is open).
Module Suite

    Public ReadOnly Machine As String = MakeMachine()

    Private Function MakeMachine() As String
        Dim folder = Path.Combine(Path.GetTempPath(), "pxfmr-" & Guid.NewGuid().ToString("N"))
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

    ''' <summary>Answers Mono's file dialog with this path (its editable plain combo box is the file name).</summary>
    Public Sub ChooseFile(dialog As Form, file As String)
        dialog.Controls.OfType(Of ComboBox).First(Function(x) x.GetType() Is GetType(ComboBox) AndAlso x.DropDownStyle = ComboBoxStyle.DropDown).Text = file
        dialog.Controls.OfType(Of Button).First(Function(b) b.Text = "Save" OrElse b.Text = "Open").PerformClick()
    End Sub

End Module
