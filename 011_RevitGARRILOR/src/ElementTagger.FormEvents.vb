Imports System.IO
Imports Autodesk.Revit.DB

Partial Public Class ElementTagger
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every listed control that changes placement, leader end, units, scale or the tag conditions
    ''' routes here, so any manual edit marks the settings as custom.
    ''' </summary>
    Private Sub SettingChanged(sender As Object, e As EventArgs) Handles CheckBox180degreeLimit.CheckedChanged, CheckBoxParametersAreDistanceType.CheckedChanged, CheckBoxSameSideLimit.CheckedChanged, CheckBoxScale.CheckedChanged,
            ComboBoxCompareOperator1.SelectedIndexChanged, ComboBoxCompareOperator2.SelectedIndexChanged, ComboBoxCompareOperator3.SelectedIndexChanged, ComboBoxCompareOperator4.SelectedIndexChanged,
            ComboBoxOffsetFrom.SelectedIndexChanged, ComboBoxOffsetXOperation.SelectedIndexChanged, ComboBoxOffsetYOperation.SelectedIndexChanged, ComboBoxOrientation.SelectedIndexChanged, ComboBoxUnits.SelectedIndexChanged,
            RadioButtonAttachedEnd.CheckedChanged, RadioButtonFreeEnd.CheckedChanged, TextBoxFactorX.TextChanged, TextBoxFactorY.TextChanged, TextBoxOffsetX.TextChanged, TextBoxOffsetY.TextChanged,
            TextBoxOffsetXParameter.TextChanged, TextBoxOffsetYParameter.TextChanged, TextBoxParam1.TextChanged, TextBoxParam2.TextChanged, TextBoxParam3.TextChanged, TextBoxParam4.TextChanged,
            TextBoxValueToCheck1.TextChanged, TextBoxValueToCheck2.TextChanged, TextBoxValueToCheck3.TextChanged, TextBoxValueToCheck4.TextChanged
        ' While DoneInitializing is False, as during form load or while a saved tag is copied into
        ' the controls, this call returns at once, so values set by code are not counted as edits.
        StartedCustomEdit()
    End Sub

    Private Sub TextBoxBaseScale_TextChanged(sender As Object, e As EventArgs) Handles TextBoxBaseScale.TextChanged
        ' A base scale typed here is kept: StartedCustomEdit fills in the view's scale only while no custom edit is active.
        If DoneInitializing Then LabelCustomActive.Visible = True
        StartedCustomEdit()
    End Sub

    Private Sub ComboBoxTagType_Leave(sender As Object, e As EventArgs) Handles ComboBoxTagType.Leave
        ' The typed text must equal a listed "[Family]Type" name exactly and with the same case,
        ' so "[Door Tag]standard" still shows the not-loaded warning when only "[Door
        ' Tag]Standard" is listed.
        LabelThisTagNotLoaded.Visible = Not ComboBoxTagType.Items.Contains(ComboBoxTagType.Text)
        StartedCustomEdit()
    End Sub

    ''' <summary>
    ''' Each scope button fires this both when it becomes checked and when it becomes unchecked, so
    ''' the link option always follows whichever button is checked now.
    ''' </summary>
    Private Sub ScopeChanged(sender As Object, e As EventArgs) Handles RadioButtonAllElements.CheckedChanged, RadioButtonAllInView.CheckedChanged, RadioButtonCurrentSelection.CheckedChanged, RadioButtonSelectMultipleViews.CheckedChanged
        ' Elements of linked models are gathered only when all elements are tagged.
        CheckBoxIncludeLinks.Enabled = RadioButtonAllElements.Checked
    End Sub

    ' Untagged elements have no tags to delete, so the two options exclude each other.
    Private Sub CheckBoxOnlyUntagged_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxOnlyUntagged.CheckedChanged
        If CheckBoxOnlyUntagged.Checked Then CheckBoxDeleteExistingTags.Checked = False
    End Sub

    Private Sub CheckBoxDeleteExistingTags_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxDeleteExistingTags.CheckedChanged
        ' Each handler acts only when its own box becomes checked, so unchecking the other box
        ' fires that box's handler without starting a loop.
        If CheckBoxDeleteExistingTags.Checked Then CheckBoxOnlyUntagged.Checked = False
    End Sub

    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        ' Read by the tagging loop at its next DoEvents.
        HasCancelled = True
    End Sub

    Private Sub ListBoxPresets_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBoxPresets.SelectedIndexChanged
        ' Rebuilding the tag list selects its first saved tag, and that selection fires
        ' CheckedListBoxTags_SelectedIndexChanged, so picking a preset also loads that tag's
        ' settings into the form.
        RefreshTagListFromSelectedPreset()
    End Sub

    ''' <summary>The selected tag of the selected presets fills the settings, which then show that tag rather than custom ones.</summary>
    Private Sub CheckedListBoxTags_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CheckedListBoxTags.SelectedIndexChanged
        ' The preset name and the visible description must both match. When several selected
        ' presets share a description, the first one in AllTagCreationProperties wins. The
        ' "<Current Selected Settings>" entry finds nothing unless a tag was saved under that
        ' text, and the form is then left as it is.
        Dim MyPreset As TagCreationProperty = AllTagCreationProperties.FirstOrDefault(Function(p) ListBoxPresets.SelectedItems.Contains(p.PresetName) And p.TagPresetDescription = CheckedListBoxTags.Text)
        If MyPreset Is Nothing Then Exit Sub
        ' The assignments below fire many change events. Clearing the flag makes them skip
        ' StartedCustomEdit. The old value is restored at the end, not forced to True, so a call
        ' made during form load stays in loading mode.
        Dim WasInitialized As Boolean = DoneInitializing
        DoneInitializing = False
        With MyPreset
            ComboBoxCategory.Text = .Category
            ComboBoxTagType.Text = .FamilyType
            ComboBoxOrientation.Text = .Orientation
            CheckBoxLeader.Checked = .HasLeader
            ' Any leader type other than exactly "Attached End", an empty field included, selects
            ' the free end.
            RadioButtonAttachedEnd.Checked = (.LeaderType = "Attached End")
            RadioButtonFreeEnd.Checked = Not RadioButtonAttachedEnd.Checked
            ComboBoxOffsetFrom.Text = .OffsetFrom
            ComboBoxUnits.Text = .OffsetUnits
            TextBoxOffsetX.Text = .OffsetX
            ComboBoxOffsetXOperation.Text = .OffsetXOperand
            TextBoxOffsetXParameter.Text = .OffsetXParameter
            TextBoxFactorX.Text = .XFactor
            TextBoxOffsetY.Text = .OffsetY
            ComboBoxOffsetYOperation.Text = .OffsetYOperand
            TextBoxOffsetYParameter.Text = .OffsetYParameter
            TextBoxFactorY.Text = .Yfactor
            CheckBoxRelativeRotation.Checked = .RelativeToRotation
            CheckBox180degreeLimit.Checked = .Rotation180DegreeLimit
            CheckBoxSameSideLimit.Checked = .RotationSameSideLimit
            CheckBoxParametersAreDistanceType.Checked = .ParametersAreDistanceType
            CheckBoxScale.Checked = .UseScaleFactor
            TextBoxBaseScale.Text = .BaseScaleFactor
            CheckBoxOnlyTagIf.Checked = .OnlyTagIf
            RadioButtonOR.Checked = .UseORforParams
            RadioButtonAND.Checked = Not .UseORforParams
            TextBoxParam1.Text = .Param1 : ComboBoxCompareOperator1.Text = .Param1Operator : TextBoxValueToCheck1.Text = .CompareValue1
            TextBoxParam2.Text = .Param2 : ComboBoxCompareOperator2.Text = .Param2Operator : TextBoxValueToCheck2.Text = .CompareValue2
            TextBoxParam3.Text = .Param3 : ComboBoxCompareOperator3.Text = .Param3Operator : TextBoxValueToCheck3.Text = .CompareValue3
            TextBoxParam4.Text = .Param4 : ComboBoxCompareOperator4.Text = .Param4Operator : TextBoxValueToCheck4.Text = .CompareValue4
        End With
        ' The tag type is looked up from the preset itself rather than from the combo text. The
        ' custom label is hidden because the form now shows a saved tag.
        LabelThisTagNotLoaded.Visible = GetTagIDFromLoadedTags(MyPreset) Is Nothing
        LabelCustomActive.Visible = False
        DoneInitializing = WasInitialized
    End Sub

    Private Sub ButtonCheckAll_Click(sender As Object, e As EventArgs) Handles ButtonCheckAll.Click
        ' Index 0 is the "<Current Selected Settings>" entry, so checking all includes the current
        ' settings along with every saved tag.
        For J = 0 To CheckedListBoxTags.Items.Count - 1
            CheckedListBoxTags.SetItemChecked(J, True)
        Next
    End Sub

    Private Sub ButtonCheckNone_Click(sender As Object, e As EventArgs) Handles ButtonCheckNone.Click
        For J = 0 To CheckedListBoxTags.Items.Count - 1
            CheckedListBoxTags.SetItemChecked(J, False)
        Next
    End Sub

    ''' <summary>
    ''' Saves the current settings as a tag of a preset (both named by the user); a tag of the same
    ''' description in that preset is replaced.
    ''' </summary>
    Private Sub ButtonSaveToPreset_Click(sender As Object, e As EventArgs) Handles ButtonSaveToPreset.Click
        ' The selected preset is offered as the default name, except "<None>", which gives an
        ' empty default so the placeholder is not saved as a name.
        Dim PresetName As String = InputBox("Preset Name:", "Save Settings to a Preset", If(ListBoxPresets.Text = "<None>", "", ListBoxPresets.Text))
        ' InputBox also returns an empty string on Cancel, so cancelling either prompt stops the
        ' save.
        If PresetName = "" Then Exit Sub
        Dim Description As String = InputBox("Tag Description:", "Save Settings to a Preset", ComboBoxTagType.Text)
        If Description = "" Then Exit Sub
        ' Removing first keeps each preset-name-plus-description pair unique. For example, saving
        ' "Doors"/"Main" twice leaves one entry, while "Main" under another preset is untouched.
        AllTagCreationProperties.RemoveAll(Function(p) p.PresetName = PresetName And p.TagPresetDescription = Description)
        ' Leader end is stored as one of the two strings that the loader and
        ' CheckedListBoxTags_SelectedIndexChanged compare against.
        AllTagCreationProperties.Add(New TagCreationProperty With {.PresetName = PresetName, .TagPresetDescription = Description,
            .Category = ComboBoxCategory.Text, .FamilyType = ComboBoxTagType.Text, .Orientation = ComboBoxOrientation.Text, .HasLeader = CheckBoxLeader.Checked,
            .LeaderType = If(RadioButtonAttachedEnd.Checked, "Attached End", "Free End"), .OffsetFrom = ComboBoxOffsetFrom.Text, .OffsetUnits = ComboBoxUnits.Text,
            .OffsetX = TextBoxOffsetX.Text, .OffsetXOperand = ComboBoxOffsetXOperation.Text, .OffsetXParameter = TextBoxOffsetXParameter.Text, .XFactor = TextBoxFactorX.Text,
            .OffsetY = TextBoxOffsetY.Text, .OffsetYOperand = ComboBoxOffsetYOperation.Text, .OffsetYParameter = TextBoxOffsetYParameter.Text, .Yfactor = TextBoxFactorY.Text,
            .RelativeToRotation = CheckBoxRelativeRotation.Checked, .Rotation180DegreeLimit = CheckBox180degreeLimit.Checked, .RotationSameSideLimit = CheckBoxSameSideLimit.Checked,
            .ParametersAreDistanceType = CheckBoxParametersAreDistanceType.Checked, .UseScaleFactor = CheckBoxScale.Checked, .BaseScaleFactor = TextBoxBaseScale.Text,
            .OnlyTagIf = CheckBoxOnlyTagIf.Checked, .UseORforParams = RadioButtonOR.Checked,
            .Param1 = TextBoxParam1.Text, .Param1Operator = ComboBoxCompareOperator1.Text, .CompareValue1 = TextBoxValueToCheck1.Text,
            .Param2 = TextBoxParam2.Text, .Param2Operator = ComboBoxCompareOperator2.Text, .CompareValue2 = TextBoxValueToCheck2.Text,
            .Param3 = TextBoxParam3.Text, .Param3Operator = ComboBoxCompareOperator3.Text, .CompareValue3 = TextBoxValueToCheck3.Text,
            .Param4 = TextBoxParam4.Text, .Param4Operator = ComboBoxCompareOperator4.Text, .CompareValue4 = TextBoxValueToCheck4.Text})
        ' The new tag appears in the lists only after the write and read-back, and the named
        ' preset is then selected.
        SavePresetsAndShow(PresetName)
    End Sub

    Private Sub RenameButton_Click(sender As Object, e As EventArgs) Handles RenameButton.Click
        Dim OldName As String = ListBoxPresets.Text
        ' With several presets selected, Text gives only the first selected one.
        If OldName = "" Or OldName = "<None>" Then Exit Sub
        Dim NewName As String = InputBox("New Preset Name:", "Rename Preset", OldName)
        If NewName = "" Then Exit Sub
        ' A new name that is already in use puts both presets' tags under that one name.
        For Each MyPreset In AllTagCreationProperties.Where(Function(p) p.PresetName = OldName)
            MyPreset.PresetName = NewName
        Next
        SavePresetsAndShow(NewName)
    End Sub

    Private Sub DeleteTemplateButton_Click(sender As Object, e As EventArgs) Handles DeleteTemplateButton.Click
        If MsgBox("Delete the selected presets and all their tags?", MsgBoxStyle.YesNo, "Delete Presets") <> MsgBoxResult.Yes Then Exit Sub
        ' Every tag of every selected preset goes. A selected "<None>" matches no tag.
        AllTagCreationProperties.RemoveAll(Function(p) ListBoxPresets.SelectedItems.Contains(p.PresetName))
        SavePresetsAndShow("<None>")
    End Sub

    ''' <summary>Removes the selected tag from the selected presets (a preset left without tags is gone).</summary>
    Private Sub DeleteFromSourceButton_Click(sender As Object, e As EventArgs) Handles DeleteFromSourceButton.Click
        ' The description is removed from all selected presets at once, not only from the one it
        ' was listed under.
        AllTagCreationProperties.RemoveAll(Function(p) ListBoxPresets.SelectedItems.Contains(p.PresetName) And p.TagPresetDescription = CheckedListBoxTags.Text)
        ' If that tag was its preset's last one, the name is no longer read back, and the preset
        ' list falls back to its first item.
        SavePresetsAndShow(ListBoxPresets.Text)
    End Sub

    ''' <summary>Writes the presets to the templates file, then reads them back into the lists.</summary>
    Private Sub SavePresetsAndShow(PresetNameToSelect As String)
        ' If the write fails, only a dialog is shown. The read-back then shows what is on disk, so
        ' edits that were not written drop out of the lists.
        WriteTextFileFromPresets()
        ReadElementTaggerPresetsFromTextFile(CurrentTemplateFileBox.Text)
        ' Reading rebuilds ListOfPresetNames before the selection is set, and the tag list depends
        ' on that selection, so these calls must run in this order.
        SetListBoxesFromPresets(PresetNameToSelect)
        RefreshTagListFromSelectedPreset()
    End Sub

    Private Sub TemplateBrowseButton_Click(sender As Object, e As EventArgs) Handles TemplateBrowseButton.Click
        Dim MyDialog As New OpenFileDialog With {.Filter = "Text files (*.txt)|*.txt", .InitialDirectory = FolderFromFileName(CurrentTemplateFileBox.Text)}
        If MyDialog.ShowDialog() <> DialogResult.OK Then Exit Sub
        ' A file picked before is not added twice. Changing the selection fires
        ' CurrentTemplateFileBox_SelectedIndexChanged, which loads the file; reselecting the
        ' current item fires nothing.
        If Not CurrentTemplateFileBox.Items.Contains(MyDialog.FileName) Then CurrentTemplateFileBox.Items.Add(MyDialog.FileName)
        CurrentTemplateFileBox.SelectedItem = MyDialog.FileName
    End Sub

    ''' <summary>
    ''' Another templates file: its presets are listed, and the settings keep it as the templates file and
    ''' the one left as the previous file (read back when the form opens).
    ''' </summary>
    Private Sub CurrentTemplateFileBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CurrentTemplateFileBox.SelectedIndexChanged
        ' Nothing is done during form load, or when the chosen file is already the templates file,
        ' so filling the box at startup does not rewrite the settings.
        If DoneInitializing = False Or CurrentTemplateFileBox.Text = MyTemplatesFilePath Then Exit Sub
        Dim settingsfile As String = BradeRiaFilesPath + "RFSettings.ini"
        ' A path inside the profile folder is saved with "%UserProfile%" in its place. Replace is
        ' case-sensitive, so a path whose casing differs from this folder is stored in full.
        Dim CurrentMyDocsPath As String = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
        ' The old path is written as the previous file before MyTemplatesFilePath changes, so the
        ' two settings end up holding the old file and the new one.
        FileRoutines.WriteorCreateValueAndIni(settingsfile, "ElementTaggerTemplatePreviousPath", MyTemplatesFilePath.Replace(CurrentMyDocsPath, "%UserProfile%"))
        MyTemplatesFilePath = CurrentTemplateFileBox.Text
        FileRoutines.WriteorCreateValueAndIni(settingsfile, "ElementTaggerTemplatePath", MyTemplatesFilePath.Replace(CurrentMyDocsPath, "%UserProfile%"))
        ' The new file's presets replace the old ones in memory, and "<None>" is selected because
        ' the old preset names may not exist in it.
        ReadElementTaggerPresetsFromTextFile(MyTemplatesFilePath)
        SetListBoxesFromPresets("<None>")
        RefreshTagListFromSelectedPreset()
    End Sub

    Private Sub WatchVideoButton_Click(sender As Object, e As EventArgs) Handles WatchVideoButton.Click
        ' Process.Start opens the address through the shell's default handler. Any failure falls
        ' back to a message telling the user to visit the site by hand.
        Try
            Process.Start("https://www.zenvarexprojects.com")
        Catch ex As Exception
            MsgBox("Unable to open video.  Please go to www.zenvarexprojects.com and click on the video link.", , "Web error")
        End Try
    End Sub

End Class
