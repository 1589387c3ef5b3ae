Partial Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart2()
        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.  
        'Do not modify it using the code editor.
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ParameterXfmrForm))
        Me.SelectionGroup.Size = New System.Drawing.Size(560, 103)
        Me.SelectionGroup.TabIndex = 0
        Me.SelectionGroup.TabStop = False
        Me.SelectionGroup.Text = "Elements In:"
        '
        'CheckBoxExcludeCurrentModel
        '
        Me.CheckBoxExcludeCurrentModel.AutoSize = True
        Me.CheckBoxExcludeCurrentModel.Location = New System.Drawing.Point(183, 48)
        Me.CheckBoxExcludeCurrentModel.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.CheckBoxExcludeCurrentModel.Name = "CheckBoxExcludeCurrentModel"
        Me.CheckBoxExcludeCurrentModel.Size = New System.Drawing.Size(147, 19)
        Me.CheckBoxExcludeCurrentModel.TabIndex = 5
        Me.CheckBoxExcludeCurrentModel.Text = "Exclude Current Model"
        Me.ToolTip1.SetToolTip(Me.CheckBoxExcludeCurrentModel, "Includes elements in all views of the linked model.")
        Me.CheckBoxExcludeCurrentModel.UseVisualStyleBackColor = True
        Me.CheckBoxExcludeCurrentModel.Visible = False
        '
        'CheckedListBoxLinks
        '
        Me.CheckedListBoxLinks.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.CheckedListBoxLinks.CheckOnClick = True
        Me.CheckedListBoxLinks.FormattingEnabled = True
        Me.CheckedListBoxLinks.HorizontalExtent = 400
        Me.CheckedListBoxLinks.HorizontalScrollbar = True
        Me.CheckedListBoxLinks.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.CheckedListBoxLinks.Location = New System.Drawing.Point(359, 16)
        Me.CheckedListBoxLinks.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.CheckedListBoxLinks.Name = "CheckedListBoxLinks"
        Me.CheckedListBoxLinks.Size = New System.Drawing.Size(179, 58)
        Me.CheckedListBoxLinks.TabIndex = 4
        Me.CheckedListBoxLinks.Visible = False
        '
        'RadioButton_CurrentView
        '
        Me.RadioButton_CurrentView.AutoSize = True
        Me.RadioButton_CurrentView.Location = New System.Drawing.Point(26, 47)
        Me.RadioButton_CurrentView.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.RadioButton_CurrentView.Name = "RadioButton_CurrentView"
        Me.RadioButton_CurrentView.Size = New System.Drawing.Size(93, 19)
        Me.RadioButton_CurrentView.TabIndex = 3
        Me.RadioButton_CurrentView.Text = "Current View"
        Me.RadioButton_CurrentView.UseVisualStyleBackColor = True
        '
        'IncludeLinkedFilesCheckBox
        '
        Me.IncludeLinkedFilesCheckBox.AutoSize = True
        Me.IncludeLinkedFilesCheckBox.Location = New System.Drawing.Point(183, 22)
        Me.IncludeLinkedFilesCheckBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.IncludeLinkedFilesCheckBox.Name = "IncludeLinkedFilesCheckBox"
        Me.IncludeLinkedFilesCheckBox.Size = New System.Drawing.Size(142, 19)
        Me.IncludeLinkedFilesCheckBox.TabIndex = 2
        Me.IncludeLinkedFilesCheckBox.Text = "Include linked models"
        Me.ToolTip1.SetToolTip(Me.IncludeLinkedFilesCheckBox, "Includes elements in all views of the linked model.")
        Me.IncludeLinkedFilesCheckBox.UseVisualStyleBackColor = True
        '
        'ParameterLocationGroup
        '
        Me.ParameterLocationGroup.Controls.Add(Me.ParamStatsButton)
        Me.ParameterLocationGroup.Controls.Add(Me.RadioButton_TypeOrInstance)
        Me.ParameterLocationGroup.Controls.Add(Me.RadioButton_TypeOnly)
        Me.ParameterLocationGroup.Controls.Add(Me.RadioButton_InstanceOnly)
        Me.ParameterLocationGroup.Location = New System.Drawing.Point(7, 66)
        Me.ParameterLocationGroup.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ParameterLocationGroup.Name = "ParameterLocationGroup"
        Me.ParameterLocationGroup.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ParameterLocationGroup.Size = New System.Drawing.Size(526, 53)
        Me.ParameterLocationGroup.TabIndex = 26
        Me.ParameterLocationGroup.TabStop = False
        Me.ParameterLocationGroup.Text = "Parameter Location"
        '
        'RadioButton_TypeOrInstance
        '
        Me.RadioButton_TypeOrInstance.AutoSize = True
        Me.RadioButton_TypeOrInstance.Checked = True
        Me.RadioButton_TypeOrInstance.Location = New System.Drawing.Point(257, 22)
        Me.RadioButton_TypeOrInstance.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.RadioButton_TypeOrInstance.Name = "RadioButton_TypeOrInstance"
        Me.RadioButton_TypeOrInstance.Size = New System.Drawing.Size(55, 19)
        Me.RadioButton_TypeOrInstance.TabIndex = 2
        Me.RadioButton_TypeOrInstance.TabStop = True
        Me.RadioButton_TypeOrInstance.Text = "Either"
        Me.RadioButton_TypeOrInstance.UseVisualStyleBackColor = True
        '
        'RadioButton_TypeOnly
        '
        Me.RadioButton_TypeOnly.AutoSize = True
        Me.RadioButton_TypeOnly.Location = New System.Drawing.Point(144, 22)
        Me.RadioButton_TypeOnly.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.RadioButton_TypeOnly.Name = "RadioButton_TypeOnly"
        Me.RadioButton_TypeOnly.Size = New System.Drawing.Size(77, 19)
        Me.RadioButton_TypeOnly.TabIndex = 1
        Me.RadioButton_TypeOnly.Text = "Type Only"
        Me.RadioButton_TypeOnly.UseVisualStyleBackColor = True
        '
        'RadioButton_InstanceOnly
        '
        Me.RadioButton_InstanceOnly.AutoSize = True
        Me.RadioButton_InstanceOnly.Location = New System.Drawing.Point(18, 22)
        Me.RadioButton_InstanceOnly.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.RadioButton_InstanceOnly.Name = "RadioButton_InstanceOnly"
        Me.RadioButton_InstanceOnly.Size = New System.Drawing.Size(97, 19)
        Me.RadioButton_InstanceOnly.TabIndex = 0
        Me.RadioButton_InstanceOnly.Text = "Instance Only"
        Me.RadioButton_InstanceOnly.UseVisualStyleBackColor = True
        '
        'Label_listbox
        '
        Me.Label_listbox.AutoSize = True
        Me.Label_listbox.Location = New System.Drawing.Point(622, 53)
        Me.Label_listbox.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_listbox.Name = "Label_listbox"
        Me.Label_listbox.Size = New System.Drawing.Size(163, 15)
        Me.Label_listbox.TabIndex = 27
        Me.Label_listbox.Text = "Selected Families [and Types]:"
        '
        'FilterSelectionButton
        '
        Me.FilterSelectionButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.FilterSelectionButton.Location = New System.Drawing.Point(332, 639)
        Me.FilterSelectionButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.FilterSelectionButton.Name = "FilterSelectionButton"
        Me.FilterSelectionButton.Size = New System.Drawing.Size(234, 27)
        Me.FilterSelectionButton.TabIndex = 27
        Me.FilterSelectionButton.Text = "Filter Selection by Parameter"
        Me.FilterSelectionButton.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(437, 755)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(162, 15)
        Me.Label2.TabIndex = 31
        Me.Label2.Text = "© 2010-2024 Jordan Pemberton"
        '
        'ItemizeTypesCheckBox
        '
        Me.ItemizeTypesCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ItemizeTypesCheckBox.AutoSize = True
        Me.ItemizeTypesCheckBox.Checked = True
        Me.ItemizeTypesCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ItemizeTypesCheckBox.Location = New System.Drawing.Point(997, 52)
        Me.ItemizeTypesCheckBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ItemizeTypesCheckBox.Name = "ItemizeTypesCheckBox"
        Me.ItemizeTypesCheckBox.Size = New System.Drawing.Size(96, 19)
        Me.ItemizeTypesCheckBox.TabIndex = 33
        Me.ItemizeTypesCheckBox.Text = "Itemize Types"
        Me.ItemizeTypesCheckBox.UseVisualStyleBackColor = True
        Me.ItemizeTypesCheckBox.Visible = False
        '
        'RegLabel
        '
        Me.RegLabel.AutoSize = True
        Me.RegLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RegLabel.ForeColor = System.Drawing.Color.Red
        Me.RegLabel.Location = New System.Drawing.Point(689, 334)
        Me.RegLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.RegLabel.Name = "RegLabel"
        Me.RegLabel.Size = New System.Drawing.Size(377, 16)
        Me.RegLabel.TabIndex = 34
        Me.RegLabel.Text = "Use 'Licensing/Activation' button in Revit ribbon to register"
        Me.RegLabel.Visible = False
        '
        'FilterByParamComboBox
        '
        Me.FilterByParamComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.FilterByParamComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.FilterByParamComboBox.FormattingEnabled = True
        Me.FilterByParamComboBox.Location = New System.Drawing.Point(94, 28)
        Me.FilterByParamComboBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.FilterByParamComboBox.Name = "FilterByParamComboBox"
        Me.FilterByParamComboBox.Size = New System.Drawing.Size(294, 23)
        Me.FilterByParamComboBox.Sorted = True
        Me.FilterByParamComboBox.TabIndex = 24
        '
        'FilterByValueTextBox
        '
        Me.FilterByValueTextBox.Location = New System.Drawing.Point(248, 59)
        Me.FilterByValueTextBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.FilterByValueTextBox.Name = "FilterByValueTextBox"
        Me.FilterByValueTextBox.Size = New System.Drawing.Size(140, 23)
        Me.FilterByValueTextBox.TabIndex = 26
        '
        'FilterByParamGroupBox
        '
        Me.FilterByParamGroupBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.FilterByParamGroupBox.Controls.Add(Me.FilterByTypeRadioButton)
        Me.FilterByParamGroupBox.Controls.Add(Me.FilterByEitherRadioButton)
        Me.FilterByParamGroupBox.Controls.Add(Me.FilterByInstanceRadioButton)
        Me.FilterByParamGroupBox.Controls.Add(Me.Label5)
        Me.FilterByParamGroupBox.Controls.Add(Me.FilterByCompareTypeComboBox)
        Me.FilterByParamGroupBox.Controls.Add(Me.Label4)
        Me.FilterByParamGroupBox.Controls.Add(Me.FilterByValueTextBox)
        Me.FilterByParamGroupBox.Controls.Add(Me.FilterByParamComboBox)
        Me.FilterByParamGroupBox.Location = New System.Drawing.Point(7, 537)
        Me.FilterByParamGroupBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.FilterByParamGroupBox.Name = "FilterByParamGroupBox"
        Me.FilterByParamGroupBox.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.FilterByParamGroupBox.Size = New System.Drawing.Size(560, 96)
        Me.FilterByParamGroupBox.TabIndex = 36
        Me.FilterByParamGroupBox.TabStop = False
        Me.FilterByParamGroupBox.Text = "Filter by Parameter (Optional)"
        '
        'FilterByTypeRadioButton
        '
        Me.FilterByTypeRadioButton.AutoSize = True
        Me.FilterByTypeRadioButton.Location = New System.Drawing.Point(414, 43)
        Me.FilterByTypeRadioButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.FilterByTypeRadioButton.Name = "FilterByTypeRadioButton"
        Me.FilterByTypeRadioButton.Size = New System.Drawing.Size(77, 19)
        Me.FilterByTypeRadioButton.TabIndex = 1
        Me.FilterByTypeRadioButton.Text = "Type Only"
        Me.FilterByTypeRadioButton.UseVisualStyleBackColor = True
        '
        'FilterByEitherRadioButton
        '
        Me.FilterByEitherRadioButton.AutoSize = True
        Me.FilterByEitherRadioButton.Checked = True
        Me.FilterByEitherRadioButton.Location = New System.Drawing.Point(414, 16)
        Me.FilterByEitherRadioButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.FilterByEitherRadioButton.Name = "FilterByEitherRadioButton"
        Me.FilterByEitherRadioButton.Size = New System.Drawing.Size(55, 19)
        Me.FilterByEitherRadioButton.TabIndex = 2
        Me.FilterByEitherRadioButton.TabStop = True
        Me.FilterByEitherRadioButton.Text = "Either"
        Me.FilterByEitherRadioButton.UseVisualStyleBackColor = True
        '
        'FilterByInstanceRadioButton
        '
        Me.FilterByInstanceRadioButton.AutoSize = True
        Me.FilterByInstanceRadioButton.Location = New System.Drawing.Point(414, 69)
        Me.FilterByInstanceRadioButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.FilterByInstanceRadioButton.Name = "FilterByInstanceRadioButton"
        Me.FilterByInstanceRadioButton.Size = New System.Drawing.Size(97, 19)
        Me.FilterByInstanceRadioButton.TabIndex = 0
        Me.FilterByInstanceRadioButton.Text = "Instance Only"
        Me.FilterByInstanceRadioButton.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(22, 30)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(64, 15)
        Me.Label5.TabIndex = 38
        Me.Label5.Text = "Parameter:"
        '
        'FilterByCompareTypeComboBox
        '
        Me.FilterByCompareTypeComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.FilterByCompareTypeComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.FilterByCompareTypeComboBox.FormattingEnabled = True
        Me.FilterByCompareTypeComboBox.Items.AddRange(New Object() {"equals", "does not equal", "is greater than", "is greater than or equal to", "is less than", "is less than or equal to", "contains", "does not contain", "begins with", "does not begin with", "ends with", "does not end with"})
        Me.FilterByCompareTypeComboBox.Location = New System.Drawing.Point(94, 59)
        Me.FilterByCompareTypeComboBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.FilterByCompareTypeComboBox.Name = "FilterByCompareTypeComboBox"
        Me.FilterByCompareTypeComboBox.Size = New System.Drawing.Size(146, 23)
        Me.FilterByCompareTypeComboBox.TabIndex = Me.Yearnum
        Me.FilterByCompareTypeComboBox.Text = "equals"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(22, 62)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(38, 15)
        Me.Label4.TabIndex = 36
        Me.Label4.Text = "Value:"
        '
        'FilterWholeSelectionButton
        '
        Me.FilterWholeSelectionButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FilterWholeSelectionButton.Location = New System.Drawing.Point(971, 727)
        Me.FilterWholeSelectionButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.FilterWholeSelectionButton.Name = "FilterWholeSelectionButton"
        Me.FilterWholeSelectionButton.Size = New System.Drawing.Size(122, 27)
        Me.FilterWholeSelectionButton.TabIndex = 37
        Me.FilterWholeSelectionButton.Text = "Isolate"
        Me.ToolTip1.SetToolTip(Me.FilterWholeSelectionButton, "Creates selection that only includes the families and types selected in the list " &
        "above.  A quick way to isolate desired families or types.")
        Me.FilterWholeSelectionButton.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Location = New System.Drawing.Point(21, 50)
        Me.TabControl1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(583, 704)
        Me.TabControl1.TabIndex = 38
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.Color.White
        Me.TabPage1.Controls.Add(Me.ImportHTMLElementsButton)
        Me.TabPage1.Controls.Add(Me.FilterByParamGroupBox)
        Me.TabPage1.Controls.Add(Me.FilterSelectionButton)
        Me.TabPage1.Controls.Add(Me.ItemTypeGroup)
        Me.TabPage1.Controls.Add(Me.SelectionGroup)
        Me.TabPage1.Location = New System.Drawing.Point(4, 24)
        Me.TabPage1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TabPage1.Size = New System.Drawing.Size(575, 676)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "FILTER"
        '
        'ImportHTMLElementsButton
        '
        Me.ImportHTMLElementsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ImportHTMLElementsButton.Location = New System.Drawing.Point(7, 639)
        Me.ImportHTMLElementsButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ImportHTMLElementsButton.Name = "ImportHTMLElementsButton"
        Me.ImportHTMLElementsButton.Size = New System.Drawing.Size(241, 27)
        Me.ImportHTMLElementsButton.TabIndex = 77
        Me.ImportHTMLElementsButton.Text = "Get Elements from HTML Report"
        Me.ToolTip1.SetToolTip(Me.ImportHTMLElementsButton, "Read and Isolate elements from Revit Warnings or Interference (Clash) Reports" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Also reads " &
        "Navisworks reports that contain GUID or Element ID")
        Me.ImportHTMLElementsButton.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.Color.White
        Me.TabPage2.Controls.Add(Me.GroupBox9)
        Me.TabPage2.Controls.Add(Me.DeleteElementsButton)
        Me.TabPage2.Controls.Add(Me.ParameterGroup)
        Me.TabPage2.Controls.Add(Me.ValueGroup)
        Me.TabPage2.Controls.Add(Me.ParameterLocationGroup)
        Me.TabPage2.Controls.Add(Me.button_runvaluechanger)
        Me.TabPage2.Location = New System.Drawing.Point(4, 24)
        Me.TabPage2.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TabPage2.Size = New System.Drawing.Size(575, 676)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "MODIFY"
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.ButtonMoveClosest)
        Me.GroupBox9.Controls.Add(Me.CheckBoxMoveClosestMoveClosestGUID)
        Me.GroupBox9.Controls.Add(Me.CheckBoxMoveClosestZ)
        Me.GroupBox9.Controls.Add(Me.CheckBoxMoveClosestY)
        Me.GroupBox9.Controls.Add(Me.CheckBoxMoveClosestX)
        Me.GroupBox9.Controls.Add(Me.Label16)
        Me.GroupBox9.Controls.Add(Me.Label15)
        Me.GroupBox9.Controls.Add(Me.Label14)
        Me.GroupBox9.Controls.Add(Me.Label13)
        Me.GroupBox9.Controls.Add(Me.ComboBoxMoveClosestUnits)
        Me.GroupBox9.Controls.Add(Me.TextBoxMoveClosestDistance)
        Me.GroupBox9.Controls.Add(Me.ComboBoxMoveClosestModel)
        Me.GroupBox9.Controls.Add(Me.ComboBoxMoveClosestCategory)
        Me.GroupBox9.Location = New System.Drawing.Point(7, 463)
        Me.GroupBox9.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox9.Size = New System.Drawing.Size(526, 204)
        Me.GroupBox9.TabIndex = 29
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "Move Filtered Elements to Closest Other Element Location:"
        '
        'ButtonMoveClosest
        '
        Me.ButtonMoveClosest.Location = New System.Drawing.Point(167, 167)
        Me.ButtonMoveClosest.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ButtonMoveClosest.Name = "ButtonMoveClosest"
        Me.ButtonMoveClosest.Size = New System.Drawing.Size(186, 27)
        Me.ButtonMoveClosest.TabIndex = 12
        Me.ButtonMoveClosest.Text = "Move to Closest Element"
        Me.ButtonMoveClosest.UseVisualStyleBackColor = True
        '
        'CheckBoxMoveClosestMoveClosestGUID
        '
        Me.CheckBoxMoveClosestMoveClosestGUID.AutoSize = True
        Me.CheckBoxMoveClosestMoveClosestGUID.Location = New System.Drawing.Point(125, 141)
        Me.CheckBoxMoveClosestMoveClosestGUID.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.CheckBoxMoveClosestMoveClosestGUID.Name = "CheckBoxMoveClosestMoveClosestGUID"
        Me.CheckBoxMoveClosestMoveClosestGUID.Size = New System.Drawing.Size(299, 19)
        Me.CheckBoxMoveClosestMoveClosestGUID.TabIndex = 11
        Me.CheckBoxMoveClosestMoveClosestGUID.Text = "Export Closest Element GUID with Any Excel Exports"
        Me.ToolTip1.SetToolTip(Me.CheckBoxMoveClosestMoveClosestGUID, resources.GetString("CheckBoxMoveClosestMoveClosestGUID.ToolTip"))
        Me.CheckBoxMoveClosestMoveClosestGUID.UseVisualStyleBackColor = True
        '
        'CheckBoxMoveClosestZ
        '
        Me.CheckBoxMoveClosestZ.AutoSize = True
        Me.CheckBoxMoveClosestZ.Checked = True
        Me.CheckBoxMoveClosestZ.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxMoveClosestZ.Location = New System.Drawing.Point(244, 114)
        Me.CheckBoxMoveClosestZ.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.CheckBoxMoveClosestZ.Name = "CheckBoxMoveClosestZ"
        Me.CheckBoxMoveClosestZ.Size = New System.Drawing.Size(33, 19)
        Me.CheckBoxMoveClosestZ.TabIndex = 10
        Me.CheckBoxMoveClosestZ.Text = "Z"
        Me.CheckBoxMoveClosestZ.UseVisualStyleBackColor = True
        '
        'CheckBoxMoveClosestY
        '
        Me.CheckBoxMoveClosestY.AutoSize = True
        Me.CheckBoxMoveClosestY.Checked = True
        Me.CheckBoxMoveClosestY.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxMoveClosestY.Location = New System.Drawing.Point(184, 114)
        Me.CheckBoxMoveClosestY.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.CheckBoxMoveClosestY.Name = "CheckBoxMoveClosestY"
        Me.CheckBoxMoveClosestY.Size = New System.Drawing.Size(33, 19)
        Me.CheckBoxMoveClosestY.TabIndex = 9
        Me.CheckBoxMoveClosestY.Text = "Y"
        Me.CheckBoxMoveClosestY.UseVisualStyleBackColor = True
        '
        'CheckBoxMoveClosestX
        '
        Me.CheckBoxMoveClosestX.AutoSize = True
        Me.CheckBoxMoveClosestX.Checked = True
        Me.CheckBoxMoveClosestX.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxMoveClosestX.Location = New System.Drawing.Point(125, 114)
        Me.CheckBoxMoveClosestX.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.CheckBoxMoveClosestX.Name = "CheckBoxMoveClosestX"
        Me.CheckBoxMoveClosestX.Size = New System.Drawing.Size(33, 19)
        Me.CheckBoxMoveClosestX.TabIndex = 8
        Me.CheckBoxMoveClosestX.Text = "X"
        Me.CheckBoxMoveClosestX.UseVisualStyleBackColor = True
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(29, 117)
        Me.Label16.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(44, 15)
        Me.Label16.TabIndex = 7
        Me.Label16.Text = "Match:"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(29, 87)
        Me.Label15.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(45, 15)
        Me.Label15.TabIndex = 6
        Me.Label15.Text = "Within:"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(29, 57)
        Me.Label14.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(57, 15)
        Me.Label14.TabIndex = 5
        Me.Label14.Text = "In Model:"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(29, Me.Yearnum)
        Me.Label13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(58, 15)
        Me.Label13.TabIndex = 4
        Me.Label13.Text = "Category:"
        '
        'ComboBoxMoveClosestUnits
        '
        Me.ComboBoxMoveClosestUnits.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.ComboBoxMoveClosestUnits.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboBoxMoveClosestUnits.FormattingEnabled = True
        Me.ComboBoxMoveClosestUnits.Items.AddRange(New Object() {"ft", "in", "m", "mm"})
        Me.ComboBoxMoveClosestUnits.Location = New System.Drawing.Point(248, 83)
        Me.ComboBoxMoveClosestUnits.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ComboBoxMoveClosestUnits.Name = "ComboBoxMoveClosestUnits"
        Me.ComboBoxMoveClosestUnits.Size = New System.Drawing.Size(140, 23)
        Me.ComboBoxMoveClosestUnits.TabIndex = 3
        Me.ComboBoxMoveClosestUnits.Text = "ft"
        '
        'TextBoxMoveClosestDistance
        '
        Me.TextBoxMoveClosestDistance.Location = New System.Drawing.Point(125, 84)
        Me.TextBoxMoveClosestDistance.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TextBoxMoveClosestDistance.Name = "TextBoxMoveClosestDistance"
        Me.TextBoxMoveClosestDistance.Size = New System.Drawing.Size(116, 23)
        Me.TextBoxMoveClosestDistance.TabIndex = 2
        Me.TextBoxMoveClosestDistance.Text = "3"
        '
        'ComboBoxMoveClosestModel
        '
        Me.ComboBoxMoveClosestModel.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.ComboBoxMoveClosestModel.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboBoxMoveClosestModel.FormattingEnabled = True
        Me.ComboBoxMoveClosestModel.Location = New System.Drawing.Point(125, 53)
        Me.ComboBoxMoveClosestModel.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ComboBoxMoveClosestModel.Name = "ComboBoxMoveClosestModel"
        Me.ComboBoxMoveClosestModel.Size = New System.Drawing.Size(358, 23)
        Me.ComboBoxMoveClosestModel.Sorted = True
        Me.ComboBoxMoveClosestModel.TabIndex = 1
        '
        'ComboBoxMoveClosestCategory
        '
        Me.ComboBoxMoveClosestCategory.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.ComboBoxMoveClosestCategory.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboBoxMoveClosestCategory.FormattingEnabled = True
        Me.ComboBoxMoveClosestCategory.Location = New System.Drawing.Point(125, 22)
        Me.ComboBoxMoveClosestCategory.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ComboBoxMoveClosestCategory.Name = "ComboBoxMoveClosestCategory"
        Me.ComboBoxMoveClosestCategory.Size = New System.Drawing.Size(358, 23)
        Me.ComboBoxMoveClosestCategory.Sorted = True
        Me.ComboBoxMoveClosestCategory.TabIndex = 0
        '
        'DeleteElementsButton
        '
        Me.DeleteElementsButton.Location = New System.Drawing.Point(7, 408)
        Me.DeleteElementsButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.DeleteElementsButton.Name = "DeleteElementsButton"
        Me.DeleteElementsButton.Size = New System.Drawing.Size(254, 27)
        Me.DeleteElementsButton.TabIndex = 27
        Me.DeleteElementsButton.TabStop = False
        Me.DeleteElementsButton.Text = "Delete Filtered Categories/Elements"
        Me.ToolTip1.SetToolTip(Me.DeleteElementsButton, "Does not modify elements in linked models.")
        Me.DeleteElementsButton.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.BackColor = System.Drawing.Color.White
        Me.TabPage3.Controls.Add(Me.GroupBox2)
        Me.TabPage3.Controls.Add(Me.GroupBox1)
        Me.TabPage3.Location = New System.Drawing.Point(4, 24)
        Me.TabPage3.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TabPage3.Size = New System.Drawing.Size(575, 676)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "EXCEL"
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.WriteParamFromXLButton)
        Me.GroupBox2.Controls.Add(Me.ImportDataNotInFilterCheckBox)
        Me.GroupBox2.Controls.Add(Me.EnableParamCreateCheckBox)
        Me.GroupBox2.Controls.Add(Me.ImportLabel)
        Me.GroupBox2.Location = New System.Drawing.Point(5, 576)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox2.Size = New System.Drawing.Size(562, 80)
        Me.GroupBox2.TabIndex = 48
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Import"
        '
        'WriteParamFromXLButton
        '
        Me.WriteParamFromXLButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.WriteParamFromXLButton.BackgroundImage = CType(resources.GetObject("WriteParamFromXLButton.BackgroundImage"), System.Drawing.Image)
        Me.WriteParamFromXLButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.WriteParamFromXLButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WriteParamFromXLButton.Location = New System.Drawing.Point(400, 12)
        Me.WriteParamFromXLButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.WriteParamFromXLButton.Name = "WriteParamFromXLButton"
        Me.WriteParamFromXLButton.Size = New System.Drawing.Size(155, 61)
        Me.WriteParamFromXLButton.TabIndex = 33
        Me.ToolTip1.SetToolTip(Me.WriteParamFromXLButton, "Does not modify elements in linked models.")
        Me.WriteParamFromXLButton.UseVisualStyleBackColor = True
        '
        'ImportDataNotInFilterCheckBox
        '
        Me.ImportDataNotInFilterCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ImportDataNotInFilterCheckBox.AutoSize = True
        Me.ImportDataNotInFilterCheckBox.Checked = True
        Me.ImportDataNotInFilterCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ImportDataNotInFilterCheckBox.Location = New System.Drawing.Point(7, 54)
        Me.ImportDataNotInFilterCheckBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ImportDataNotInFilterCheckBox.Name = "ImportDataNotInFilterCheckBox"
        Me.ImportDataNotInFilterCheckBox.Size = New System.Drawing.Size(244, 19)
        Me.ImportDataNotInFilterCheckBox.TabIndex = 46
        Me.ImportDataNotInFilterCheckBox.Text = "All Excel Elements (not just those filtered)"
        Me.ToolTip1.SetToolTip(Me.ImportDataNotInFilterCheckBox, "Unchecking this will only import data for those elements filtered/listed at the r" &
        "ight in the Parameter Transformer selected items ")
        Me.ImportDataNotInFilterCheckBox.UseVisualStyleBackColor = True
        '
        'EnableParamCreateCheckBox
        '
        Me.EnableParamCreateCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.EnableParamCreateCheckBox.AutoSize = True
        Me.EnableParamCreateCheckBox.Location = New System.Drawing.Point(7, 27)
        Me.EnableParamCreateCheckBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.EnableParamCreateCheckBox.Name = "EnableParamCreateCheckBox"
        Me.EnableParamCreateCheckBox.Size = New System.Drawing.Size(193, 19)
        Me.EnableParamCreateCheckBox.TabIndex = 44
        Me.EnableParamCreateCheckBox.Text = "Enable New Parameter Creation"
        Me.EnableParamCreateCheckBox.UseVisualStyleBackColor = True
        '
        'ImportLabel
        '
        Me.ImportLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ImportLabel.AutoSize = True
        Me.ImportLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ImportLabel.Location = New System.Drawing.Point(289, 12)
        Me.ImportLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.ImportLabel.Name = "ImportLabel"
        Me.ImportLabel.Size = New System.Drawing.Size(77, Me.Yearnum)
        Me.ImportLabel.TabIndex = 37
        Me.ImportLabel.Text = "Import:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.MultiSchedLabel)
        Me.GroupBox1.Controls.Add(Me.UseTemplateElementsButton)
        Me.GroupBox1.Controls.Add(Me.UseNewCreationParametersRadioButton)
        Me.GroupBox1.Controls.Add(Me.ExportToCSVButton)
        Me.GroupBox1.Controls.Add(Me.ExportToExcelButton)
        Me.GroupBox1.Controls.Add(Me.ParamListSearchTextBox)
        Me.GroupBox1.Controls.Add(Me.UseProjectPathCheckBox)
        Me.GroupBox1.Controls.Add(Me.SearchLabel)
        Me.GroupBox1.Controls.Add(Me.ExportOneInstancePerTypeCheckBox)
        Me.GroupBox1.Controls.Add(Me.UseScheduledElementsButton)
        Me.GroupBox1.Controls.Add(Me.TemplateBrowseButton)
        Me.GroupBox1.Controls.Add(Me.TemplatePathTextBox)
        Me.GroupBox1.Controls.Add(Me.EnableDataValidationCheckbox)
        Me.GroupBox1.Controls.Add(Me.ClearParamToUseButton)
        Me.GroupBox1.Controls.Add(Me.EditExistingButton)
        Me.GroupBox1.Controls.Add(Me.MoveUpButton)
        Me.GroupBox1.Controls.Add(Me.ExportLabel)
        Me.GroupBox1.Controls.Add(Me.MoveDownButton)
        Me.GroupBox1.Controls.Add(Me.RemoveFromListButton)
        Me.GroupBox1.Controls.Add(Me.AddToListButton)
        Me.GroupBox1.Controls.Add(Me.ListBoxParamsToExport)
        Me.GroupBox1.Controls.Add(Me.ListBoxParams)
        Me.GroupBox1.Controls.Add(Me.ListBoxSchedules)
        Me.GroupBox1.Controls.Add(Me.RadioButtonExistingFile)
        Me.GroupBox1.Controls.Add(Me.RadioButtonExistingTemplate)
        Me.GroupBox1.Controls.Add(Me.RadioButtonScheduledParams)
        Me.GroupBox1.Controls.Add(Me.RadioButtonSelectedParams)
        Me.GroupBox1.Location = New System.Drawing.Point(7, 7)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox1.Size = New System.Drawing.Size(560, 562)
        Me.GroupBox1.TabIndex = 12
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Parameters to Export"
        '
        'MultiSchedLabel
        '
        Me.MultiSchedLabel.AutoSize = True
        Me.MultiSchedLabel.BackColor = System.Drawing.Color.Transparent
        Me.MultiSchedLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MultiSchedLabel.ForeColor = System.Drawing.Color.ForestGreen
        Me.MultiSchedLabel.Location = New System.Drawing.Point(358, 103)
        Me.MultiSchedLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.MultiSchedLabel.Name = "MultiSchedLabel"
        Me.MultiSchedLabel.Size = New System.Drawing.Size(149, 52)
        Me.MultiSchedLabel.TabIndex = 63
        Me.MultiSchedLabel.Text = "Each selected schedule will " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "be exported as a separate file " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "containing on" &
        "ly the elements " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "visible in the schedule."
        Me.MultiSchedLabel.Visible = False
        '
        'UseTemplateElementsButton
        '
        Me.UseTemplateElementsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.UseTemplateElementsButton.Location = New System.Drawing.Point(12, 104)
        Me.UseTemplateElementsButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.UseTemplateElementsButton.Name = "UseTemplateElementsButton"
        Me.UseTemplateElementsButton.Size = New System.Drawing.Size(268, 42)
        Me.UseTemplateElementsButton.TabIndex = 62
        Me.UseTemplateElementsButton.Text = "Use Template Elements as Selection Set"
        Me.ToolTip1.SetToolTip(Me.UseTemplateElementsButton, "Read elements from Excel file and set as the current selection.")
        Me.UseTemplateElementsButton.UseVisualStyleBackColor = True
        Me.UseTemplateElementsButton.Visible = False
        '
        'UseNewCreationParametersRadioButton
        '
        Me.UseNewCreationParametersRadioButton.AutoSize = True
        Me.UseNewCreationParametersRadioButton.Location = New System.Drawing.Point(12, 46)
        Me.UseNewCreationParametersRadioButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.UseNewCreationParametersRadioButton.Name = "UseNewCreationParametersRadioButton"
        Me.UseNewCreationParametersRadioButton.Size = New System.Drawing.Size(221, 19)
        Me.UseNewCreationParametersRadioButton.TabIndex = 61
        Me.UseNewCreationParametersRadioButton.TabStop = True
        Me.UseNewCreationParametersRadioButton.Text = "<New> Element Creation Parameters"
        Me.ToolTip1.SetToolTip(Me.UseNewCreationParametersRadioButton, resources.GetString("UseNewCreationParametersRadioButton.ToolTip"))
        Me.UseNewCreationParametersRadioButton.UseVisualStyleBackColor = True
        '
        'ExportToCSVButton
        '
        Me.ExportToCSVButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ExportToCSVButton.Location = New System.Drawing.Point(439, 527)
        Me.ExportToCSVButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ExportToCSVButton.Name = "ExportToCSVButton"
        Me.ExportToCSVButton.Size = New System.Drawing.Size(114, 27)
        Me.ExportToCSVButton.TabIndex = 60
        Me.ExportToCSVButton.Text = "Export to .csv"
        Me.ToolTip1.SetToolTip(Me.ExportToCSVButton, "Export to a comma delimited .csv file")
        Me.ExportToCSVButton.UseVisualStyleBackColor = True
        '
        'ExportToExcelButton
        '
        Me.ExportToExcelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ExportToExcelButton.BackgroundImage = CType(resources.GetObject("ExportToExcelButton.BackgroundImage"), System.Drawing.Image)
        Me.ExportToExcelButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.ExportToExcelButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ExportToExcelButton.Location = New System.Drawing.Point(398, 459)
        Me.ExportToExcelButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ExportToExcelButton.Name = "ExportToExcelButton"
        Me.ExportToExcelButton.Size = New System.Drawing.Size(155, 61)
        Me.ExportToExcelButton.TabIndex = 34
        Me.ExportToExcelButton.UseVisualStyleBackColor = True
        '
        'ParamListSearchTextBox
        '
        Me.ParamListSearchTextBox.Location = New System.Drawing.Point(124, 73)
        Me.ParamListSearchTextBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ParamListSearchTextBox.Name = "ParamListSearchTextBox"
        Me.ParamListSearchTextBox.Size = New System.Drawing.Size(156, 23)
        Me.ParamListSearchTextBox.TabIndex = 56
        '
        'UseProjectPathCheckBox
        '
        Me.UseProjectPathCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.UseProjectPathCheckBox.AutoSize = True
        Me.UseProjectPathCheckBox.Location = New System.Drawing.Point(5, 481)
        Me.UseProjectPathCheckBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.UseProjectPathCheckBox.Name = "UseProjectPathCheckBox"
        Me.UseProjectPathCheckBox.Size = New System.Drawing.Size(209, 19)
        Me.UseProjectPathCheckBox.TabIndex = 58
        Me.UseProjectPathCheckBox.Text = "Default Save Path to Central Folder"
        Me.ToolTip1.SetToolTip(Me.UseProjectPathCheckBox, "Default save path to start in central path.")
        Me.UseProjectPathCheckBox.UseVisualStyleBackColor = True
        '
        'SearchLabel
        '
        Me.SearchLabel.AutoSize = True
        Me.SearchLabel.Location = New System.Drawing.Point(41, 76)
        Me.SearchLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.SearchLabel.Name = "SearchLabel"
        Me.SearchLabel.Size = New System.Drawing.Size(45, 15)
        Me.SearchLabel.TabIndex = 57
        Me.SearchLabel.Text = "Search:"
        '
        'ExportOneInstancePerTypeCheckBox
        '
        Me.ExportOneInstancePerTypeCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ExportOneInstancePerTypeCheckBox.AutoSize = True
        Me.ExportOneInstancePerTypeCheckBox.Location = New System.Drawing.Point(5, 499)
        Me.ExportOneInstancePerTypeCheckBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ExportOneInstancePerTypeCheckBox.Name = "ExportOneInstancePerTypeCheckBox"
        Me.ExportOneInstancePerTypeCheckBox.Size = New System.Drawing.Size(207, 19)
        Me.ExportOneInstancePerTypeCheckBox.TabIndex = 55
        Me.ExportOneInstancePerTypeCheckBox.Text = "Export Only One Instance Per Type"
        Me.ToolTip1.SetToolTip(Me.ExportOneInstancePerTypeCheckBox, "Great for editing type parameters.  Edits to instance parameters will only affect " &
        "the instance exported.")
        Me.ExportOneInstancePerTypeCheckBox.UseVisualStyleBackColor = True
        '
        'UseScheduledElementsButton
        '
        Me.UseScheduledElementsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.UseScheduledElementsButton.Location = New System.Drawing.Point(12, 414)
        Me.UseScheduledElementsButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.UseScheduledElementsButton.Name = "UseScheduledElementsButton"
        Me.UseScheduledElementsButton.Size = New System.Drawing.Size(268, 42)
        Me.UseScheduledElementsButton.TabIndex = 54
        Me.UseScheduledElementsButton.Text = "Use Scheduled Elements as Selection Set"
        Me.ToolTip1.SetToolTip(Me.UseScheduledElementsButton, "Unless set, export will use elements filtered/selected by this tool and not the s" &
        "chedule filters in Revit.")
        Me.UseScheduledElementsButton.UseVisualStyleBackColor = True
        Me.UseScheduledElementsButton.Visible = False
        '
        'TemplateBrowseButton
        '
        Me.TemplateBrowseButton.Location = New System.Drawing.Point(250, 70)
        Me.TemplateBrowseButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TemplateBrowseButton.Name = "TemplateBrowseButton"
        Me.TemplateBrowseButton.Size = New System.Drawing.Size(33, 27)
        Me.TemplateBrowseButton.TabIndex = 52
        Me.TemplateBrowseButton.Text = "..."
        Me.TemplateBrowseButton.UseVisualStyleBackColor = True
        '
        'TemplatePathTextBox
        '
        Me.TemplatePathTextBox.Location = New System.Drawing.Point(26, 73)
        Me.TemplatePathTextBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TemplatePathTextBox.Name = "TemplatePathTextBox"
        Me.TemplatePathTextBox.Size = New System.Drawing.Size(216, 23)
        Me.TemplatePathTextBox.TabIndex = 51
        Me.TemplatePathTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'EnableDataValidationCheckbox
        '
        Me.EnableDataValidationCheckbox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.EnableDataValidationCheckbox.AutoSize = True
    End Sub

End Class
