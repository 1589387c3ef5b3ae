''' <summary>
''' Customize Toolbar (ConfigureToolbar): shows the settings the ribbon reads from
''' Documents\BradeRia Files\RFSettings.ini at start (ToolBarName, UseNetworkSettings,
''' NetworkSettingsFilePath and the ShowButton_* keys) and saves them there. The ribbon is built
''' once at start, so the changes take effect when Revit restarts.
''' </summary>
Public Class RFOptionsForm
    Inherits System.Windows.Forms.Form

    ' The ShowButton_* keys GARRILORRibbon.CreateGARRILORRibbon reads; only "False" hides a button.
    Private ReadOnly ButtonKeys As String() = {"ParameterTransformer", "3DSections", "ParameterScheduler", "ProjectSetup",
        "ParameterLinker", "DraftXL", "ElementTag", "QuickClash", "ProjectFolder", "ExportRVTNWC", "RFAutomator", "RunCS",
        "RayCastTools", "ZoomSelection", "OpenCADLink", "Circuiting", "FreeMove", "SpaceAndZoneTools", "GetUpdates", "Licensing"}

    ''' <summary>
    ''' FolderPath ends in a backslash so the file name can be appended directly; both paths are
    ''' fixed when the form is built, so Load and Save always use the per-user file under
    ''' MyDocuments.
    ''' </summary>
    Private FolderPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\BradeRia Files\"
    Private IniFilePath As String = FolderPath & "RFSettings.ini"

    Friend ToolBarNameBox As New TextBox
    Friend UseNetworkSettingsBox As New CheckBox
    Friend NetworkSettingsFilePathBox As New TextBox
    ''' <summary>
    ''' Item i of this list stands for ButtonKeys(i): Load and Save both match them by position, so
    ''' sorting or inserting items would write each check to the wrong ShowButton_ key.
    ''' </summary>
    Friend ShowButtonsList As New CheckedListBox
    Friend WithEvents SaveButton As New Button
    Friend WithEvents CancelButton1 As New Button

    Public Sub New()
        Me.Text = "Customize Toolbar"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ClientSize = New Size(420, 560)
        ToolBarNameBox.Name = "ToolBarNameBox"
        UseNetworkSettingsBox.Name = "UseNetworkSettingsBox"
        NetworkSettingsFilePathBox.Name = "NetworkSettingsFilePathBox"
        ShowButtonsList.Name = "ShowButtonsList"
        SaveButton.Name = "SaveButton"
        CancelButton1.Name = "CancelButton1"
        Dim Layout As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 1, .Padding = New Padding(10)}
        Layout.Controls.Add(New Label With {.Text = "Toolbar (tab) name:", .AutoSize = True})
        ToolBarNameBox.Width = 390
        Layout.Controls.Add(ToolBarNameBox)
        UseNetworkSettingsBox.Text = "Use network settings file:"
        UseNetworkSettingsBox.AutoSize = True
        Layout.Controls.Add(UseNetworkSettingsBox)
        NetworkSettingsFilePathBox.Width = 390
        Layout.Controls.Add(NetworkSettingsFilePathBox)
        Layout.Controls.Add(New Label With {.Text = "Show buttons:", .AutoSize = True})
        ShowButtonsList.CheckOnClick = True
        ShowButtonsList.Size = New Size(390, 330)
        ' The items are added here in the constructor, before Load runs, because Load checks them
        ' by index and SetItemChecked needs the item to exist.
        ShowButtonsList.Items.AddRange(ButtonKeys)
        Layout.Controls.Add(ShowButtonsList)
        Layout.Controls.Add(New Label With {.Text = "Changes take effect when Revit restarts.", .AutoSize = True})
        Dim Buttons As New FlowLayoutPanel With {.AutoSize = True}
        SaveButton.Text = "Save"
        CancelButton1.Text = "Cancel"
        Buttons.Controls.Add(SaveButton)
        Buttons.Controls.Add(CancelButton1)
        Layout.Controls.Add(Buttons)
        Me.Controls.Add(Layout)
        ' Enter runs SaveButton_Click and Escape runs CancelButton1_Click.
        Me.AcceptButton = SaveButton
        Me.CancelButton = CancelButton1
    End Sub

    Private Sub RFOptionsForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ToolBarNameBox.Text = FileRoutines.GetValueFromUpdateIni("ToolBarName", IniFilePath)
        ' An empty value falls back to the tab name "BradeRia", so a first run, with no ini yet,
        ' shows that name.
        If ToolBarNameBox.Text = "" Then ToolBarNameBox.Text = "BradeRia"
        ' Only the text "true" in any letter case checks the box; an empty or missing value leaves
        ' it unchecked. Save writes Boolean.ToString, "True" or "False", which reads back
        ' correctly.
        UseNetworkSettingsBox.Checked = FileRoutines.GetValueFromUpdateIni("UseNetworkSettings", IniFilePath).ToLower = "true"
        NetworkSettingsFilePathBox.Text = FileRoutines.GetValueFromUpdateIni("NetworkSettingsFilePath", IniFilePath)
        For i As Integer = 0 To ButtonKeys.Length - 1
            ' The default is the reverse of the line above: a button stays checked unless its
            ' value is "false" in any case. For example, ShowButton_QuickClash=False unchecks
            ' QuickClash, while an empty value or "no" keeps it checked.
            ShowButtonsList.SetItemChecked(i, FileRoutines.GetValueFromUpdateIni("ShowButton_" & ButtonKeys(i), IniFilePath).ToLower <> "false")
        Next
    End Sub

    Private Sub SaveButton_Click(sender As Object, e As EventArgs) Handles SaveButton.Click
        Try
            ' The folder is created first so the ini can be created on a first save;
            ' CreateDirectory does nothing when the folder already exists.
            System.IO.Directory.CreateDirectory(FolderPath)
            ' A blank name is saved as "", which Load shows again as "BradeRia".
            FileRoutines.WriteorCreateValueAndIni(IniFilePath, "ToolBarName", ToolBarNameBox.Text.Trim)
            FileRoutines.WriteorCreateValueAndIni(IniFilePath, "UseNetworkSettings", UseNetworkSettingsBox.Checked.ToString)
            FileRoutines.WriteorCreateValueAndIni(IniFilePath, "NetworkSettingsFilePath", NetworkSettingsFilePathBox.Text.Trim)
            For i As Integer = 0 To ButtonKeys.Length - 1
                ' Every key is written as "True" or "False" on each save, so after one save the
                ' file holds a ShowButton_ entry for all the listed buttons.
                FileRoutines.WriteorCreateValueAndIni(IniFilePath, "ShowButton_" & ButtonKeys(i), ShowButtonsList.GetItemChecked(i).ToString)
            Next
            MsgBox("Settings saved. They take effect when Revit restarts.", MsgBoxStyle.OkOnly, "Customize Toolbar")
            ' DialogResult OK is set only after every write has succeeded, so a caller using
            ' ShowDialog can tell a save from a cancel. An exception skips straight to Catch and
            ' leaves the form open.
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Catch ex As Exception
            ' The form stays open with the user's edits so the save can be retried; keys written
            ' before the failure are already in the file.
            MsgBox("Unable to save settings to " & IniFilePath & ": " & ex.Message, MsgBoxStyle.OkOnly, "Customize Toolbar")
        End Try
    End Sub

    Private Sub CancelButton1_Click(sender As Object, e As EventArgs) Handles CancelButton1.Click
        ' Closes without writing anything; when shown with ShowDialog the result is Cancel, and
        ' the ini is unchanged.
        Me.Close()
    End Sub

End Class
