' Stand-in for the host program's entry point (Revit.exe): shows the main window, starts the session (so a
' window an add-in shows at start stands above it), and opens a model file given on the command line.
Public Module Program
    <STAThread>
    Public Sub Main(args As String())
        System.Windows.Forms.Application.EnableVisualStyles()
        Dim session As New HostSession()
        Dim form As New MainForm(session)
        form.Show()
        session.Start()
        form.RefreshAll()
        Dim model = args.FirstOrDefault(Function(a) Not a.StartsWith("-"))
        If model IsNot Nothing Then form.OpenModel(model)
        System.Windows.Forms.Application.Run(form)
    End Sub
End Module
