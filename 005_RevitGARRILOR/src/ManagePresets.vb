''' <summary>
''' The Parameter Transformer's category presets, kept in Documents\BradeRia Files\RFSettings.ini as
''' "[ParameterTransformerPreset_Name]=Name, categories (";"-separated), include filter, run filter, filter
''' parameter, compare type, filter value, Type/Instance/Either", tab-separated, as SetFieldsFromPresetName reads
''' them. Save writes the fields as a preset (a preset of the same name is replaced); a preset picked in the list
''' is shown in the fields; Delete removes it.
''' </summary>
Public Class ManagePresets

    Private ReadOnly SettingsFile As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\BradeRia Files\RFSettings.ini"
    Private Const PresetKey As String = "ParameterTransformerPreset_"

    Private Sub ManagePresets_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        RefreshPresetsList()
    End Sub

    Private Sub RefreshPresetsList()
        ' The list is cleared first, so calling this again after a save or delete does not
        ' duplicate entries.
        PresetsListBox.Items.Clear()
        ' With no settings file yet, the list stays empty.
        If Not IO.File.Exists(SettingsFile) Then Exit Sub
        For Each SettingsLine In IO.File.ReadAllLines(SettingsFile)
            ' Each preset name starts at index 28, just after "[" plus the 27-character key, and
            ' runs up to the first "]=". For example, "[ParameterTransformerPreset_Duct]=..."
            ' gives "Duct". The > 28 test skips lines whose name would be empty.
            If SettingsLine.StartsWith("[" & PresetKey) AndAlso SettingsLine.IndexOf("]=") > 28 Then
                PresetsListBox.Items.Add(SettingsLine.Substring(28, SettingsLine.IndexOf("]=") - 28))
            End If
        Next
    End Sub

    Private Sub PresetsListBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles PresetsListBox.SelectedIndexChanged
        If PresetsListBox.SelectedItem Is Nothing Then Exit Sub
        ' The stored value is split on tabs into the eight fields that the save handler writes.
        Dim Fields As String() = Split(FileRoutines.ReadValueFromIni(PresetKey & PresetsListBox.SelectedItem, SettingsFile), vbTab)
        ' A value with fewer than eight fields is ignored, and the fields already on the form are
        ' left as they are.
        If Fields.Length < 8 Then Exit Sub
        TemplateNameTextBox.Text = PresetsListBox.SelectedItem
        CategoriesListBox.Items.Clear()
        For Each CategoryName In Fields(1).Split(";"c)
            If CategoryName <> "" Then CategoriesListBox.Items.Add(CategoryName)
        Next
        IncludeParameterFilterCheckBox.Checked = Fields(2) = "True"
        RunFilterCheckBox.Checked = Fields(3) = "True"
        FilterParameterTextBox.Text = Fields(4)
        FilterByCompareTypeComboBox.Text = Fields(5)
        FilterByValueTextBox.Text = Fields(6)
        FilterByTypeRadioButton.Checked = Fields(7) = "Type"
        FilterByInstanceRadioButton.Checked = Fields(7) = "Instance"
        ' Any stored value other than "Type" or "Instance" selects Either.
        FilterByEitherRadioButton.Checked = Fields(7) <> "Type" And Fields(7) <> "Instance"
    End Sub

    Private Sub SavePresetButton_Click(sender As Object, e As EventArgs) Handles SavePresetButton.Click
        ' The name ends at the first "]=" when read back, so it may not hold one.
        If TemplateNameTextBox.Text.Trim = "" Or TemplateNameTextBox.Text.Contains("]=") Then
            MsgBox("Please enter a name for the preset.", vbOKOnly, "Preset Name")
            Exit Sub
        End If
        If CategoriesListBox.Items.Count < 1 Then
            MsgBox("A preset needs at least one category.", vbOKOnly, "Specify Categories")
            Exit Sub
        End If
        Dim SubSelection As String = If(FilterByTypeRadioButton.Checked, "Type", If(FilterByInstanceRadioButton.Checked, "Instance", "Either"))
        ' The name is trimmed before it forms the key, so " Duct " is saved as "Duct".
        Dim Fields As String() = {TemplateNameTextBox.Text.Trim, String.Join(";", CategoriesListBox.Items.Cast(Of String)),
            IncludeParameterFilterCheckBox.Checked.ToString, RunFilterCheckBox.Checked.ToString, FilterParameterTextBox.Text,
            FilterByCompareTypeComboBox.Text, FilterByValueTextBox.Text, SubSelection}
        ' This creates the settings folder if it is missing, so the first save has somewhere to
        ' write.
        My.Computer.FileSystem.CreateDirectory(IO.Path.GetDirectoryName(SettingsFile))
        FileRoutines.WriteorCreateValueAndIni(SettingsFile, PresetKey & Fields(0), String.Join(vbTab, Fields))
        ' Setting DialogResult closes the form when it is shown modally.
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub DeletePresetButton_Click(sender As Object, e As EventArgs) Handles DeletePresetButton.Click
        If PresetsListBox.SelectedItem Is Nothing Then Exit Sub
        ' The match includes "]=", so deleting "A" does not also remove "AB". All lines with that
        ' exact key are dropped.
        Dim KeptLines = IO.File.ReadAllLines(SettingsFile).Where(Function(l) Not l.StartsWith("[" & PresetKey & PresetsListBox.SelectedItem & "]=")).ToArray
        ' The file is rewritten as UTF-16.
        IO.File.WriteAllLines(SettingsFile, KeptLines, System.Text.Encoding.Unicode)
        RefreshPresetsList()
    End Sub

End Class
