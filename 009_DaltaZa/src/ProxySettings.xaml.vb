''' <summary>
''' Proxy address, port, user and password for the downloads, kept in Updates2025.ini beside the
''' versions; WebFileDownloader reads them. An empty address means the system proxy.
''' </summary>
Public Class ProxySettings
    Dim UpdateIni As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\BradeRia Files\Updates\Updates2025.ini"

    Public Sub New()
        InitializeComponent()

        AddressTextBox.Text = FileRoutines.GetValueFromUpdateIni("ProxyAddress", UpdateIni)
        PortTextBox.Text = FileRoutines.GetValueFromUpdateIni("ProxyPort", UpdateIni)
        UserTextBox.Text = FileRoutines.GetValueFromUpdateIni("ProxyUser", UpdateIni)
        PasswordBox1.Password = FileRoutines.GetValueFromUpdateIni("ProxyPassword", UpdateIni)
    End Sub

    Private Sub OKButton_Click(sender As Object, e As RoutedEventArgs) Handles OKButton.Click
        ' The updater creates Updates2025.ini when it starts, before this window can be opened.
        FileRoutines.WriteValueToIni(UpdateIni, "ProxyAddress", AddressTextBox.Text.Trim)
        FileRoutines.WriteValueToIni(UpdateIni, "ProxyPort", PortTextBox.Text.Trim)
        FileRoutines.WriteValueToIni(UpdateIni, "ProxyUser", UserTextBox.Text.Trim)
        FileRoutines.WriteValueToIni(UpdateIni, "ProxyPassword", PasswordBox1.Password)
        DialogResult = True
    End Sub
End Class
