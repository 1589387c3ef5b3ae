Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

#Region "Insert Views Presets and Worksets Handlers"

    Private Sub RadioButtonPresets_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonPresets.CheckedChanged
        ' RadioButtonRVTFile's handler shows and hides the controls of both modes.
        If RadioButtonPresets.Checked And DoneInitializing Then RefreshViewsListFromSelectedPreset()
    End Sub

    Private Sub ListBoxInsertViewsPresets_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBoxInsertViewsPresets.SelectedIndexChanged
        If DoneInitializing Then RefreshViewsListFromSelectedPreset()
    End Sub

    ''' <summary>
    ''' Only checking the box acts. Unchecking neither reverts the converted paths nor clears the
    ''' red rows, and nothing runs while the form is still initializing.
    ''' </summary>
    Private Sub CheckBoxConvertPathAndVersion_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxConvertPathAndVersion.CheckedChanged
        If Not DoneInitializing Or Not CheckBoxConvertPathAndVersion.Checked Then Exit Sub
        ConvertInsertViewsDataGridPathsAndVersions(True)
        MarkMissingFileRowsRed()
    End Sub

    Private Sub RenameButton_Click(sender As Object, e As EventArgs) Handles RenameButton.Click
        Dim OldName As String = ListBoxInsertViewsPresets.Text
        ' An empty selection or "<None>" means there is no preset to rename.
        If OldName = "" Or OldName = "<None>" Then Exit Sub
        Dim SPSave As New SPTemplateSave(ListOfPresetNames)
        SPSave.Text = "Rename Preset"
        SPSave.Label1.Text = "Enter new name for preset " & OldName & ":"
        SPSave.ShowDialog()
        ' An empty name from the dialog leaves every preset as it is.
        If SPSave.SelectedName = "" Then Exit Sub
        ' Every entry carrying the old preset name is renamed, not just the first, and each one is
        ' written back at its index.
        For Index As Integer = 0 To AllInsertViewsProperties.Count - 1
            Dim IVP As InsertViewsProperty = AllInsertViewsProperties(Index)
            If IVP.PresetName = OldName Then IVP.PresetName = SPSave.SelectedName : AllInsertViewsProperties(Index) = IVP
        Next
        SavePresetsAndShow(SPSave.SelectedName)
    End Sub

    Private Sub DeletePresetButton_Click(sender As Object, e As EventArgs) Handles DeletePresetButton.Click
        ' Any answer other than Yes cancels the delete.
        If MsgBox("Delete the selected presets?", MsgBoxStyle.YesNo, "Delete Presets") <> MsgBoxResult.Yes Then Exit Sub
        ' Several presets can go at once: an entry is removed when its preset name is any of the
        ' selected list items.
        AllInsertViewsProperties.RemoveAll(Function(p) ListBoxInsertViewsPresets.SelectedItems.Contains(p.PresetName))
        SavePresetsAndShow("<None>")
    End Sub

    ''' <summary>Removes the views selected in the list from the selected presets (a preset left without views is gone).</summary>
    Private Sub DeleteFromSourceButton_Click(sender As Object, e As EventArgs) Handles DeleteFromSourceButton.Click
        ' Each selected row becomes one key of cells 0, 1 and 2 joined by tabs. For example,
        ' "Level 1", "FloorPlan" and "C:\m.rvt" give "Level 1<tab>FloorPlan<tab>C:\m.rvt". The key
        ' must use the same order as the ViewName, ViewType and ModelPath key built below.
        Dim SelectedViews = DataGridInsertViewList.SelectedRows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(0).Value & vbTab & r.Cells(1).Value & vbTab & r.Cells(2).Value).ToList
        ' An entry is removed only when its preset is selected and its view key matches, so the
        ' same view in an unselected preset stays.
        AllInsertViewsProperties.RemoveAll(Function(p) ListBoxInsertViewsPresets.SelectedItems.Contains(p.PresetName) And SelectedViews.Contains(p.ViewName & vbTab & p.ViewType & vbTab & p.ModelPath))
        SavePresetsAndShow(ListBoxInsertViewsPresets.Text)
    End Sub

    ''' <summary>Writes the presets to the presets file, then reads them back into the lists.</summary>
    Private Sub SavePresetsAndShow(PresetNameToSelect As String)
        WriteTextFileFromPresets()
        ReadPresetsFromTextFile(CurrentPresetsFileBox.Text)
        ' The flag is off while the lists are filled, so their change handlers skip their own
        ' refresh. The single refresh below then runs once.
        DoneInitializing = False
        SetListBoxesFromPresets(PresetNameToSelect)
        DoneInitializing = True
        RefreshViewsListFromSelectedPreset()
    End Sub

    Private Sub PresetsFileBrowseButton_Click(sender As Object, e As EventArgs) Handles PresetsFileBrowseButton.Click
        ' CheckFileExists False lets the user name a presets file that does not exist yet.
        Dim MyDialog As New OpenFileDialog With {.Filter = "Text files (*.txt)|*.txt", .CheckFileExists = False}
        If MyDialog.ShowDialog() <> DialogResult.OK Then Exit Sub
        ' Each path is listed once. Setting SelectedItem raises SelectedIndexChanged when the
        ' selection changes, and that handler switches to the file.
        If Not CurrentPresetsFileBox.Items.Contains(MyDialog.FileName) Then CurrentPresetsFileBox.Items.Add(MyDialog.FileName)
        CurrentPresetsFileBox.SelectedItem = MyDialog.FileName
    End Sub

    ''' <summary>
    ''' Another presets file: its presets are listed, and the settings keep it as the presets file and
    ''' the one left as the previous file (read back when the form opens).
    ''' </summary>
    Private Sub CurrentPresetsFileBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CurrentPresetsFileBox.SelectedIndexChanged
        ' Choosing the current file again writes nothing.
        If DoneInitializing = False Or CurrentPresetsFileBox.Text = MyTemplatesFilePath Then Exit Sub
        Dim settingsfile As String = BradeRiaFilesPath & "RFSettings.ini"
        Dim HomeFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
        ' The previous path is saved before MyTemplatesFilePath is replaced, so it holds the old
        ' file. The home folder is stored as %UserProfile%, so C:\Users\name\p.txt is written as
        ' %UserProfile%\p.txt.
        FileRoutines.WriteorCreateValueAndIni(settingsfile, "InsertViewsTemplatePreviousPath", MyTemplatesFilePath.Replace(HomeFolder, "%UserProfile%"))
        MyTemplatesFilePath = CurrentPresetsFileBox.Text
        FileRoutines.WriteorCreateValueAndIni(settingsfile, "InsertViewsTemplatePath", MyTemplatesFilePath.Replace(HomeFolder, "%UserProfile%"))
        ReadPresetsFromTextFile(MyTemplatesFilePath)
        DoneInitializing = False
        SetListBoxesFromPresets("<None>")
        DoneInitializing = True
        RefreshViewsListFromSelectedPreset()
    End Sub

    Private Sub WorksetsDataGridView_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles WorksetsDataGridView.CellEnter
        If Not DoneInitializing Then Exit Sub
        ' Entering a single cell with no whole row selected starts editing at once.
        ' BeginEdit(True) selects the cell's text.
        If WorksetsDataGridView.SelectedRows.Count = 0 And WorksetsDataGridView.SelectedCells.Count = 1 Then WorksetsDataGridView.BeginEdit(True)
    End Sub

    Private Sub WorksetsDataGridView_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles WorksetsDataGridView.CellValueChanged
        ' Header cells report index -1, and changes made while the grid is being filled are not
        ' marked.
        If Not DoneInitializing Or e.RowIndex < 0 Or e.ColumnIndex < 0 Then Exit Sub
        ' Red text marks the cell for Apply Changes (a new name creates a workset, a changed one renames it).
        WorksetsDataGridView.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.ForeColor = System.Drawing.Color.Red
        WorksetsDiscardButton.BackColor = System.Drawing.Color.LightPink
        WorksetsApplyChangesButton.BackColor = System.Drawing.Color.LightGreen
    End Sub

    Private Sub WorksetsDataGridView_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles WorksetsDataGridView.DataError
        ' Handling the event hides the grid's default error dialog for a bad value, and
        ' ThrowException False keeps the error from being raised.
        e.ThrowException = False
    End Sub

    Private Sub WorksetsDataGridView_RowHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles WorksetsDataGridView.RowHeaderMouseClick
        ' A pending edit is committed before the row header click selects the row.
        WorksetsDataGridView.EndEdit()
        WorksetsDataGridView.Focus()
    End Sub

    ''' <summary>The grids are listed again from the models (as when the tab is opened), which drops the red edits.</summary>
    Private Sub WorksetsDiscardButton_Click(sender As Object, e As EventArgs) Handles WorksetsDiscardButton.Click
        ' The tab handler is called directly to reload the grids.
        TabControl1_SelectedIndexChanged(TabControl1, e)
        ' Color.Empty returns both buttons to their default colour, undoing the highlight set when
        ' a cell changed.
        WorksetsDiscardButton.BackColor = System.Drawing.Color.Empty
        WorksetsApplyChangesButton.BackColor = System.Drawing.Color.Empty
    End Sub

#End Region

End Class
