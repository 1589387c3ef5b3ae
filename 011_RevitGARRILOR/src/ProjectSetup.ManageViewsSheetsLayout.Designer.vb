Partial Class ProjectSetup
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart3()
        Dim DataGridViewCellStyle76 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle77 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle78 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle79 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle80 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle81 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle82 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle83 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        DataGridViewCellStyle76.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.LinkedDependentViewsForReferenceDataGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle76
        Me.LinkedDependentViewsForReferenceDataGridView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LinkedDependentViewsForReferenceDataGridView.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.LinkedDependentViewsForReferenceDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.LinkedDependentViewsForReferenceDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.LinkedDepViewName, Me.LinkedDepViewScopeBox, Me.LinkedDepViewScale, Me.LinkedDepViewDependency})
        Me.LinkedDependentViewsForReferenceDataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.LinkedDependentViewsForReferenceDataGridView.Location = New System.Drawing.Point(18, 27)
        Me.LinkedDependentViewsForReferenceDataGridView.Name = "LinkedDependentViewsForReferenceDataGridView"
        Me.LinkedDependentViewsForReferenceDataGridView.RowHeadersVisible = False
        Me.LinkedDependentViewsForReferenceDataGridView.Size = New System.Drawing.Size(500, 497)
        Me.LinkedDependentViewsForReferenceDataGridView.TabIndex = 8
        '
        'LinkedDepViewName
        '
        Me.LinkedDepViewName.HeaderText = "Name"
        Me.LinkedDepViewName.Name = "LinkedDepViewName"
        Me.LinkedDepViewName.ReadOnly = True
        Me.LinkedDepViewName.Width = 60
        '
        'LinkedDepViewScopeBox
        '
        Me.LinkedDepViewScopeBox.HeaderText = "Scope Box"
        Me.LinkedDepViewScopeBox.Name = "LinkedDepViewScopeBox"
        Me.LinkedDepViewScopeBox.ReadOnly = True
        Me.LinkedDepViewScopeBox.Width = 84
        '
        'LinkedDepViewScale
        '
        Me.LinkedDepViewScale.HeaderText = "Scale"
        Me.LinkedDepViewScale.Name = "LinkedDepViewScale"
        Me.LinkedDepViewScale.ReadOnly = True
        Me.LinkedDepViewScale.Width = 59
        '
        'LinkedDepViewDependency
        '
        Me.LinkedDepViewDependency.HeaderText = "Dependency"
        Me.LinkedDepViewDependency.Name = "LinkedDepViewDependency"
        Me.LinkedDepViewDependency.ReadOnly = True
        Me.LinkedDepViewDependency.Width = 93
        '
        'GroupBox11
        '
        Me.GroupBox11.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox11.Controls.Add(Me.RemoveDependentsButton)
        Me.GroupBox11.Controls.Add(Me.SelectParentViewsDataGridView)
        Me.GroupBox11.Location = New System.Drawing.Point(23, 28)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Size = New System.Drawing.Size(541, 262)
        Me.GroupBox11.TabIndex = 15
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Text = "Select Existing Parent Plan Views from Current Model"
        '
        'RemoveDependentsButton
        '
        Me.RemoveDependentsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.RemoveDependentsButton.Location = New System.Drawing.Point(221, 233)
        Me.RemoveDependentsButton.Name = "RemoveDependentsButton"
        Me.RemoveDependentsButton.Size = New System.Drawing.Size(300, 23)
        Me.RemoveDependentsButton.TabIndex = 14
        Me.RemoveDependentsButton.Text = "Remove Existing Dependents from Selected"
        Me.RemoveDependentsButton.UseVisualStyleBackColor = True
        '
        'SelectParentViewsDataGridView
        '
        Me.SelectParentViewsDataGridView.AllowUserToAddRows = False
        DataGridViewCellStyle77.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.SelectParentViewsDataGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle77
        Me.SelectParentViewsDataGridView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.SelectParentViewsDataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.SelectParentViewsDataGridView.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.SelectParentViewsDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.SelectParentViewsDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ParentViewName, Me.ParentViewScale, Me.ParentViewLevel, Me.ParentViewHasDependents, Me.ParentElemIDColumn})
        Me.SelectParentViewsDataGridView.Location = New System.Drawing.Point(15, 19)
        Me.SelectParentViewsDataGridView.Name = "SelectParentViewsDataGridView"
        Me.SelectParentViewsDataGridView.RowHeadersVisible = False
        Me.SelectParentViewsDataGridView.Size = New System.Drawing.Size(506, 198)
        Me.SelectParentViewsDataGridView.TabIndex = 10
        '
        'ParentViewName
        '
        Me.ParentViewName.HeaderText = "Name"
        Me.ParentViewName.Name = "ParentViewName"
        Me.ParentViewName.ReadOnly = True
        Me.ParentViewName.Width = 60
        '
        'ParentViewScale
        '
        Me.ParentViewScale.HeaderText = "Scale"
        Me.ParentViewScale.Name = "ParentViewScale"
        Me.ParentViewScale.ReadOnly = True
        Me.ParentViewScale.Width = 59
        '
        'ParentViewLevel
        '
        Me.ParentViewLevel.HeaderText = "Level"
        Me.ParentViewLevel.Name = "ParentViewLevel"
        Me.ParentViewLevel.ReadOnly = True
        Me.ParentViewLevel.Width = 58
        '
        'ParentViewHasDependents
        '
        Me.ParentViewHasDependents.HeaderText = "Has Dependents?"
        Me.ParentViewHasDependents.Name = "ParentViewHasDependents"
        Me.ParentViewHasDependents.ReadOnly = True
        Me.ParentViewHasDependents.Width = 108
        '
        'ParentElemIDColumn
        '
        Me.ParentElemIDColumn.HeaderText = "ElementID"
        Me.ParentElemIDColumn.Name = "ParentElemIDColumn"
        Me.ParentElemIDColumn.Visible = False
        '
        'GroupBox6
        '
        Me.GroupBox6.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox6.BackColor = System.Drawing.Color.AliceBlue
        Me.GroupBox6.Controls.Add(Me.CreateDependentsFromLinkRadioButton)
        Me.GroupBox6.Controls.Add(Me.DepLinkNamingLabel)
        Me.GroupBox6.Controls.Add(Me.DependentNamesDataGridView)
        Me.GroupBox6.Controls.Add(Me.CreateDependentsFromScopeRadioButton)
        Me.GroupBox6.Controls.Add(Me.CreateDependentsFromScopeBoxButton)
        Me.GroupBox6.Controls.Add(Me.DepScopeNamingLabel)
        Me.GroupBox6.Controls.Add(Me.ProjectScopeBoxesCheckedListBox)
        Me.GroupBox6.Controls.Add(Me.SelectScopeBoxLabel)
        Me.GroupBox6.Controls.Add(Me.SelectParentLabel)
        Me.GroupBox6.Location = New System.Drawing.Point(23, 296)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(541, 274)
        Me.GroupBox6.TabIndex = 12
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Create Dependents"
        '
        'CreateDependentsFromLinkRadioButton
        '
        Me.CreateDependentsFromLinkRadioButton.AutoSize = True
        Me.CreateDependentsFromLinkRadioButton.Location = New System.Drawing.Point(229, 16)
        Me.CreateDependentsFromLinkRadioButton.Name = "CreateDependentsFromLinkRadioButton"
        Me.CreateDependentsFromLinkRadioButton.Size = New System.Drawing.Size(243, 17)
        Me.CreateDependentsFromLinkRadioButton.TabIndex = 7
        Me.CreateDependentsFromLinkRadioButton.Text = "Match Dependents in Current or Linked Model"
        Me.CreateDependentsFromLinkRadioButton.UseVisualStyleBackColor = True
        '
        'DepLinkNamingLabel
        '
        Me.DepLinkNamingLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DepLinkNamingLabel.AutoSize = True
        Me.DepLinkNamingLabel.Location = New System.Drawing.Point(14, 213)
        Me.DepLinkNamingLabel.Name = "DepLinkNamingLabel"
        Me.DepLinkNamingLabel.Size = New System.Drawing.Size(174, 26)
        Me.DepLinkNamingLabel.TabIndex = 8
        Me.DepLinkNamingLabel.Text = "Naming Convention:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "   [Parent Name] - [Name Appendix]"
        Me.DepLinkNamingLabel.Visible = False
        '
        'DependentNamesDataGridView
        '
        DataGridViewCellStyle78.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.DependentNamesDataGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle78
        Me.DependentNamesDataGridView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DependentNamesDataGridView.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.DependentNamesDataGridView.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.DependentNamesDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DependentNamesDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn2, Me.DependentViewExtentsColumn})
        Me.DependentNamesDataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        DataGridViewCellStyle79.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle79.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle79.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle79.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle79.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle79.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle79.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DependentNamesDataGridView.DefaultCellStyle = DataGridViewCellStyle79
        Me.DependentNamesDataGridView.Location = New System.Drawing.Point(17, 52)
        Me.DependentNamesDataGridView.Name = "DependentNamesDataGridView"
        Me.DependentNamesDataGridView.RowHeadersWidth = 25
        Me.DependentNamesDataGridView.Size = New System.Drawing.Size(504, 153)
        Me.DependentNamesDataGridView.TabIndex = 4
        Me.DependentNamesDataGridView.Visible = False
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "Name Appendix"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.Width = 98
        '
        'DependentViewExtentsColumn
        '
        DataGridViewCellStyle80.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.DependentViewExtentsColumn.DefaultCellStyle = DataGridViewCellStyle80
        Me.DependentViewExtentsColumn.HeaderText = "View Crop Region"
        Me.DependentViewExtentsColumn.Name = "DependentViewExtentsColumn"
        Me.DependentViewExtentsColumn.ReadOnly = True
        Me.DependentViewExtentsColumn.Width = 107
        '
        'CreateDependentsFromScopeRadioButton
        '
        Me.CreateDependentsFromScopeRadioButton.AutoSize = True
        Me.CreateDependentsFromScopeRadioButton.Checked = True
        Me.CreateDependentsFromScopeRadioButton.Location = New System.Drawing.Point(27, 16)
        Me.CreateDependentsFromScopeRadioButton.Name = "CreateDependentsFromScopeRadioButton"
        Me.CreateDependentsFromScopeRadioButton.Size = New System.Drawing.Size(114, 17)
        Me.CreateDependentsFromScopeRadioButton.TabIndex = 6
        Me.CreateDependentsFromScopeRadioButton.TabStop = True
        Me.CreateDependentsFromScopeRadioButton.Text = "From Scope Boxes"
        Me.CreateDependentsFromScopeRadioButton.UseVisualStyleBackColor = True
        '
        'CreateDependentsFromScopeBoxButton
        '
        Me.CreateDependentsFromScopeBoxButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CreateDependentsFromScopeBoxButton.Location = New System.Drawing.Point(15, 245)
        Me.CreateDependentsFromScopeBoxButton.Name = "CreateDependentsFromScopeBoxButton"
        Me.CreateDependentsFromScopeBoxButton.Size = New System.Drawing.Size(506, 23)
        Me.CreateDependentsFromScopeBoxButton.TabIndex = 5
        Me.CreateDependentsFromScopeBoxButton.Text = "Create for Selected Parent Views"
        Me.CreateDependentsFromScopeBoxButton.UseVisualStyleBackColor = True
        '
        'DepScopeNamingLabel
        '
        Me.DepScopeNamingLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DepScopeNamingLabel.AutoSize = True
        Me.DepScopeNamingLabel.Location = New System.Drawing.Point(14, 213)
        Me.DepScopeNamingLabel.Name = "DepScopeNamingLabel"
        Me.DepScopeNamingLabel.Size = New System.Drawing.Size(182, 26)
        Me.DepScopeNamingLabel.TabIndex = 4
        Me.DepScopeNamingLabel.Text = "Naming Convention:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "   [Parent Name] - [Scope Box Name]"
        '
        'ProjectScopeBoxesCheckedListBox
        '
        Me.ProjectScopeBoxesCheckedListBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ProjectScopeBoxesCheckedListBox.CheckOnClick = True
        Me.ProjectScopeBoxesCheckedListBox.FormattingEnabled = True
        Me.ProjectScopeBoxesCheckedListBox.Location = New System.Drawing.Point(17, 52)
        Me.ProjectScopeBoxesCheckedListBox.Name = "ProjectScopeBoxesCheckedListBox"
        Me.ProjectScopeBoxesCheckedListBox.Size = New System.Drawing.Size(504, 109)
        Me.ProjectScopeBoxesCheckedListBox.Sorted = True
        Me.ProjectScopeBoxesCheckedListBox.TabIndex = 2
        '
        'SelectScopeBoxLabel
        '
        Me.SelectScopeBoxLabel.AutoSize = True
        Me.SelectScopeBoxLabel.Location = New System.Drawing.Point(14, 37)
        Me.SelectScopeBoxLabel.Name = "SelectScopeBoxLabel"
        Me.SelectScopeBoxLabel.Size = New System.Drawing.Size(171, 13)
        Me.SelectScopeBoxLabel.TabIndex = 3
        Me.SelectScopeBoxLabel.Text = "Select Project Scope Boxes Below"
        '
        'SelectParentLabel
        '
        Me.SelectParentLabel.AutoSize = True
        Me.SelectParentLabel.Location = New System.Drawing.Point(14, 37)
        Me.SelectParentLabel.Name = "SelectParentLabel"
        Me.SelectParentLabel.Size = New System.Drawing.Size(214, 13)
        Me.SelectParentLabel.TabIndex = 7
        Me.SelectParentLabel.Text = "Select Parent in Linked View List at Right ->"
        Me.SelectParentLabel.Visible = False
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.ManageViewsSearchTextBox)
        Me.TabPage5.Controls.Add(Me.GroupBox5)
        Me.TabPage5.Controls.Add(Me.Label7)
        Me.TabPage5.Location = New System.Drawing.Point(204, 4)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage5.Size = New System.Drawing.Size(1151, 573)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "MANAGE VIEWS AND VIEWPORTS"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'ManageViewsSearchTextBox
        '
        Me.ManageViewsSearchTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ManageViewsSearchTextBox.Location = New System.Drawing.Point(875, 6)
        Me.ManageViewsSearchTextBox.Name = "ManageViewsSearchTextBox"
        Me.ManageViewsSearchTextBox.Size = New System.Drawing.Size(228, 20)
        Me.ManageViewsSearchTextBox.TabIndex = 14
        '
        'GroupBox5
        '
        Me.GroupBox5.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox5.Controls.Add(Me.GroupBox12)
        Me.GroupBox5.Controls.Add(Me.CheckBoxAnnotationsOff)
        Me.GroupBox5.Controls.Add(Me.LabelNumSelectedViews)
        Me.GroupBox5.Controls.Add(Me.ComputeSelectedButton)
        Me.GroupBox5.Controls.Add(Me.ManageViewportLocationsCheckBox)
        Me.GroupBox5.Controls.Add(Me.ManageViewsPasteXYButton)
        Me.GroupBox5.Controls.Add(Me.LinkedViewportsDataGridView)
        Me.GroupBox5.Controls.Add(Me.ManageViewsEditInExcelButton)
        Me.GroupBox5.Controls.Add(Me.GroupBox17)
        Me.GroupBox5.Controls.Add(Me.ManageViewsReloadExcelButton)
        Me.GroupBox5.Controls.Add(Me.ManageViewsApplyChangesButton)
        Me.GroupBox5.Controls.Add(Me.GroupBox18)
        Me.GroupBox5.Controls.Add(Me.ManageViewsDiscardButton)
        Me.GroupBox5.Controls.Add(Me.ManageViewsDataGridView)
        Me.GroupBox5.Controls.Add(Me.LinkedViewportsLabel)
        Me.GroupBox5.Controls.Add(Me.ManageviewspasteLabel)
        Me.GroupBox5.Location = New System.Drawing.Point(20, 27)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(1136, 543)
        Me.GroupBox5.TabIndex = 13
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Manage Views (Make edits then click 'Apply Changes') [Use the Parameter Transform" &
    "er for control over additional parameters and properties]"
        '
        'GroupBox12
        '
        Me.GroupBox12.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox12.Controls.Add(Me.ViewportMiddleCenterRadioButton)
        Me.GroupBox12.Controls.Add(Me.ViewportBottomRightRadioButton)
        Me.GroupBox12.Controls.Add(Me.ViewportBottomCenterRadioButton)
        Me.GroupBox12.Controls.Add(Me.ViewportBottomLeftRadioButton)
        Me.GroupBox12.Controls.Add(Me.ViewportMiddleRightRadioButton)
        Me.GroupBox12.Controls.Add(Me.ViewportMiddleLeftRadioButton)
        Me.GroupBox12.Controls.Add(Me.ViewportTopRightRadioButton)
        Me.GroupBox12.Controls.Add(Me.ViewportTopCenterRadioButton)
        Me.GroupBox12.Controls.Add(Me.ViewportTopLeftRadioButton)
        Me.GroupBox12.Controls.Add(Me.GroupBox13)
        Me.GroupBox12.Location = New System.Drawing.Point(968, 464)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Size = New System.Drawing.Size(156, 73)
        Me.GroupBox12.TabIndex = 54
        Me.GroupBox12.TabStop = False
        Me.GroupBox12.Text = "Origin of Viewport"
        Me.ToolTip1.SetToolTip(Me.GroupBox12, "Viewport coordinates to report and edit.  Try setting viewport coordinates above " &
    "to 0,0 using various origins to understand placement.")
        '
        'ViewportMiddleCenterRadioButton
        '
        Me.ViewportMiddleCenterRadioButton.AutoSize = True
        Me.ViewportMiddleCenterRadioButton.Location = New System.Drawing.Point(73, 35)
        Me.ViewportMiddleCenterRadioButton.Name = "ViewportMiddleCenterRadioButton"
        Me.ViewportMiddleCenterRadioButton.Size = New System.Drawing.Size(14, 13)
        Me.ViewportMiddleCenterRadioButton.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.ViewportMiddleCenterRadioButton, "Middle Center")
        Me.ViewportMiddleCenterRadioButton.UseVisualStyleBackColor = True
        '
        'ViewportBottomRightRadioButton
        '
        Me.ViewportBottomRightRadioButton.AutoSize = True
        Me.ViewportBottomRightRadioButton.Location = New System.Drawing.Point(125, 53)
        Me.ViewportBottomRightRadioButton.Name = "ViewportBottomRightRadioButton"
        Me.ViewportBottomRightRadioButton.Size = New System.Drawing.Size(14, 13)
        Me.ViewportBottomRightRadioButton.TabIndex = 8
        Me.ToolTip1.SetToolTip(Me.ViewportBottomRightRadioButton, "Bottom Right")
        Me.ViewportBottomRightRadioButton.UseVisualStyleBackColor = True
        '
        'ViewportBottomCenterRadioButton
        '
        Me.ViewportBottomCenterRadioButton.AutoSize = True
        Me.ViewportBottomCenterRadioButton.Location = New System.Drawing.Point(73, 53)
        Me.ViewportBottomCenterRadioButton.Name = "ViewportBottomCenterRadioButton"
        Me.ViewportBottomCenterRadioButton.Size = New System.Drawing.Size(14, 13)
        Me.ViewportBottomCenterRadioButton.TabIndex = 7
        Me.ToolTip1.SetToolTip(Me.ViewportBottomCenterRadioButton, "Bottom Center")
        Me.ViewportBottomCenterRadioButton.UseVisualStyleBackColor = True
        '
        'ViewportBottomLeftRadioButton
        '
        Me.ViewportBottomLeftRadioButton.AutoSize = True
        Me.ViewportBottomLeftRadioButton.Checked = True
        Me.ViewportBottomLeftRadioButton.Location = New System.Drawing.Point(21, 53)
        Me.ViewportBottomLeftRadioButton.Name = "ViewportBottomLeftRadioButton"
        Me.ViewportBottomLeftRadioButton.Size = New System.Drawing.Size(14, 13)
        Me.ViewportBottomLeftRadioButton.TabIndex = 6
        Me.ViewportBottomLeftRadioButton.TabStop = True
        Me.ToolTip1.SetToolTip(Me.ViewportBottomLeftRadioButton, "Bottom Left")
        Me.ViewportBottomLeftRadioButton.UseVisualStyleBackColor = True
        '
        'ViewportMiddleRightRadioButton
        '
        Me.ViewportMiddleRightRadioButton.AutoSize = True
        Me.ViewportMiddleRightRadioButton.Location = New System.Drawing.Point(125, 35)
        Me.ViewportMiddleRightRadioButton.Name = "ViewportMiddleRightRadioButton"
        Me.ViewportMiddleRightRadioButton.Size = New System.Drawing.Size(14, 13)
        Me.ViewportMiddleRightRadioButton.TabIndex = 5
        Me.ToolTip1.SetToolTip(Me.ViewportMiddleRightRadioButton, "Middle Right")
        Me.ViewportMiddleRightRadioButton.UseVisualStyleBackColor = True
        '
        'ViewportMiddleLeftRadioButton
        '
        Me.ViewportMiddleLeftRadioButton.AutoSize = True
        Me.ViewportMiddleLeftRadioButton.Location = New System.Drawing.Point(21, 35)
        Me.ViewportMiddleLeftRadioButton.Name = "ViewportMiddleLeftRadioButton"
        Me.ViewportMiddleLeftRadioButton.Size = New System.Drawing.Size(14, 13)
        Me.ViewportMiddleLeftRadioButton.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.ViewportMiddleLeftRadioButton, "Middle Left")
        Me.ViewportMiddleLeftRadioButton.UseVisualStyleBackColor = True
        '
        'ViewportTopRightRadioButton
        '
        Me.ViewportTopRightRadioButton.AutoSize = True
        Me.ViewportTopRightRadioButton.Location = New System.Drawing.Point(125, 17)
        Me.ViewportTopRightRadioButton.Name = "ViewportTopRightRadioButton"
        Me.ViewportTopRightRadioButton.Size = New System.Drawing.Size(14, 13)
        Me.ViewportTopRightRadioButton.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.ViewportTopRightRadioButton, "Top Right")
        Me.ViewportTopRightRadioButton.UseVisualStyleBackColor = True
        '
        'ViewportTopCenterRadioButton
        '
        Me.ViewportTopCenterRadioButton.AutoSize = True
        Me.ViewportTopCenterRadioButton.Location = New System.Drawing.Point(73, 17)
        Me.ViewportTopCenterRadioButton.Name = "ViewportTopCenterRadioButton"
        Me.ViewportTopCenterRadioButton.Size = New System.Drawing.Size(14, 13)
        Me.ViewportTopCenterRadioButton.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.ViewportTopCenterRadioButton, "Top Center")
        Me.ViewportTopCenterRadioButton.UseVisualStyleBackColor = True
        '
        'ViewportTopLeftRadioButton
        '
        Me.ViewportTopLeftRadioButton.AutoSize = True
        Me.ViewportTopLeftRadioButton.Location = New System.Drawing.Point(21, 17)
        Me.ViewportTopLeftRadioButton.Name = "ViewportTopLeftRadioButton"
        Me.ViewportTopLeftRadioButton.Size = New System.Drawing.Size(14, 13)
        Me.ViewportTopLeftRadioButton.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.ViewportTopLeftRadioButton, "Top Left")
        Me.ViewportTopLeftRadioButton.UseVisualStyleBackColor = True
        '
        'GroupBox13
        '
        Me.GroupBox13.Location = New System.Drawing.Point(27, 17)
        Me.GroupBox13.Name = "GroupBox13"
        Me.GroupBox13.Size = New System.Drawing.Size(104, 46)
        Me.GroupBox13.TabIndex = 9
        Me.GroupBox13.TabStop = False
        '
        'CheckBoxAnnotationsOff
        '
        Me.CheckBoxAnnotationsOff.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxAnnotationsOff.AutoSize = True
        Me.CheckBoxAnnotationsOff.Location = New System.Drawing.Point(545, 440)
        Me.CheckBoxAnnotationsOff.Name = "CheckBoxAnnotationsOff"
        Me.CheckBoxAnnotationsOff.Size = New System.Drawing.Size(279, 17)
        Me.CheckBoxAnnotationsOff.TabIndex = 53
        Me.CheckBoxAnnotationsOff.Text = "Compute Viewport Titles with Annotations Off (Slower)"
        Me.ToolTip1.SetToolTip(Me.CheckBoxAnnotationsOff, "Disregard annotations, such as grids, that can affect the coordinates of the viewp" &
    "ort title." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Note that this setting does not affect" &
    " the viewport coordinates.")
        Me.CheckBoxAnnotationsOff.UseVisualStyleBackColor = True
        '
        'LabelNumSelectedViews
        '
        Me.LabelNumSelectedViews.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelNumSelectedViews.AutoSize = True
        Me.LabelNumSelectedViews.ForeColor = System.Drawing.Color.SteelBlue
        Me.LabelNumSelectedViews.Location = New System.Drawing.Point(12, 448)
        Me.LabelNumSelectedViews.Name = "LabelNumSelectedViews"
        Me.LabelNumSelectedViews.Size = New System.Drawing.Size(89, 13)
        Me.LabelNumSelectedViews.TabIndex = 52
        Me.LabelNumSelectedViews.Text = "0 Selected Views"
        '
        'ComputeSelectedButton
        '
        Me.ComputeSelectedButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComputeSelectedButton.Location = New System.Drawing.Point(856, 418)
        Me.ComputeSelectedButton.Name = "ComputeSelectedButton"
        Me.ComputeSelectedButton.Size = New System.Drawing.Size(126, 23)
        Me.ComputeSelectedButton.TabIndex = 50
        Me.ComputeSelectedButton.Text = "Compute Selected"
        Me.ToolTip1.SetToolTip(Me.ComputeSelectedButton, "Compute the viewport locations for only the selected items.")
        Me.ComputeSelectedButton.UseVisualStyleBackColor = True
        '
        'ManageViewportLocationsCheckBox
        '
        Me.ManageViewportLocationsCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ManageViewportLocationsCheckBox.AutoSize = True
        Me.ManageViewportLocationsCheckBox.Location = New System.Drawing.Point(545, 422)
        Me.ManageViewportLocationsCheckBox.Name = "ManageViewportLocationsCheckBox"
        Me.ManageViewportLocationsCheckBox.Size = New System.Drawing.Size(216, 17)
        Me.ManageViewportLocationsCheckBox.TabIndex = 49
        Me.ManageViewportLocationsCheckBox.Text = "Compute All Viewport Locations (Slower)"
        Me.ManageViewportLocationsCheckBox.UseVisualStyleBackColor = True
        '
        'ManageViewsPasteXYButton
        '
        Me.ManageViewsPasteXYButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ManageViewsPasteXYButton.Location = New System.Drawing.Point(855, 418)
        Me.ManageViewsPasteXYButton.Name = "ManageViewsPasteXYButton"
        Me.ManageViewsPasteXYButton.Size = New System.Drawing.Size(270, 23)
        Me.ManageViewsPasteXYButton.TabIndex = 46
        Me.ManageViewsPasteXYButton.Text = "<-- Paste X, Y to Selected Views/Viewports"
        Me.ManageViewsPasteXYButton.UseVisualStyleBackColor = True
        Me.ManageViewsPasteXYButton.Visible = False
        '
        'LinkedViewportsDataGridView
        '
        Me.LinkedViewportsDataGridView.AllowUserToAddRows = False
        DataGridViewCellStyle81.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.LinkedViewportsDataGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle81
        Me.LinkedViewportsDataGridView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LinkedViewportsDataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.LinkedViewportsDataGridView.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.LinkedViewportsDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.LinkedViewportsDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn18, Me.DataGridViewTextBoxColumn19, Me.DataGridViewTextBoxColumn20, Me.DataGridViewTextBoxColumn21, Me.ViewportColumnY})
        Me.LinkedViewportsDataGridView.Location = New System.Drawing.Point(855, 32)
        Me.LinkedViewportsDataGridView.MultiSelect = False
        Me.LinkedViewportsDataGridView.Name = "LinkedViewportsDataGridView"
        Me.LinkedViewportsDataGridView.RowHeadersVisible = False
        Me.LinkedViewportsDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.LinkedViewportsDataGridView.Size = New System.Drawing.Size(270, 380)
        Me.LinkedViewportsDataGridView.TabIndex = 45
        Me.LinkedViewportsDataGridView.Visible = False
        '
        'DataGridViewTextBoxColumn18
        '
        Me.DataGridViewTextBoxColumn18.HeaderText = "Sheet Num"
        Me.DataGridViewTextBoxColumn18.Name = "DataGridViewTextBoxColumn18"
        Me.DataGridViewTextBoxColumn18.ReadOnly = True
        Me.DataGridViewTextBoxColumn18.Width = 85
        '
        'DataGridViewTextBoxColumn19
        '
        Me.DataGridViewTextBoxColumn19.HeaderText = "Sheet Name"
        Me.DataGridViewTextBoxColumn19.Name = "DataGridViewTextBoxColumn19"
        Me.DataGridViewTextBoxColumn19.ReadOnly = True
        Me.DataGridViewTextBoxColumn19.Width = 91
        '
        'DataGridViewTextBoxColumn20
        '
        Me.DataGridViewTextBoxColumn20.HeaderText = "View Name"
        Me.DataGridViewTextBoxColumn20.Name = "DataGridViewTextBoxColumn20"
        Me.DataGridViewTextBoxColumn20.ReadOnly = True
        Me.DataGridViewTextBoxColumn20.Width = 86
        '
        'DataGridViewTextBoxColumn21
        '
        Me.DataGridViewTextBoxColumn21.HeaderText = "X"
        Me.DataGridViewTextBoxColumn21.Name = "DataGridViewTextBoxColumn21"
        Me.DataGridViewTextBoxColumn21.ReadOnly = True
        Me.DataGridViewTextBoxColumn21.Width = 39
        '
        'ViewportColumnY
        '
        Me.ViewportColumnY.HeaderText = "Y"
        Me.ViewportColumnY.Name = "ViewportColumnY"
        Me.ViewportColumnY.ReadOnly = True
        Me.ViewportColumnY.Width = 39
        '
        'ManageViewsEditInExcelButton
        '
        Me.ManageViewsEditInExcelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ManageViewsEditInExcelButton.Location = New System.Drawing.Point(137, 418)
        Me.ManageViewsEditInExcelButton.Name = "ManageViewsEditInExcelButton"
        Me.ManageViewsEditInExcelButton.Size = New System.Drawing.Size(94, 23)
        Me.ManageViewsEditInExcelButton.TabIndex = 43
        Me.ManageViewsEditInExcelButton.Text = "Edit in Excel"
        Me.ManageViewsEditInExcelButton.UseVisualStyleBackColor = True
        '
        'GroupBox17
        '
        Me.GroupBox17.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox17.Controls.Add(Me.ManageViewsReplaceButton)
        Me.GroupBox17.Controls.Add(Me.ManageViewsReplaceTextBox)
        Me.GroupBox17.Controls.Add(Me.ManageViewsFindTextBox)
        Me.GroupBox17.Controls.Add(Me.Label19)
        Me.GroupBox17.Controls.Add(Me.Label17)
        Me.GroupBox17.Location = New System.Drawing.Point(660, 464)
        Me.GroupBox17.Name = "GroupBox17"
        Me.GroupBox17.Size = New System.Drawing.Size(292, 73)
        Me.GroupBox17.TabIndex = 40
        Me.GroupBox17.TabStop = False
        Me.GroupBox17.Text = "Find/Replace in Selected View Names"
        '
        'ManageViewsReplaceButton
        '
        Me.ManageViewsReplaceButton.Location = New System.Drawing.Point(205, 40)
        Me.ManageViewsReplaceButton.Name = "ManageViewsReplaceButton"
        Me.ManageViewsReplaceButton.Size = New System.Drawing.Size(75, 23)
        Me.ManageViewsReplaceButton.TabIndex = 4
        Me.ManageViewsReplaceButton.Text = "Replace"
        Me.ToolTip1.SetToolTip(Me.ManageViewsReplaceButton, "Applies changes to list above.  You must use the 'Apply Changes' button to make " &
    "the changes to the model.")
        Me.ManageViewsReplaceButton.UseVisualStyleBackColor = True
        '
        'ManageViewsReplaceTextBox
        '
        Me.ManageViewsReplaceTextBox.Location = New System.Drawing.Point(99, 42)
        Me.ManageViewsReplaceTextBox.Name = "ManageViewsReplaceTextBox"
        Me.ManageViewsReplaceTextBox.Size = New System.Drawing.Size(100, 20)
        Me.ManageViewsReplaceTextBox.TabIndex = 3
        '
        'ManageViewsFindTextBox
        '
        Me.ManageViewsFindTextBox.Location = New System.Drawing.Point(99, 17)
        Me.ManageViewsFindTextBox.Name = "ManageViewsFindTextBox"
        Me.ManageViewsFindTextBox.Size = New System.Drawing.Size(100, 20)
        Me.ManageViewsFindTextBox.TabIndex = 2
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(18, 45)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(75, 13)
        Me.Label19.TabIndex = 1
        Me.Label19.Text = "Replace With:"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(18, 20)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(30, 13)
        Me.Label17.TabIndex = 0
        Me.Label17.Text = "Find:"
        '
        'ManageViewsReloadExcelButton
        '
        Me.ManageViewsReloadExcelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ManageViewsReloadExcelButton.Location = New System.Drawing.Point(15, 418)
        Me.ManageViewsReloadExcelButton.Name = "ManageViewsReloadExcelButton"
        Me.ManageViewsReloadExcelButton.Size = New System.Drawing.Size(116, 23)
        Me.ManageViewsReloadExcelButton.TabIndex = 44
        Me.ManageViewsReloadExcelButton.Text = "Reload from Excel"
        Me.ManageViewsReloadExcelButton.UseVisualStyleBackColor = True
        '
        'ManageViewsApplyChangesButton
        '
        Me.ManageViewsApplyChangesButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ManageViewsApplyChangesButton.Location = New System.Drawing.Point(384, 418)
        Me.ManageViewsApplyChangesButton.Name = "ManageViewsApplyChangesButton"
        Me.ManageViewsApplyChangesButton.Size = New System.Drawing.Size(119, 23)
        Me.ManageViewsApplyChangesButton.TabIndex = 42
        Me.ManageViewsApplyChangesButton.Text = "Apply Changes"
        Me.ManageViewsApplyChangesButton.UseVisualStyleBackColor = True
        '
        'GroupBox18
        '
        Me.GroupBox18.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox18.Controls.Add(Me.ButtonMinAnnotationCrop)
        Me.GroupBox18.Controls.Add(Me.ResetViewportButton)
        Me.GroupBox18.Controls.Add(Me.ManageViewsDeleteButton)
        Me.GroupBox18.Controls.Add(Me.ManageViewsLockTemplateButton)
        Me.GroupBox18.Controls.Add(Me.ManageViewsApplyTemplateButton)
        Me.GroupBox18.Controls.Add(Me.ManageViewsTagRoomsButton)
        Me.GroupBox18.Controls.Add(Me.ManageViewsDuplicateButton)
        Me.GroupBox18.Location = New System.Drawing.Point(15, 464)
        Me.GroupBox18.Name = "GroupBox18"
        Me.GroupBox18.Size = New System.Drawing.Size(639, 73)
        Me.GroupBox18.TabIndex = 41
        Me.GroupBox18.TabStop = False
        Me.GroupBox18.Text = "For Selected Views:"
        '
        'ButtonMinAnnotationCrop
        '
        Me.ButtonMinAnnotationCrop.Location = New System.Drawing.Point(423, 43)
        Me.ButtonMinAnnotationCrop.Name = "ButtonMinAnnotationCrop"
        Me.ButtonMinAnnotationCrop.Size = New System.Drawing.Size(210, 23)
        Me.ButtonMinAnnotationCrop.TabIndex = 53
        Me.ButtonMinAnnotationCrop.TabStop = False
        Me.ButtonMinAnnotationCrop.Text = "Minimize Annotation Crop"
        Me.ButtonMinAnnotationCrop.UseVisualStyleBackColor = True
        '
        'ResetViewportButton
        '
        Me.ResetViewportButton.Location = New System.Drawing.Point(423, 14)
        Me.ResetViewportButton.Name = "ResetViewportButton"
        Me.ResetViewportButton.Size = New System.Drawing.Size(210, 23)
        Me.ResetViewportButton.TabIndex = 46
        Me.ResetViewportButton.TabStop = False
        Me.ResetViewportButton.Text = "Reset Viewport Title Position"
        Me.ResetViewportButton.UseVisualStyleBackColor = True
        '
        'ManageViewsDeleteButton
        '
        Me.ManageViewsDeleteButton.Location = New System.Drawing.Point(12, 14)
        Me.ManageViewsDeleteButton.Name = "ManageViewsDeleteButton"
        Me.ManageViewsDeleteButton.Size = New System.Drawing.Size(74, 23)
        Me.ManageViewsDeleteButton.TabIndex = 45
        Me.ManageViewsDeleteButton.TabStop = False
        Me.ManageViewsDeleteButton.Text = "Delete"
        Me.ManageViewsDeleteButton.UseVisualStyleBackColor = True
        '
        'ManageViewsLockTemplateButton
        '
        Me.ManageViewsLockTemplateButton.Location = New System.Drawing.Point(186, 43)
        Me.ManageViewsLockTemplateButton.Name = "ManageViewsLockTemplateButton"
        Me.ManageViewsLockTemplateButton.Size = New System.Drawing.Size(231, 23)
        Me.ManageViewsLockTemplateButton.TabIndex = 44
        Me.ManageViewsLockTemplateButton.TabStop = False
        Me.ManageViewsLockTemplateButton.Text = "Lock to view template..."
        Me.ManageViewsLockTemplateButton.UseVisualStyleBackColor = True
        '
        'ManageViewsApplyTemplateButton
        '
        Me.ManageViewsApplyTemplateButton.Location = New System.Drawing.Point(186, 14)
        Me.ManageViewsApplyTemplateButton.Name = "ManageViewsApplyTemplateButton"
        Me.ManageViewsApplyTemplateButton.Size = New System.Drawing.Size(231, 23)
        Me.ManageViewsApplyTemplateButton.TabIndex = 43
        Me.ManageViewsApplyTemplateButton.TabStop = False
        Me.ManageViewsApplyTemplateButton.Text = "Apply View Template Settings..."
        Me.ManageViewsApplyTemplateButton.UseVisualStyleBackColor = True
        '
        'ManageViewsTagRoomsButton
        '
        Me.ManageViewsTagRoomsButton.Location = New System.Drawing.Point(12, 43)
        Me.ManageViewsTagRoomsButton.Name = "ManageViewsTagRoomsButton"
        Me.ManageViewsTagRoomsButton.Size = New System.Drawing.Size(168, 23)
        Me.ManageViewsTagRoomsButton.TabIndex = 42
        Me.ManageViewsTagRoomsButton.TabStop = False
        Me.ManageViewsTagRoomsButton.Text = "Tag All Rooms/Spaces"
        Me.ManageViewsTagRoomsButton.UseVisualStyleBackColor = True
        '
        'ManageViewsDuplicateButton
        '
        Me.ManageViewsDuplicateButton.Location = New System.Drawing.Point(92, 14)
        Me.ManageViewsDuplicateButton.Name = "ManageViewsDuplicateButton"
        Me.ManageViewsDuplicateButton.Size = New System.Drawing.Size(88, 23)
        Me.ManageViewsDuplicateButton.TabIndex = 41
        Me.ManageViewsDuplicateButton.TabStop = False
        Me.ManageViewsDuplicateButton.Text = "Duplicate"
        Me.ManageViewsDuplicateButton.UseVisualStyleBackColor = True
        '
        'ManageViewsDiscardButton
        '
        Me.ManageViewsDiscardButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ManageViewsDiscardButton.Location = New System.Drawing.Point(260, 418)
        Me.ManageViewsDiscardButton.Name = "ManageViewsDiscardButton"
        Me.ManageViewsDiscardButton.Size = New System.Drawing.Size(118, 23)
        Me.ManageViewsDiscardButton.TabIndex = 39
        Me.ManageViewsDiscardButton.Text = "Discard Changes"
        Me.ManageViewsDiscardButton.UseVisualStyleBackColor = True
        '
        'ManageViewsDataGridView
        '
        Me.ManageViewsDataGridView.AllowUserToAddRows = False
        DataGridViewCellStyle82.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ManageViewsDataGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle82
        Me.ManageViewsDataGridView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ManageViewsDataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.ManageViewsDataGridView.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ManageViewsDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ManageViewsDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnElementID, Me.DataGridViewTextBoxColumn10, Me.ManageViewsGridSheetNum, Me.ManageViewsGridScopeBox, Me.ScaleColumn1, Me.DataGridViewTextBoxColumn13, Me.DataGridViewTextBoxColumn14, Me.ManageViewsGridPhase, Me.ManageViewsGridPhaseFilter, Me.ManageViewsGridViewportX, Me.ManageViewsGridViewportY, Me.ColumnTitleOnSheet, Me.ManageViewsGridViewportType, Me.ViewTitleLineLengthColumn, Me.ViewTitleOffsetXColumn, Me.ViewTitleOffsetYColumn})
        Me.ManageViewsDataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.ManageViewsDataGridView.Location = New System.Drawing.Point(15, 19)
        Me.ManageViewsDataGridView.Name = "ManageViewsDataGridView"
        Me.ManageViewsDataGridView.RowHeadersWidth = 25
        Me.ManageViewsDataGridView.Size = New System.Drawing.Size(1110, 393)
        Me.ManageViewsDataGridView.TabIndex = 36
        '
        'LinkedViewportsLabel
        '
        Me.LinkedViewportsLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LinkedViewportsLabel.AutoSize = True
        Me.LinkedViewportsLabel.Location = New System.Drawing.Point(889, 16)
        Me.LinkedViewportsLabel.Name = "LinkedViewportsLabel"
        Me.LinkedViewportsLabel.Size = New System.Drawing.Size(210, 13)
        Me.LinkedViewportsLabel.TabIndex = 48
        Me.LinkedViewportsLabel.Text = "Linked Model Viewport Locations on Sheet"
        Me.LinkedViewportsLabel.Visible = False
        '
        'ManageviewspasteLabel
        '
        Me.ManageviewspasteLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ManageviewspasteLabel.AutoSize = True
        Me.ManageviewspasteLabel.Location = New System.Drawing.Point(857, 444)
        Me.ManageviewspasteLabel.Name = "ManageviewspasteLabel"
        Me.ManageviewspasteLabel.Size = New System.Drawing.Size(248, 13)
        Me.ManageviewspasteLabel.TabIndex = 47
        Me.ManageviewspasteLabel.Text = "Note: Only applies to views w/ viewports on sheets"
        Me.ManageviewspasteLabel.Visible = False
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(735, 9)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(112, 13)
        Me.Label7.TabIndex = 15
        Me.Label7.Text = "Search in View Name:"
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.GroupBox19)
        Me.TabPage6.Location = New System.Drawing.Point(204, 4)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage6.Size = New System.Drawing.Size(1151, 573)
        Me.TabPage6.TabIndex = 5
        Me.TabPage6.Text = "MANAGE SHEETS"
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'GroupBox19
        '
        Me.GroupBox19.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox19.Controls.Add(Me.Label27)
        Me.GroupBox19.Controls.Add(Me.ComboBoxSheetParams)
        Me.GroupBox19.Controls.Add(Me.LabelNumSelectedSheets)
        Me.GroupBox19.Controls.Add(Me.ManageSheetsSearchBox)
        Me.GroupBox19.Controls.Add(Me.Label12)
        Me.GroupBox19.Controls.Add(Me.Label8)
        Me.GroupBox19.Controls.Add(Me.RevisionToManageComboBox)
        Me.GroupBox19.Controls.Add(Me.ManageSheetsEditInExcelButton)
        Me.GroupBox19.Controls.Add(Me.GroupBox20)
        Me.GroupBox19.Controls.Add(Me.ManageSheetsReloadExcelButton)
        Me.GroupBox19.Controls.Add(Me.ManageSheetsApplyChangesButton)
        Me.GroupBox19.Controls.Add(Me.GroupBox21)
        Me.GroupBox19.Controls.Add(Me.ManageSheetsDiscardButton)
        Me.GroupBox19.Controls.Add(Me.ManageSheetsDataGridView)
        Me.GroupBox19.Location = New System.Drawing.Point(20, 11)
        Me.GroupBox19.Name = "GroupBox19"
        Me.GroupBox19.Size = New System.Drawing.Size(1136, 559)
        Me.GroupBox19.TabIndex = 14
        Me.GroupBox19.TabStop = False
        Me.GroupBox19.Text = "Manage Sheets (Make edits then click 'Apply Changes') [Use the Parameter Transform" &
    "er for control over additional parameters and properties]"
        '
        'Label27
        '
        Me.Label27.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(387, 439)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(191, 13)
        Me.Label27.TabIndex = 53
        Me.Label27.Text = "Additional parameter for editing/sorting:"
        '
        'ComboBoxSheetParams
        '
        Me.ComboBoxSheetParams.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxSheetParams.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.ComboBoxSheetParams.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboBoxSheetParams.FormattingEnabled = True
        Me.ComboBoxSheetParams.Location = New System.Drawing.Point(597, 436)
        Me.ComboBoxSheetParams.Name = "ComboBoxSheetParams"
        Me.ComboBoxSheetParams.Size = New System.Drawing.Size(169, 21)
        Me.ComboBoxSheetParams.Sorted = True
        Me.ComboBoxSheetParams.TabIndex = 52
        '
        'LabelNumSelectedSheets
        '
        Me.LabelNumSelectedSheets.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelNumSelectedSheets.AutoSize = True
        Me.LabelNumSelectedSheets.ForeColor = System.Drawing.Color.SteelBlue
        Me.LabelNumSelectedSheets.Location = New System.Drawing.Point(12, 464)
        Me.LabelNumSelectedSheets.Name = "LabelNumSelectedSheets"
        Me.LabelNumSelectedSheets.Size = New System.Drawing.Size(94, 13)
        Me.LabelNumSelectedSheets.TabIndex = 50
        Me.LabelNumSelectedSheets.Text = "0 Selected Sheets"
        '
        'ManageSheetsSearchBox
        '
        Me.ManageSheetsSearchBox.Location = New System.Drawing.Point(474, 20)
        Me.ManageSheetsSearchBox.Name = "ManageSheetsSearchBox"
        Me.ManageSheetsSearchBox.Size = New System.Drawing.Size(228, 20)
        Me.ManageSheetsSearchBox.TabIndex = 47
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(290, 23)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(178, 13)
        Me.Label12.TabIndex = 48
        Me.Label12.Text = "Search in Sheet Number and Name:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(723, 22)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(109, 13)
        Me.Label8.TabIndex = 46
        Me.Label8.Text = "Revision To Manage:"
        '
        'RevisionToManageComboBox
        '
        Me.RevisionToManageComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RevisionToManageComboBox.FormattingEnabled = True
        Me.RevisionToManageComboBox.Location = New System.Drawing.Point(842, 19)
        Me.RevisionToManageComboBox.Name = "RevisionToManageComboBox"
        Me.RevisionToManageComboBox.Size = New System.Drawing.Size(283, 21)
        Me.RevisionToManageComboBox.Sorted = True
        Me.RevisionToManageComboBox.TabIndex = 45
        '
        'ManageSheetsEditInExcelButton
        '
        Me.ManageSheetsEditInExcelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ManageSheetsEditInExcelButton.Location = New System.Drawing.Point(149, 434)
        Me.ManageSheetsEditInExcelButton.Name = "ManageSheetsEditInExcelButton"
        Me.ManageSheetsEditInExcelButton.Size = New System.Drawing.Size(110, 23)
        Me.ManageSheetsEditInExcelButton.TabIndex = 43
        Me.ManageSheetsEditInExcelButton.Text = "Edit in Excel"
        Me.ManageSheetsEditInExcelButton.UseVisualStyleBackColor = True
        '
        'GroupBox20
        '
        Me.GroupBox20.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox20.Controls.Add(Me.ManageSheetsReplaceButton)
        Me.GroupBox20.Controls.Add(Me.ManageSheetsReplaceTextBox)
        Me.GroupBox20.Controls.Add(Me.ManageSheetsFindTextBox)
        Me.GroupBox20.Controls.Add(Me.Label24)
        Me.GroupBox20.Controls.Add(Me.Label25)
        Me.GroupBox20.Location = New System.Drawing.Point(688, 483)
        Me.GroupBox20.Name = "GroupBox20"
        Me.GroupBox20.Size = New System.Drawing.Size(311, 73)
        Me.GroupBox20.TabIndex = 40
        Me.GroupBox20.TabStop = False
        Me.GroupBox20.Text = "Find/Replace in Selected Sheet Names"
        '
        'ManageSheetsReplaceButton
        '
        Me.ManageSheetsReplaceButton.Location = New System.Drawing.Point(205, 40)
        Me.ManageSheetsReplaceButton.Name = "ManageSheetsReplaceButton"
        Me.ManageSheetsReplaceButton.Size = New System.Drawing.Size(75, 23)
        Me.ManageSheetsReplaceButton.TabIndex = 4
        Me.ManageSheetsReplaceButton.Text = "Replace"
        Me.ManageSheetsReplaceButton.UseVisualStyleBackColor = True
        '
        'ManageSheetsReplaceTextBox
        '
        Me.ManageSheetsReplaceTextBox.Location = New System.Drawing.Point(99, 42)
        Me.ManageSheetsReplaceTextBox.Name = "ManageSheetsReplaceTextBox"
        Me.ManageSheetsReplaceTextBox.Size = New System.Drawing.Size(100, 20)
        Me.ManageSheetsReplaceTextBox.TabIndex = 3
        '
        'ManageSheetsFindTextBox
        '
        Me.ManageSheetsFindTextBox.Location = New System.Drawing.Point(99, 17)
        Me.ManageSheetsFindTextBox.Name = "ManageSheetsFindTextBox"
        Me.ManageSheetsFindTextBox.Size = New System.Drawing.Size(100, 20)
        Me.ManageSheetsFindTextBox.TabIndex = 2
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(18, 45)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(75, 13)
        Me.Label24.TabIndex = 1
        Me.Label24.Text = "Replace With:"
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(18, 20)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(30, 13)
        Me.Label25.TabIndex = 0
        Me.Label25.Text = "Find:"
        '
        'ManageSheetsReloadExcelButton
        '
        Me.ManageSheetsReloadExcelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ManageSheetsReloadExcelButton.Location = New System.Drawing.Point(15, 434)
        Me.ManageSheetsReloadExcelButton.Name = "ManageSheetsReloadExcelButton"
        Me.ManageSheetsReloadExcelButton.Size = New System.Drawing.Size(128, 23)
        Me.ManageSheetsReloadExcelButton.TabIndex = 44
        Me.ManageSheetsReloadExcelButton.Text = "Reload from Excel"
        Me.ManageSheetsReloadExcelButton.UseVisualStyleBackColor = True
        '
        'ManageSheetsApplyChangesButton
        '
        Me.ManageSheetsApplyChangesButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ManageSheetsApplyChangesButton.Location = New System.Drawing.Point(1000, 434)
        Me.ManageSheetsApplyChangesButton.Name = "ManageSheetsApplyChangesButton"
        Me.ManageSheetsApplyChangesButton.Size = New System.Drawing.Size(125, 23)
        Me.ManageSheetsApplyChangesButton.TabIndex = 42
        Me.ManageSheetsApplyChangesButton.Text = "Apply Changes"
        Me.ManageSheetsApplyChangesButton.UseVisualStyleBackColor = True
        '
        'GroupBox21
        '
        Me.GroupBox21.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox21.Controls.Add(Me.ButtonListSheetRevisionClouds)
        Me.GroupBox21.Controls.Add(Me.ButtonSaveAsPrintSheetSet)
        Me.GroupBox21.Controls.Add(Me.ManageSheetsConvertPlaceholderButton)
        Me.GroupBox21.Controls.Add(Me.ManageSheetsDeleteButton)
        Me.GroupBox21.Controls.Add(Me.Button15)
        Me.GroupBox21.Location = New System.Drawing.Point(15, 480)
        Me.GroupBox21.Name = "GroupBox21"
        Me.GroupBox21.Size = New System.Drawing.Size(667, 73)
        Me.GroupBox21.TabIndex = 41
        Me.GroupBox21.TabStop = False
        Me.GroupBox21.Text = "For Selected Sheets:"
        '
        'ButtonListSheetRevisionClouds
        '
        Me.ButtonListSheetRevisionClouds.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButtonListSheetRevisionClouds.Location = New System.Drawing.Point(453, 15)
        Me.ButtonListSheetRevisionClouds.Name = "ButtonListSheetRevisionClouds"
        Me.ButtonListSheetRevisionClouds.Size = New System.Drawing.Size(208, 23)
        Me.ButtonListSheetRevisionClouds.TabIndex = 48
        Me.ButtonListSheetRevisionClouds.Text = "List Clouds For Selected Revision"
        Me.ToolTip1.SetToolTip(Me.ButtonListSheetRevisionClouds, "Clouds that are turned off will not be listed.")
        Me.ButtonListSheetRevisionClouds.UseVisualStyleBackColor = True
        '
        'ButtonSaveAsPrintSheetSet
        '
        Me.ButtonSaveAsPrintSheetSet.Location = New System.Drawing.Point(122, 44)
        Me.ButtonSaveAsPrintSheetSet.Name = "ButtonSaveAsPrintSheetSet"
        Me.ButtonSaveAsPrintSheetSet.Size = New System.Drawing.Size(325, 23)
        Me.ButtonSaveAsPrintSheetSet.TabIndex = 47
        Me.ButtonSaveAsPrintSheetSet.Text = "Save as Print Sheet Set"
        Me.ButtonSaveAsPrintSheetSet.UseVisualStyleBackColor = True
        '
        'ManageSheetsConvertPlaceholderButton
        '
        Me.ManageSheetsConvertPlaceholderButton.Location = New System.Drawing.Point(122, 15)
        Me.ManageSheetsConvertPlaceholderButton.Name = "ManageSheetsConvertPlaceholderButton"
        Me.ManageSheetsConvertPlaceholderButton.Size = New System.Drawing.Size(325, 23)
        Me.ManageSheetsConvertPlaceholderButton.TabIndex = 46
        Me.ManageSheetsConvertPlaceholderButton.Text = "Convert from Placeholder to Real"
        Me.ManageSheetsConvertPlaceholderButton.UseVisualStyleBackColor = True
        '
        'ManageSheetsDeleteButton
        '
        Me.ManageSheetsDeleteButton.Location = New System.Drawing.Point(12, 15)
        Me.ManageSheetsDeleteButton.Name = "ManageSheetsDeleteButton"
        Me.ManageSheetsDeleteButton.Size = New System.Drawing.Size(104, 23)
        Me.ManageSheetsDeleteButton.TabIndex = 45
        Me.ManageSheetsDeleteButton.Text = "Delete"
        Me.ManageSheetsDeleteButton.UseVisualStyleBackColor = True
        '
        'Button15
        '
        Me.Button15.Location = New System.Drawing.Point(12, 44)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(104, 23)
        Me.Button15.TabIndex = 41
        Me.Button15.Text = "Duplicate"
        Me.Button15.UseVisualStyleBackColor = True
        Me.Button15.Visible = False
        '
        'ManageSheetsDiscardButton
        '
        Me.ManageSheetsDiscardButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ManageSheetsDiscardButton.Location = New System.Drawing.Point(866, 434)
        Me.ManageSheetsDiscardButton.Name = "ManageSheetsDiscardButton"
        Me.ManageSheetsDiscardButton.Size = New System.Drawing.Size(128, 23)
        Me.ManageSheetsDiscardButton.TabIndex = 39
        Me.ManageSheetsDiscardButton.Text = "Discard Changes"
        Me.ManageSheetsDiscardButton.UseVisualStyleBackColor = True
        '
        'ManageSheetsDataGridView
        '
        Me.ManageSheetsDataGridView.AllowUserToAddRows = False
        DataGridViewCellStyle83.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ManageSheetsDataGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle83
        Me.ManageSheetsDataGridView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ManageSheetsDataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.ManageSheetsDataGridView.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ManageSheetsDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ManageSheetsDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn27, Me.DataGridViewTextBoxColumn29, Me.DataGridViewTextBoxColumn28, Me.ColumnPlaceholder, Me.AppearsInSheetList, Me.HasRevisionsColumn, Me.ShownRevisionSchedColumn, Me.ColumnCustom})
        Me.ManageSheetsDataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.ManageSheetsDataGridView.Location = New System.Drawing.Point(15, 46)
        Me.ManageSheetsDataGridView.Name = "ManageSheetsDataGridView"
        Me.ManageSheetsDataGridView.RowHeadersWidth = 25
        Me.ManageSheetsDataGridView.Size = New System.Drawing.Size(1110, 382)
        Me.ManageSheetsDataGridView.TabIndex = 36
        '
        'DataGridViewTextBoxColumn27
        '
        Me.DataGridViewTextBoxColumn27.HeaderText = "ElementID"
        Me.DataGridViewTextBoxColumn27.Name = "DataGridViewTextBoxColumn27"
        Me.DataGridViewTextBoxColumn27.ReadOnly = True
        Me.DataGridViewTextBoxColumn27.Visible = False
        Me.DataGridViewTextBoxColumn27.Width = 81
        '
        'DataGridViewTextBoxColumn29
        '
        Me.DataGridViewTextBoxColumn29.HeaderText = "Sheet Num"
        Me.DataGridViewTextBoxColumn29.Name = "DataGridViewTextBoxColumn29"
        Me.DataGridViewTextBoxColumn29.Width = 79
        '
        'DataGridViewTextBoxColumn28
        '
        Me.DataGridViewTextBoxColumn28.HeaderText = "Sheet Name"
        Me.DataGridViewTextBoxColumn28.Name = "DataGridViewTextBoxColumn28"
        Me.DataGridViewTextBoxColumn28.Width = 84
        '
        'ColumnPlaceholder
        '
        Me.ColumnPlaceholder.HeaderText = "Is Placeholder"
        Me.ColumnPlaceholder.Name = "ColumnPlaceholder"
        Me.ColumnPlaceholder.ReadOnly = True
        Me.ColumnPlaceholder.Width = 91
        '
        'AppearsInSheetList
        '
        Me.AppearsInSheetList.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.AppearsInSheetList.HeaderText = "Appears In Sheet List"
        Me.AppearsInSheetList.Items.AddRange(New Object() {"True", "False"})
        Me.AppearsInSheetList.Name = "AppearsInSheetList"
        Me.AppearsInSheetList.Width = 88
        '
        'HasRevisionsColumn
        '
        Me.HasRevisionsColumn.HeaderText = "In Selected Revision"
        Me.HasRevisionsColumn.Name = "HasRevisionsColumn"
        Me.HasRevisionsColumn.ReadOnly = True
        Me.HasRevisionsColumn.Width = 119
        '
        'ShownRevisionSchedColumn
        '
        Me.ShownRevisionSchedColumn.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ShownRevisionSchedColumn.HeaderText = "Add to Revision"
        Me.ShownRevisionSchedColumn.Items.AddRange(New Object() {"True", "False"})
        Me.ShownRevisionSchedColumn.Name = "ShownRevisionSchedColumn"
        Me.ShownRevisionSchedColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ShownRevisionSchedColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ShownRevisionSchedColumn.Width = 98
        '
        'ColumnCustom
        '
        Me.ColumnCustom.HeaderText = "Custom"
        Me.ColumnCustom.Name = "ColumnCustom"
        Me.ColumnCustom.Visible = False
        Me.ColumnCustom.Width = 67
        '
        'TabPage7
        '
        Me.TabPage7.Controls.Add(Me.Panel6)
        Me.TabPage7.Controls.Add(Me.CheckBoxConvertPathAndVersion)
        Me.TabPage7.Controls.Add(Me.PresetsFileBrowseButton)
        Me.TabPage7.Controls.Add(Me.CurrentPresetsFileBox)
    End Sub

End Class
