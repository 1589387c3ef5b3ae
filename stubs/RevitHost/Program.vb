' Stand-in for the host program's entry point (Revit.exe): starts the session, opens a model file given on
' the command line, and shows the main window.
Public Module Program
    <STAThread>
    Public Sub Main(args As String())
        System.Windows.Forms.Application.EnableVisualStyles()
        Dim session As New HostSession()
        Dim form As New MainForm(session)
        session.Start()
        form.RefreshAll()
        Dim model = args.FirstOrDefault(Function(a) Not a.StartsWith("-"))
        If model IsNot Nothing Then form.OpenModel(model)
        System.Windows.Forms.Application.Run(form)
    End Sub
End Module
