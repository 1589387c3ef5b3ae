Partial Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart3()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(ParameterXfmrForm))
        EnableDataValidationCheckbox.Enabled = False
        EnableDataValidationCheckbox.Location = New Point(5, 463)
        EnableDataValidationCheckbox.Margin = New Padding(4, 3, 4, 3)
        EnableDataValidationCheckbox.Name = "EnableDataValidationCheckbox"
        EnableDataValidationCheckbox.Size = New Size(205, 19)
        EnableDataValidationCheckbox.TabIndex = 47
        EnableDataValidationCheckbox.Text = "Enable Excel Drop Downs (Slower)"
        EnableDataValidationCheckbox.UseVisualStyleBackColor = True
        EnableDataValidationCheckbox.Visible = False
        ClearParamToUseButton.Anchor = CType((AnchorStyles.Bottom Or AnchorStyles.Left), AnchorStyles)
        ClearParamToUseButton.Location = New Point(266, 414)
        ClearParamToUseButton.Margin = New Padding(4, 3, 4, 3)
        ClearParamToUseButton.Name = "ClearParamToUseButton"
        ClearParamToUseButton.Size = New Size(85, 27)
        ClearParamToUseButton.TabIndex = 43
        ClearParamToUseButton.TabStop = False
        ClearParamToUseButton.Text = "Reset"
        ClearParamToUseButton.UseVisualStyleBackColor = True
        EditExistingButton.Location = New Point(370, 58)
        EditExistingButton.Margin = New Padding(4, 3, 4, 3)
        EditExistingButton.Name = "EditExistingButton"
        EditExistingButton.Size = New Size(100, 27)
        EditExistingButton.TabIndex = 11
        EditExistingButton.TabStop = False
        EditExistingButton.Text = "Edit"
        EditExistingButton.UseVisualStyleBackColor = True
        EditExistingButton.Visible = False
        MoveUpButton.Anchor = CType((AnchorStyles.Bottom Or AnchorStyles.Left), AnchorStyles)
        MoveUpButton.Location = New Point(371, 414)
        MoveUpButton.Margin = New Padding(4, 3, 4, 3)
        MoveUpButton.Name = "MoveUpButton"
        MoveUpButton.Size = New Size(88, 27)
        MoveUpButton.TabIndex = 10
        MoveUpButton.TabStop = False
        MoveUpButton.Text = "Move Up"
        MoveUpButton.UseVisualStyleBackColor = True
        ExportLabel.Anchor = CType((AnchorStyles.Bottom Or AnchorStyles.Left), AnchorStyles)
        ExportLabel.AutoSize = True
        ExportLabel.Font = New Font("Microsoft Sans Serif", 15.75!, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        ExportLabel.Location = New Point(287, 459)
        ExportLabel.Margin = New Padding(4, 0, 4, 0)
        ExportLabel.Name = "ExportLabel"
        ExportLabel.Size = New Size(80, Yearnum)
        ExportLabel.TabIndex = 36
        ExportLabel.Text = "Export:"
        MoveDownButton.Anchor = CType((AnchorStyles.Bottom Or AnchorStyles.Left), AnchorStyles)
        MoveDownButton.Location = New Point(465, 414)
        MoveDownButton.Margin = New Padding(4, 3, 4, 3)
        MoveDownButton.Name = "MoveDownButton"
        MoveDownButton.Size = New Size(88, 27)
        MoveDownButton.TabIndex = 9
        MoveDownButton.TabStop = False
        MoveDownButton.Text = "Move Down"
        MoveDownButton.UseVisualStyleBackColor = True
        RemoveFromListButton.Location = New Point(287, 181)
        RemoveFromListButton.Margin = New Padding(4, 3, 4, 3)
        RemoveFromListButton.Name = "RemoveFromListButton"
        RemoveFromListButton.Size = New Size(38, 27)
        RemoveFromListButton.TabIndex = 8
        RemoveFromListButton.TabStop = False
        RemoveFromListButton.Text = "<<"
        RemoveFromListButton.UseVisualStyleBackColor = True
        AddToListButton.Location = New Point(287, 148)
        AddToListButton.Margin = New Padding(4, 3, 4, 3)
        AddToListButton.Name = "AddToListButton"
        AddToListButton.Size = New Size(38, 27)
        AddToListButton.TabIndex = 7
        AddToListButton.TabStop = False
        AddToListButton.Text = ">>"
        AddToListButton.UseVisualStyleBackColor = True
        ListBoxParamsToExport.Anchor = CType(((AnchorStyles.Top Or AnchorStyles.Bottom) Or AnchorStyles.Left), AnchorStyles)
        ListBoxParamsToExport.FormattingEnabled = True
        ListBoxParamsToExport.ItemHeight = 15
        ListBoxParamsToExport.Location = New Point(336, 73)
        ListBoxParamsToExport.Margin = New Padding(4, 3, 4, 3)
        ListBoxParamsToExport.Name = "ListBoxParamsToExport"
        ListBoxParamsToExport.Size = New Size(216, 334)
        ListBoxParamsToExport.TabIndex = 6
        ListBoxParamsToExport.TabStop = False
        ListBoxParamsToExport.Visible = False
        ListBoxParams.Anchor = CType(((AnchorStyles.Top Or AnchorStyles.Bottom) Or AnchorStyles.Left), AnchorStyles)
        ListBoxParams.FormattingEnabled = True
        ListBoxParams.HorizontalScrollbar = True
        ListBoxParams.ItemHeight = 15
        ListBoxParams.Location = New Point(12, 103)
        ListBoxParams.Margin = New Padding(4, 3, 4, 3)
        ListBoxParams.Name = "ListBoxParams"
        ListBoxParams.SelectionMode = SelectionMode.MultiExtended
        ListBoxParams.Size = New Size(268, 304)
        ListBoxParams.Sorted = True
        ListBoxParams.TabIndex = 5
        ListBoxParams.TabStop = False
        ListBoxSchedules.Anchor = CType(((AnchorStyles.Top Or AnchorStyles.Bottom) Or AnchorStyles.Left), AnchorStyles)
        ListBoxSchedules.FormattingEnabled = True
        ListBoxSchedules.HorizontalScrollbar = True
        ListBoxSchedules.ItemHeight = 15
        ListBoxSchedules.Location = New Point(12, 73)
        ListBoxSchedules.Margin = New Padding(4, 3, 4, 3)
        ListBoxSchedules.Name = "ListBoxSchedules"
        ListBoxSchedules.SelectionMode = SelectionMode.MultiExtended
        ListBoxSchedules.Size = New Size(268, 334)
        ListBoxSchedules.Sorted = True
        ListBoxSchedules.TabIndex = 4
        ListBoxSchedules.TabStop = False
        ListBoxSchedules.Visible = False
        RadioButtonExistingFile.AutoSize = True
        RadioButtonExistingFile.Location = New Point(439, 20)
        RadioButtonExistingFile.Margin = New Padding(4, 3, 4, 3)
        RadioButtonExistingFile.Name = "RadioButtonExistingFile"
        RadioButtonExistingFile.Size = New Size(87, 19)
        RadioButtonExistingFile.TabIndex = 53
        RadioButtonExistingFile.Text = "Existing File"
        ToolTip1.SetToolTip(RadioButtonExistingFile, resources.GetString("RadioButtonExistingFile.ToolTip"))
        RadioButtonExistingFile.UseVisualStyleBackColor = True
        RadioButtonExistingTemplate.AutoSize = True
        RadioButtonExistingTemplate.Location = New Point(301, 20)
        RadioButtonExistingTemplate.Margin = New Padding(4, 3, 4, 3)
        RadioButtonExistingTemplate.Name = "RadioButtonExistingTemplate"
        RadioButtonExistingTemplate.Size = New Size(117, 19)
        RadioButtonExistingTemplate.TabIndex = 1
        RadioButtonExistingTemplate.Text = "Existing Template"
        ToolTip1.SetToolTip(RadioButtonExistingTemplate, "Creates new Excel file with columns matching the parameter names from the select" &
        "ed Excel file.  " & vbCrLf & "Does not preserve formatting, formulas, or macros if overwriting" &
        " a file." & vbCrLf)
        RadioButtonExistingTemplate.UseVisualStyleBackColor = True
        RadioButtonScheduledParams.AutoSize = True
        RadioButtonScheduledParams.Location = New Point(174, 20)
        RadioButtonScheduledParams.Margin = New Padding(4, 3, 4, 3)
        RadioButtonScheduledParams.Name = "RadioButtonScheduledParams"
        RadioButtonScheduledParams.Size = New Size(102, 19)
        RadioButtonScheduledParams.TabIndex = 2
        RadioButtonScheduledParams.Text = "Revit Schedule"
        ToolTip1.SetToolTip(RadioButtonScheduledParams, resources.GetString("RadioButtonScheduledParams.ToolTip"))
        RadioButtonScheduledParams.UseVisualStyleBackColor = True
        RadioButtonSelectedParams.AutoSize = True
        RadioButtonSelectedParams.Checked = True
        RadioButtonSelectedParams.Location = New Point(12, 20)
        RadioButtonSelectedParams.Margin = New Padding(4, 3, 4, 3)
        RadioButtonSelectedParams.Name = "RadioButtonSelectedParams"
        RadioButtonSelectedParams.Size = New Size(131, 19)
        RadioButtonSelectedParams.TabIndex = 3
        RadioButtonSelectedParams.TabStop = True
        RadioButtonSelectedParams.Text = "Selected Parameters"
        ToolTip1.SetToolTip(RadioButtonSelectedParams, "Creates new Excel file with columns matching the parameter names selected.  " & vbCrLf &
        "Does not preserve formatting, formulas, or macros if overwriting a file.")
        RadioButtonSelectedParams.UseVisualStyleBackColor = True
        TabPage5.Controls.Add(ButtonRecalcLocations)
        TabPage5.Controls.Add(GroupBox8)
        TabPage5.Controls.Add(GroupBoxLocationOffset)
        TabPage5.Controls.Add(GroupBox5)
        TabPage5.Controls.Add(GroupBoxPerimeter)
        TabPage5.Location = New Point(4, 24)
        TabPage5.Margin = New Padding(4, 3, 4, 3)
        TabPage5.Name = "TabPage5"
        TabPage5.Padding = New Padding(4, 3, 4, 3)
        TabPage5.Size = New Size(575, 676)
        TabPage5.TabIndex = 4
        TabPage5.Text = "TRANSFORM"
        TabPage5.ToolTipText = "Use location information from selected elements to create new elements."
        TabPage5.UseVisualStyleBackColor = True
        ButtonRecalcLocations.Location = New Point(378, 297)
        ButtonRecalcLocations.Margin = New Padding(4, 3, 4, 3)
        ButtonRecalcLocations.Name = "ButtonRecalcLocations"
        ButtonRecalcLocations.Size = New Size(189, 27)
        ButtonRecalcLocations.TabIndex = 71
        ButtonRecalcLocations.Text = "Recalculate Locations -->"
        ButtonRecalcLocations.UseVisualStyleBackColor = True
        GroupBox8.Anchor = CType(((AnchorStyles.Top Or AnchorStyles.Bottom) Or AnchorStyles.Left), AnchorStyles)
        GroupBox8.Controls.Add(CreateNewTypesCheckBox)
        GroupBox8.Controls.Add(GroupBox7)
        GroupBox8.Controls.Add(GroupBox6)
        GroupBox8.Controls.Add(CheckBoxDeleteSourceElements)
        GroupBox8.Controls.Add(ButtonCreateAtLocations)
        GroupBox8.Controls.Add(ButtonSaveAsPresetCreate)
        GroupBox8.Controls.Add(ButtonRemoveFamilyTypes)
        GroupBox8.Controls.Add(ButtonManagePresetCreate)
        GroupBox8.Controls.Add(ListBoxFamilyTypesToCreate)
        GroupBox8.Controls.Add(ButtonAddToCreate)
        GroupBox8.Controls.Add(ComboBoxPresetCreate)
        GroupBox8.Controls.Add(LabelFamilyType)
        GroupBox8.Controls.Add(ComboBoxFamilyType)
        GroupBox8.Controls.Add(ComboBoxCategory)
        GroupBox8.Controls.Add(RadioButtonPresetCreate)
        GroupBox8.Controls.Add(RadioButtonCategorySelect)
        GroupBox8.Location = New Point(7, 330)
        GroupBox8.Margin = New Padding(4, 3, 4, 3)
        GroupBox8.Name = "GroupBox8"
        GroupBox8.Padding = New Padding(4, 3, 4, 3)
        GroupBox8.Size = New Size(560, 337)
        GroupBox8.TabIndex = 20
        GroupBox8.TabStop = False
        GroupBox8.Text = "Elements to Create"
        CreateNewTypesCheckBox.AutoSize = True
        CreateNewTypesCheckBox.Location = New Point(9, 163)
        CreateNewTypesCheckBox.Margin = New Padding(4, 3, 4, 3)
        CreateNewTypesCheckBox.Name = "CreateNewTypesCheckBox"
        CreateNewTypesCheckBox.Size = New Size(249, 19)
        CreateNewTypesCheckBox.TabIndex = 17
        CreateNewTypesCheckBox.Text = "Assign/create types based on source types"
        ToolTip1.SetToolTip(CreateNewTypesCheckBox, resources.GetString("CreateNewTypesCheckBox.ToolTip"))
        CreateNewTypesCheckBox.UseVisualStyleBackColor = True
        GroupBox7.Anchor = CType((AnchorStyles.Bottom Or AnchorStyles.Left), AnchorStyles)
        GroupBox7.Controls.Add(Label12)
        GroupBox7.Controls.Add(Label9)
        GroupBox7.Controls.Add(ComboBoxTransfer2Parameter)
        GroupBox7.Controls.Add(ComboBoxTransferFromParameter)
        GroupBox7.Location = New Point(7, 246)
        GroupBox7.Margin = New Padding(4, 3, 4, 3)
        GroupBox7.Name = "GroupBox7"
        GroupBox7.Padding = New Padding(4, 3, 4, 3)
        GroupBox7.Size = New Size(413, 52)
        GroupBox7.TabIndex = 16
        GroupBox7.TabStop = False
        GroupBox7.Text = "Transfer Parameter Values (Optional)"
        Label12.AutoSize = True
        Label12.Location = New Point(233, 22)
        Label12.Margin = New Padding(4, 0, 4, 0)
        Label12.Name = "Label12"
        Label12.Size = New Size(22, 15)
        Label12.TabIndex = 3
        Label12.Text = "To:"
        Label9.AutoSize = True
        Label9.Location = New Point(22, 22)
        Label9.Margin = New Padding(4, 0, 4, 0)
        Label9.Name = "Label9"
        Label9.Size = New Size(38, 15)
        Label9.TabIndex = 2
        Label9.Text = "From:"
        ComboBoxTransfer2Parameter.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        ComboBoxTransfer2Parameter.AutoCompleteSource = AutoCompleteSource.ListItems
        ComboBoxTransfer2Parameter.FormattingEnabled = True
        ComboBoxTransfer2Parameter.Location = New Point(278, 18)
        ComboBoxTransfer2Parameter.Margin = New Padding(4, 3, 4, 3)
        ComboBoxTransfer2Parameter.Name = "ComboBoxTransfer2Parameter"
        ComboBoxTransfer2Parameter.Size = New Size(126, 23)
        ComboBoxTransfer2Parameter.Sorted = True
        ComboBoxTransfer2Parameter.TabIndex = 1
        ComboBoxTransferFromParameter.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        ComboBoxTransferFromParameter.AutoCompleteSource = AutoCompleteSource.ListItems
        ComboBoxTransferFromParameter.FormattingEnabled = True
        ComboBoxTransferFromParameter.Location = New Point(68, 18)
        ComboBoxTransferFromParameter.Margin = New Padding(4, 3, 4, 3)
        ComboBoxTransferFromParameter.Name = "ComboBoxTransferFromParameter"
        ComboBoxTransferFromParameter.Size = New Size(126, 23)
        ComboBoxTransferFromParameter.Sorted = True
        ComboBoxTransferFromParameter.TabIndex = 0
        GroupBox6.Controls.Add(RadioButtonHorizontal)
        GroupBox6.Controls.Add(RadioButtonVertical)
        GroupBox6.Location = New Point(7, 189)
        GroupBox6.Margin = New Padding(4, 3, 4, 3)
        GroupBox6.Name = "GroupBox6"
        GroupBox6.Padding = New Padding(4, 3, 4, 3)
        GroupBox6.Size = New Size(373, 50)
        GroupBox6.TabIndex = 14
        GroupBox6.TabStop = False
        GroupBox6.Text = "Default Orientation for face based:"
        RadioButtonHorizontal.AutoSize = True
        RadioButtonHorizontal.Location = New Point(142, 22)
        RadioButtonHorizontal.Margin = New Padding(4, 3, 4, 3)
        RadioButtonHorizontal.Name = "RadioButtonHorizontal"
        RadioButtonHorizontal.Size = New Size(80, 19)
        RadioButtonHorizontal.TabIndex = 1
        RadioButtonHorizontal.Text = "Horizontal"
        RadioButtonHorizontal.UseVisualStyleBackColor = True
        RadioButtonVertical.AutoSize = True
        RadioButtonVertical.Checked = True
        RadioButtonVertical.Location = New Point(26, 22)
        RadioButtonVertical.Margin = New Padding(4, 3, 4, 3)
        RadioButtonVertical.Name = "RadioButtonVertical"
        RadioButtonVertical.Size = New Size(63, 19)
        RadioButtonVertical.TabIndex = 0
        RadioButtonVertical.TabStop = True
        RadioButtonVertical.Text = "Vertical"
        RadioButtonVertical.UseVisualStyleBackColor = True
        CheckBoxDeleteSourceElements.AutoSize = True
        CheckBoxDeleteSourceElements.Location = New Point(9, 136)
        CheckBoxDeleteSourceElements.Margin = New Padding(4, 3, 4, 3)
        CheckBoxDeleteSourceElements.Name = "CheckBoxDeleteSourceElements"
        CheckBoxDeleteSourceElements.Size = New Size(149, 19)
        CheckBoxDeleteSourceElements.TabIndex = 12
        CheckBoxDeleteSourceElements.Text = "Delete Source Elements"
        CheckBoxDeleteSourceElements.UseVisualStyleBackColor = True
        ButtonCreateAtLocations.Anchor = CType((AnchorStyles.Bottom Or AnchorStyles.Right), AnchorStyles)
        ButtonCreateAtLocations.Location = New Point(108, 303)
        ButtonCreateAtLocations.Margin = New Padding(4, 3, 4, 3)
        ButtonCreateAtLocations.Name = "ButtonCreateAtLocations"
        ButtonCreateAtLocations.Size = New Size(321, 27)
        ButtonCreateAtLocations.TabIndex = 11
        ButtonCreateAtLocations.Text = "CREATE ELEMENTS AT LOCATIONS"
        ButtonCreateAtLocations.UseVisualStyleBackColor = True
        ButtonSaveAsPresetCreate.Anchor = CType((AnchorStyles.Bottom Or AnchorStyles.Right), AnchorStyles)
        ButtonSaveAsPresetCreate.Location = New Point(427, 268)
        ButtonSaveAsPresetCreate.Margin = New Padding(4, 3, 4, 3)
        ButtonSaveAsPresetCreate.Name = "ButtonSaveAsPresetCreate"
        ButtonSaveAsPresetCreate.Size = New Size(126, 27)
        ButtonSaveAsPresetCreate.TabIndex = 10
        ButtonSaveAsPresetCreate.Text = "Save As Preset"
        ButtonSaveAsPresetCreate.UseVisualStyleBackColor = True
        ButtonSaveAsPresetCreate.Visible = False
        ButtonRemoveFamilyTypes.Location = New Point(293, 117)
        ButtonRemoveFamilyTypes.Margin = New Padding(4, 3, 4, 3)
        ButtonRemoveFamilyTypes.Name = "ButtonRemoveFamilyTypes"
        ButtonRemoveFamilyTypes.Size = New Size(88, 27)
        ButtonRemoveFamilyTypes.TabIndex = 9
        ButtonRemoveFamilyTypes.Text = "<< Remove"
        ToolTip1.SetToolTip(ButtonRemoveFamilyTypes, "Remove Selected")
        ButtonRemoveFamilyTypes.UseVisualStyleBackColor = True
        ButtonManagePresetCreate.Location = New Point(84, 90)
        ButtonManagePresetCreate.Margin = New Padding(4, 3, 4, 3)
        ButtonManagePresetCreate.Name = "ButtonManagePresetCreate"
        ButtonManagePresetCreate.Size = New Size(88, 27)
        ButtonManagePresetCreate.TabIndex = 8
        ButtonManagePresetCreate.Text = "Manage"
        ButtonManagePresetCreate.UseVisualStyleBackColor = True
        ButtonManagePresetCreate.Visible = False
        ListBoxFamilyTypesToCreate.Anchor = CType(((AnchorStyles.Top Or AnchorStyles.Bottom) Or AnchorStyles.Left), AnchorStyles)
        ListBoxFamilyTypesToCreate.FormattingEnabled = True
        ListBoxFamilyTypesToCreate.HorizontalScrollbar = True
        ListBoxFamilyTypesToCreate.ItemHeight = 15
        ListBoxFamilyTypesToCreate.Location = New Point(387, 21)
        ListBoxFamilyTypesToCreate.Margin = New Padding(4, 3, 4, 3)
        ListBoxFamilyTypesToCreate.Name = "ListBoxFamilyTypesToCreate"
        ListBoxFamilyTypesToCreate.SelectionMode = SelectionMode.MultiExtended
        ListBoxFamilyTypesToCreate.Size = New Size(165, 214)
        ListBoxFamilyTypesToCreate.TabIndex = 7
        ButtonAddToCreate.Location = New Point(293, 83)
        ButtonAddToCreate.Margin = New Padding(4, 3, 4, 3)
        ButtonAddToCreate.Name = "ButtonAddToCreate"
        ButtonAddToCreate.Size = New Size(88, 27)
        ButtonAddToCreate.TabIndex = 6
        ButtonAddToCreate.Text = "Add >>"
        ButtonAddToCreate.UseVisualStyleBackColor = True
        ComboBoxPresetCreate.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        ComboBoxPresetCreate.AutoCompleteSource = AutoCompleteSource.ListItems
        ComboBoxPresetCreate.FormattingEnabled = True
        ComboBoxPresetCreate.Location = New Point(9, 117)
        ComboBoxPresetCreate.Margin = New Padding(4, 3, 4, 3)
        ComboBoxPresetCreate.Name = "ComboBoxPresetCreate"
        ComboBoxPresetCreate.Size = New Size(75, 23)
        ComboBoxPresetCreate.Sorted = True
        ComboBoxPresetCreate.TabIndex = 5
        ComboBoxPresetCreate.Visible = False
        LabelFamilyType.AutoSize = True
        LabelFamilyType.Location = New Point(26, 55)
        LabelFamilyType.Margin = New Padding(4, 0, 4, 0)
        LabelFamilyType.Name = "LabelFamilyType"
        LabelFamilyType.Size = New Size(71, 15)
        LabelFamilyType.TabIndex = 4
        LabelFamilyType.Text = "Family/Type"
        ComboBoxFamilyType.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        ComboBoxFamilyType.AutoCompleteSource = AutoCompleteSource.ListItems
        ComboBoxFamilyType.DropDownWidth = 350
        ComboBoxFamilyType.FormattingEnabled = True
        ComboBoxFamilyType.Location = New Point(124, 52)
        ComboBoxFamilyType.Margin = New Padding(4, 3, 4, 3)
        ComboBoxFamilyType.MaxDropDownItems = 16
        ComboBoxFamilyType.Name = "ComboBoxFamilyType"
        ComboBoxFamilyType.Size = New Size(256, 23)
        ComboBoxFamilyType.Sorted = True
        ComboBoxFamilyType.TabIndex = 3
        ComboBoxCategory.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        ComboBoxCategory.AutoCompleteSource = AutoCompleteSource.ListItems
        ComboBoxCategory.FormattingEnabled = True
        ComboBoxCategory.Location = New Point(124, 21)
        ComboBoxCategory.Margin = New Padding(4, 3, 4, 3)
        ComboBoxCategory.Name = "ComboBoxCategory"
        ComboBoxCategory.Size = New Size(256, 23)
        ComboBoxCategory.Sorted = True
        ComboBoxCategory.TabIndex = 2
        RadioButtonPresetCreate.AutoSize = True
        RadioButtonPresetCreate.Location = New Point(8, 90)
        RadioButtonPresetCreate.Margin = New Padding(4, 3, 4, 3)
        RadioButtonPresetCreate.Name = "RadioButtonPresetCreate"
        RadioButtonPresetCreate.Size = New Size(57, 19)
        RadioButtonPresetCreate.TabIndex = 1
        RadioButtonPresetCreate.Text = "Preset"
        RadioButtonPresetCreate.UseVisualStyleBackColor = True
        RadioButtonPresetCreate.Visible = False
        RadioButtonCategorySelect.AutoSize = True
        RadioButtonCategorySelect.Checked = True
        RadioButtonCategorySelect.Location = New Point(7, 22)
        RadioButtonCategorySelect.Margin = New Padding(4, 3, 4, 3)
        RadioButtonCategorySelect.Name = "RadioButtonCategorySelect"
        RadioButtonCategorySelect.Size = New Size(73, 19)
        RadioButtonCategorySelect.TabIndex = 0
        RadioButtonCategorySelect.TabStop = True
        RadioButtonCategorySelect.Text = "Category"
        RadioButtonCategorySelect.UseVisualStyleBackColor = True
        GroupBoxLocationOffset.Controls.Add(TextBoxAngleOffset)
        GroupBoxLocationOffset.Controls.Add(Label1)
        GroupBoxLocationOffset.Controls.Add(ComboBoxOffsetUnits)
        GroupBoxLocationOffset.Controls.Add(Label11)
        GroupBoxLocationOffset.Controls.Add(TextBoxZOffset)
        GroupBoxLocationOffset.Controls.Add(TextBoxYOffset)
        GroupBoxLocationOffset.Controls.Add(TextBoxXOffset)
        GroupBoxLocationOffset.Controls.Add(Label10)
        GroupBoxLocationOffset.Controls.Add(Label8)
        GroupBoxLocationOffset.Controls.Add(Label7)
        GroupBoxLocationOffset.Controls.Add(CheckBoxRelativeOffset)
        GroupBoxLocationOffset.Location = New Point(292, 7)
        GroupBoxLocationOffset.Margin = New Padding(4, 3, 4, 3)
        GroupBoxLocationOffset.Name = "GroupBoxLocationOffset"
        GroupBoxLocationOffset.Padding = New Padding(4, 3, 4, 3)
        GroupBoxLocationOffset.Size = New Size(275, 114)
        GroupBoxLocationOffset.TabIndex = 19
        GroupBoxLocationOffset.TabStop = False
        GroupBoxLocationOffset.Text = "Location Offset"
        TextBoxAngleOffset.Location = New Point(226, 78)
        TextBoxAngleOffset.Margin = New Padding(4, 3, 4, 3)
        TextBoxAngleOffset.Name = "TextBoxAngleOffset"
        TextBoxAngleOffset.Size = New Size(41, 23)
        TextBoxAngleOffset.TabIndex = 21
        TextBoxAngleOffset.Text = "0"
        Label1.AutoSize = True
        Label1.Location = New Point(148, 82)
        Label1.Margin = New Padding(4, 0, 4, 0)
        Label1.Name = "Label1"
        Label1.Size = New Size(69, 15)
        Label1.TabIndex = 20
        Label1.Text = "Angle (deg)"
        ComboBoxOffsetUnits.FormattingEnabled = True
        ComboBoxOffsetUnits.Items.AddRange(New Object() {"ft", "in", "m", "mm"})
        ComboBoxOffsetUnits.Location = New Point(55, 78)
        ComboBoxOffsetUnits.Margin = New Padding(4, 3, 4, 3)
        ComboBoxOffsetUnits.Name = "ComboBoxOffsetUnits"
        ComboBoxOffsetUnits.Size = New Size(53, 23)
        ComboBoxOffsetUnits.TabIndex = 19
        ComboBoxOffsetUnits.Text = "in"
        Label11.AutoSize = True
        Label11.Location = New Point(12, 82)
        Label11.Margin = New Padding(4, 0, 4, 0)
        Label11.Name = "Label11"
        Label11.Size = New Size(34, 15)
        Label11.TabIndex = 8
        Label11.Text = "Units"
        TextBoxZOffset.Location = New Point(226, 45)
        TextBoxZOffset.Margin = New Padding(4, 3, 4, 3)
        TextBoxZOffset.Name = "TextBoxZOffset"
        TextBoxZOffset.Size = New Size(41, 23)
        TextBoxZOffset.TabIndex = 7
        TextBoxZOffset.Text = "0"
        TextBoxYOffset.Location = New Point(142, 45)
        TextBoxYOffset.Margin = New Padding(4, 3, 4, 3)
        TextBoxYOffset.Name = "TextBoxYOffset"
        TextBoxYOffset.Size = New Size(40, 23)
        TextBoxYOffset.TabIndex = 6
        TextBoxYOffset.Text = "0"
        TextBoxXOffset.Location = New Point(55, 45)
        TextBoxXOffset.Margin = New Padding(4, 3, 4, 3)
        TextBoxXOffset.Name = "TextBoxXOffset"
        TextBoxXOffset.Size = New Size(40, 23)
        TextBoxXOffset.TabIndex = 5
        TextBoxXOffset.Text = "0"
        Label10.AutoSize = True
        Label10.Location = New Point(204, 48)
        Label10.Margin = New Padding(4, 0, 4, 0)
        Label10.Name = "Label10"
        Label10.Size = New Size(14, 15)
        Label10.TabIndex = 4
        Label10.Text = "Z"
        Label8.AutoSize = True
        Label8.Location = New Point(119, 48)
        Label8.Margin = New Padding(4, 0, 4, 0)
        Label8.Name = "Label8"
        Label8.Size = New Size(14, 15)
        Label8.TabIndex = 3
        Label8.Text = "Y"
        Label7.AutoSize = True
        Label7.Location = New Point(31, 48)
        Label7.Margin = New Padding(4, 0, 4, 0)
        Label7.Name = "Label7"
        Label7.Size = New Size(14, 15)
        Label7.TabIndex = 2
        Label7.Text = "X"
        CheckBoxRelativeOffset.AutoSize = True
        CheckBoxRelativeOffset.Checked = True
        CheckBoxRelativeOffset.CheckState = CheckState.Checked
        CheckBoxRelativeOffset.Location = New Point(12, 22)
        CheckBoxRelativeOffset.Margin = New Padding(4, 3, 4, 3)
        CheckBoxRelativeOffset.Name = "CheckBoxRelativeOffset"
        CheckBoxRelativeOffset.Size = New Size(172, 19)
        CheckBoxRelativeOffset.TabIndex = 0
        CheckBoxRelativeOffset.Text = "Relative to element rotation"
        ToolTip1.SetToolTip(CheckBoxRelativeOffset, "If the element is rotated or hosted on a wall, the offset will be based on the el" &
        "ements rotation in plan view.")
        CheckBoxRelativeOffset.UseVisualStyleBackColor = True
        GroupBox5.Controls.Add(ComboBoxGeometryToUse)
        GroupBox5.Controls.Add(LabelGeometryToUse)
        GroupBox5.Controls.Add(GroupBoxPlacementOptions)
        GroupBox5.Controls.Add(RadioButtonRayCast)
        GroupBox5.Controls.Add(RadioButtonSamePlace)
        GroupBox5.Location = New Point(7, 7)
        GroupBox5.Margin = New Padding(4, 3, 4, 3)
        GroupBox5.Name = "GroupBox5"
        GroupBox5.Padding = New Padding(4, 3, 4, 3)
        GroupBox5.Size = New Size(278, 283)
        GroupBox5.TabIndex = 0
        GroupBox5.TabStop = False
        GroupBox5.Text = "Get Locations"
        ComboBoxGeometryToUse.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        ComboBoxGeometryToUse.AutoCompleteSource = AutoCompleteSource.ListItems
        ComboBoxGeometryToUse.FormattingEnabled = True
        ComboBoxGeometryToUse.Location = New Point(42, 65)
        ComboBoxGeometryToUse.Margin = New Padding(4, 3, 4, 3)
        ComboBoxGeometryToUse.Name = "ComboBoxGeometryToUse"
        ComboBoxGeometryToUse.Size = New Size(222, 23)
        ComboBoxGeometryToUse.Sorted = True
        ComboBoxGeometryToUse.TabIndex = 32
        ComboBoxGeometryToUse.Visible = False
        LabelGeometryToUse.AutoSize = True
        LabelGeometryToUse.Location = New Point(19, 46)
        LabelGeometryToUse.Margin = New Padding(4, 0, 4, 0)
        LabelGeometryToUse.Name = "LabelGeometryToUse"
        LabelGeometryToUse.Size = New Size(99, 15)
        LabelGeometryToUse.TabIndex = 31
        LabelGeometryToUse.Text = "Geometry To Use:"
        LabelGeometryToUse.Visible = False
        GroupBoxPlacementOptions.Controls.Add(Z_DnCheckBox)
        GroupBoxPlacementOptions.Controls.Add(RadioButtonClosestWall)
        GroupBoxPlacementOptions.Controls.Add(RadioButtonPerimeter)
        GroupBoxPlacementOptions.Controls.Add(Z_UpCheckBox)
        GroupBoxPlacementOptions.Controls.Add(RadioButtonDirection)
        GroupBoxPlacementOptions.Controls.Add(RightCheckBox)
        GroupBoxPlacementOptions.Controls.Add(DownCheckBox)
        GroupBoxPlacementOptions.Controls.Add(UpCheckBox)
        GroupBoxPlacementOptions.Controls.Add(LeftCheckBox)
        GroupBoxPlacementOptions.Location = New Point(22, 96)
        GroupBoxPlacementOptions.Margin = New Padding(4, 3, 4, 3)
        GroupBoxPlacementOptions.Name = "GroupBoxPlacementOptions"
        GroupBoxPlacementOptions.Padding = New Padding(4, 3, 4, 3)
        GroupBoxPlacementOptions.Size = New Size(243, 180)
        GroupBoxPlacementOptions.TabIndex = 30
        GroupBoxPlacementOptions.TabStop = False
        GroupBoxPlacementOptions.Text = "Placement Options"
        GroupBoxPlacementOptions.Visible = False
        Z_DnCheckBox.AutoSize = True
        Z_DnCheckBox.Enabled = False
        Z_DnCheckBox.Location = New Point(160, 110)
        Z_DnCheckBox.Margin = New Padding(4, 3, 4, 3)
        Z_DnCheckBox.Name = "Z_DnCheckBox"
        Z_DnCheckBox.Size = New Size(57, 19)
        Z_DnCheckBox.TabIndex = 5
        Z_DnCheckBox.Text = "Down"
        ToolTip1.SetToolTip(Z_DnCheckBox, "Looks for Ceilings and Floors only.")
        Z_DnCheckBox.UseVisualStyleBackColor = True
        RadioButtonClosestWall.AutoSize = True
        RadioButtonClosestWall.Location = New Point(7, 151)
        RadioButtonClosestWall.Margin = New Padding(4, 3, 4, 3)
        RadioButtonClosestWall.Name = "RadioButtonClosestWall"
        RadioButtonClosestWall.Size = New Size(89, 19)
        RadioButtonClosestWall.TabIndex = 20
        RadioButtonClosestWall.Text = "Closest Wall"
        RadioButtonClosestWall.UseVisualStyleBackColor = True
        RadioButtonClosestWall.Visible = False
        RadioButtonPerimeter.AutoSize = True
        RadioButtonPerimeter.Checked = True
        RadioButtonPerimeter.Location = New Point(7, 21)
        RadioButtonPerimeter.Margin = New Padding(4, 3, 4, 3)
        RadioButtonPerimeter.Name = "RadioButtonPerimeter"
        RadioButtonPerimeter.Size = New Size(135, 19)
        RadioButtonPerimeter.TabIndex = 19
        RadioButtonPerimeter.TabStop = True
        RadioButtonPerimeter.Text = "Perimeter Placement"
        RadioButtonPerimeter.UseVisualStyleBackColor = True
        Z_UpCheckBox.AutoSize = True
        Z_UpCheckBox.Enabled = False
        Z_UpCheckBox.Location = New Point(160, 83)
        Z_UpCheckBox.Margin = New Padding(4, 3, 4, 3)
        Z_UpCheckBox.Name = "Z_UpCheckBox"
        Z_UpCheckBox.Size = New Size(41, 19)
        Z_UpCheckBox.TabIndex = 4
        Z_UpCheckBox.Text = "Up"
        ToolTip1.SetToolTip(Z_UpCheckBox, "Looks for Ceilings and Floors only.")
        Z_UpCheckBox.UseVisualStyleBackColor = True
        RadioButtonDirection.AutoSize = True
        RadioButtonDirection.Location = New Point(7, 47)
        RadioButtonDirection.Margin = New Padding(4, 3, 4, 3)
        RadioButtonDirection.Name = "RadioButtonDirection"
        RadioButtonDirection.Size = New Size(141, 19)
        RadioButtonDirection.TabIndex = 18
        RadioButtonDirection.Text = "Directional Placement"
        RadioButtonDirection.UseVisualStyleBackColor = True
        RightCheckBox.AutoSize = True
        RightCheckBox.Checked = True
        RightCheckBox.CheckState = CheckState.Checked
        RightCheckBox.Enabled = False
        RightCheckBox.Location = New Point(86, 98)
        RightCheckBox.Margin = New Padding(4, 3, 4, 3)
        RightCheckBox.Name = "RightCheckBox"
        RightCheckBox.Size = New Size(47, 19)
        RightCheckBox.TabIndex = 3
        RightCheckBox.Text = "East"
        ToolTip1.SetToolTip(RightCheckBox, "Looks for Walls and Curtain Panels only.")
        RightCheckBox.UseVisualStyleBackColor = True
        DownCheckBox.AutoSize = True
        DownCheckBox.Checked = True
        DownCheckBox.CheckState = CheckState.Checked
        DownCheckBox.Enabled = False
        DownCheckBox.Location = New Point(68, 125)
        DownCheckBox.Margin = New Padding(4, 3, 4, 3)
        DownCheckBox.Name = "DownCheckBox"
        DownCheckBox.Size = New Size(57, 19)
        DownCheckBox.TabIndex = 1
        DownCheckBox.Text = "South"
        ToolTip1.SetToolTip(DownCheckBox, "Looks for Walls and Curtain Panels only.")
        DownCheckBox.UseVisualStyleBackColor = True
        UpCheckBox.AutoSize = True
        UpCheckBox.Checked = True
        UpCheckBox.CheckState = CheckState.Checked
        UpCheckBox.Enabled = False
        UpCheckBox.Location = New Point(68, 72)
        UpCheckBox.Margin = New Padding(4, 3, 4, 3)
        UpCheckBox.Name = "UpCheckBox"
        UpCheckBox.Size = New Size(57, 19)
        UpCheckBox.TabIndex = 0
        UpCheckBox.Text = "North"
        ToolTip1.SetToolTip(UpCheckBox, "Looks for Walls and Curtain Panels only.")
        UpCheckBox.UseVisualStyleBackColor = True
        LeftCheckBox.AutoSize = True
        LeftCheckBox.Checked = True
        LeftCheckBox.CheckState = CheckState.Checked
        LeftCheckBox.Enabled = False
        LeftCheckBox.Location = New Point(28, 98)
        LeftCheckBox.Margin = New Padding(4, 3, 4, 3)
        LeftCheckBox.Name = "LeftCheckBox"
        LeftCheckBox.Size = New Size(52, 19)
        LeftCheckBox.TabIndex = 2
        LeftCheckBox.Text = "West"
        ToolTip1.SetToolTip(LeftCheckBox, "Looks for Walls and Curtain Panels only.")
        LeftCheckBox.UseVisualStyleBackColor = True
        RadioButtonRayCast.AutoSize = True
        RadioButtonRayCast.Location = New Point(149, 22)
        RadioButtonRayCast.Margin = New Padding(4, 3, 4, 3)
        RadioButtonRayCast.Name = "RadioButtonRayCast"
        RadioButtonRayCast.Size = New Size(70, 19)
        RadioButtonRayCast.TabIndex = 1
        RadioButtonRayCast.Text = "Ray Cast"
        RadioButtonRayCast.UseVisualStyleBackColor = True
        RadioButtonSamePlace.AutoSize = True
        RadioButtonSamePlace.Checked = True
        RadioButtonSamePlace.Location = New Point(7, 22)
        RadioButtonSamePlace.Margin = New Padding(4, 3, 4, 3)
        RadioButtonSamePlace.Name = "RadioButtonSamePlace"
        RadioButtonSamePlace.Size = New Size(85, 19)
        RadioButtonSamePlace.TabIndex = 0
        RadioButtonSamePlace.TabStop = True
        RadioButtonSamePlace.Text = "Same Place"
        RadioButtonSamePlace.UseVisualStyleBackColor = True
        GroupBoxPerimeter.Controls.Add(ComboBoxFromCornerUnits)
        GroupBoxPerimeter.Controls.Add(CheckBoxAlongPath)
        GroupBoxPerimeter.Controls.Add(CheckBoxAtPatheEnd)
        GroupBoxPerimeter.Controls.Add(TextBoxDeviceSpacing)
        GroupBoxPerimeter.Controls.Add(CheckBoxAtPathStart)
        GroupBoxPerimeter.Controls.Add(LabelAlongPath1)
    End Sub

End Class
