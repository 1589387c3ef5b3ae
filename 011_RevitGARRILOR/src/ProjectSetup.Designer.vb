Partial Class ProjectSetup
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart2()
        Dim DataGridViewCellStyle23 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.LevelDataGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LevelDataGrid.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.LevelDataGrid.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.LevelDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.LevelDataGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.LevelName, Me.LevelID})
        Me.LevelDataGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        DataGridViewCellStyle23.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle23.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle23.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle23.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle23.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle23.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle23.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.LevelDataGrid.DefaultCellStyle = DataGridViewCellStyle23
        Me.LevelDataGrid.Location = New System.Drawing.Point(18, 43)
        Me.LevelDataGrid.Name = "LevelDataGrid"
        Me.LevelDataGrid.RowHeadersWidth = 25
        Me.LevelDataGrid.Size = New System.Drawing.Size(318, 174)
        Me.LevelDataGrid.TabIndex = 18
        '
        'LevelName
        '
        Me.LevelName.HeaderText = "Level Name"
        Me.LevelName.Name = "LevelName"
        Me.LevelName.ReadOnly = True
        Me.LevelName.Width = 89
        '
        'LevelID
        '
        Me.LevelID.HeaderText = "Level ID"
        Me.LevelID.Name = "LevelID"
        Me.LevelID.Width = 72
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(15, 27)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(214, 13)
        Me.Label5.TabIndex = 25
        Me.Label5.Text = "Used in place of '#' in typical sheet numbers"
        '
        'LinkedSheetsGroupBox
        '
        Me.LinkedSheetsGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LinkedSheetsGroupBox.BackColor = System.Drawing.Color.WhiteSmoke
        Me.LinkedSheetsGroupBox.Controls.Add(Me.AppendLinkedSheetsButton)
        Me.LinkedSheetsGroupBox.Controls.Add(Me.LinkedModelSheetsDataGridView)
        Me.LinkedSheetsGroupBox.Location = New System.Drawing.Point(349, 347)
        Me.LinkedSheetsGroupBox.Name = "LinkedSheetsGroupBox"
        Me.LinkedSheetsGroupBox.Size = New System.Drawing.Size(342, 220)
        Me.LinkedSheetsGroupBox.TabIndex = 35
        Me.LinkedSheetsGroupBox.TabStop = False
        Me.LinkedSheetsGroupBox.Text = "Linked Model Sheets (Select Link in Project Setup Tab)"
        Me.LinkedSheetsGroupBox.Visible = False
        '
        'AppendLinkedSheetsButton
        '
        Me.AppendLinkedSheetsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AppendLinkedSheetsButton.Location = New System.Drawing.Point(120, 191)
        Me.AppendLinkedSheetsButton.Name = "AppendLinkedSheetsButton"
        Me.AppendLinkedSheetsButton.Size = New System.Drawing.Size(216, 23)
        Me.AppendLinkedSheetsButton.TabIndex = 35
        Me.AppendLinkedSheetsButton.Text = "Append Selected to Sheet List ->"
        Me.AppendLinkedSheetsButton.UseVisualStyleBackColor = True
        '
        'LinkedModelSheetsDataGridView
        '
        Me.LinkedModelSheetsDataGridView.AllowUserToAddRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.LinkedModelSheetsDataGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.LinkedModelSheetsDataGridView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LinkedModelSheetsDataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.LinkedModelSheetsDataGridView.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.LinkedModelSheetsDataGridView.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.LinkedModelSheetsDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.LinkedModelSheetsDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn4, Me.DataGridViewTextBoxColumn5})
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.LinkedModelSheetsDataGridView.DefaultCellStyle = DataGridViewCellStyle5
        Me.LinkedModelSheetsDataGridView.Location = New System.Drawing.Point(18, 30)
        Me.LinkedModelSheetsDataGridView.Name = "LinkedModelSheetsDataGridView"
        Me.LinkedModelSheetsDataGridView.RowHeadersWidth = 25
        Me.LinkedModelSheetsDataGridView.Size = New System.Drawing.Size(318, 155)
        Me.LinkedModelSheetsDataGridView.TabIndex = 34
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "Number"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.Width = 69
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.HeaderText = "Name"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.Width = 60
        '
        'GroupBox8
        '
        Me.GroupBox8.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox8.BackColor = System.Drawing.Color.AliceBlue
        Me.GroupBox8.Controls.Add(Me.PlaceHoldersOnlyCheckBox)
        Me.GroupBox8.Controls.Add(Me.CreateViewsSheetsButton)
        Me.GroupBox8.Controls.Add(Me.TitleBlockComboBox)
        Me.GroupBox8.Controls.Add(Me.TitleblockLabel)
        Me.GroupBox8.Controls.Add(Me.EditListsButton)
        Me.GroupBox8.Controls.Add(Me.ReloadListsButton)
        Me.GroupBox8.Controls.Add(Me.ClearButton)
        Me.GroupBox8.Controls.Add(Me.ManualInputSheetsRadioButton)
        Me.GroupBox8.Controls.Add(Me.SheetsToCreateDataGrid)
        Me.GroupBox8.Controls.Add(Me.LinkSheetListRadioButton)
        Me.GroupBox8.Location = New System.Drawing.Point(707, 10)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(438, 557)
        Me.GroupBox8.TabIndex = 33
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Sheets To Be Created"
        '
        'PlaceHoldersOnlyCheckBox
        '
        Me.PlaceHoldersOnlyCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PlaceHoldersOnlyCheckBox.AutoSize = True
        Me.PlaceHoldersOnlyCheckBox.Location = New System.Drawing.Point(6, 443)
        Me.PlaceHoldersOnlyCheckBox.Name = "PlaceHoldersOnlyCheckBox"
        Me.PlaceHoldersOnlyCheckBox.Size = New System.Drawing.Size(191, 17)
        Me.PlaceHoldersOnlyCheckBox.TabIndex = 43
        Me.PlaceHoldersOnlyCheckBox.Text = "Create as Place Holder sheets only"
        Me.PlaceHoldersOnlyCheckBox.UseVisualStyleBackColor = True
        '
        'CreateViewsSheetsButton
        '
        Me.CreateViewsSheetsButton.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CreateViewsSheetsButton.Location = New System.Drawing.Point(69, 506)
        Me.CreateViewsSheetsButton.Name = "CreateViewsSheetsButton"
        Me.CreateViewsSheetsButton.Size = New System.Drawing.Size(299, 23)
        Me.CreateViewsSheetsButton.TabIndex = 38
        Me.CreateViewsSheetsButton.Text = "Create Sheets"
        Me.CreateViewsSheetsButton.UseVisualStyleBackColor = True
        '
        'TitleBlockComboBox
        '
        Me.TitleBlockComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TitleBlockComboBox.FormattingEnabled = True
        Me.TitleBlockComboBox.Location = New System.Drawing.Point(6, 479)
        Me.TitleBlockComboBox.Name = "TitleBlockComboBox"
        Me.TitleBlockComboBox.Size = New System.Drawing.Size(426, 21)
        Me.TitleBlockComboBox.Sorted = True
        Me.TitleBlockComboBox.TabIndex = 39
        '
        'TitleblockLabel
        '
        Me.TitleblockLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TitleblockLabel.AutoSize = True
        Me.TitleblockLabel.Location = New System.Drawing.Point(3, 463)
        Me.TitleblockLabel.Name = "TitleblockLabel"
        Me.TitleblockLabel.Size = New System.Drawing.Size(141, 13)
        Me.TitleblockLabel.TabIndex = 40
        Me.TitleblockLabel.Text = "Title Block to use for sheets:"
        '
        'EditListsButton
        '
        Me.EditListsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EditListsButton.Location = New System.Drawing.Point(307, 414)
        Me.EditListsButton.Name = "EditListsButton"
        Me.EditListsButton.Size = New System.Drawing.Size(113, 23)
        Me.EditListsButton.TabIndex = 36
        Me.EditListsButton.Text = "Edit in Excel"
        Me.EditListsButton.UseVisualStyleBackColor = True
        '
        'ReloadListsButton
        '
        Me.ReloadListsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ReloadListsButton.Location = New System.Drawing.Point(167, 414)
        Me.ReloadListsButton.Name = "ReloadListsButton"
        Me.ReloadListsButton.Size = New System.Drawing.Size(134, 23)
        Me.ReloadListsButton.TabIndex = 37
        Me.ReloadListsButton.Text = "Reload from Excel"
        Me.ReloadListsButton.UseVisualStyleBackColor = True
        '
        'ClearButton
        '
        Me.ClearButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ClearButton.Location = New System.Drawing.Point(369, 33)
        Me.ClearButton.Name = "ClearButton"
        Me.ClearButton.Size = New System.Drawing.Size(51, 23)
        Me.ClearButton.TabIndex = 2
        Me.ClearButton.Text = "Clear"
        Me.ClearButton.UseVisualStyleBackColor = True
        '
        'ManualInputSheetsRadioButton
        '
        Me.ManualInputSheetsRadioButton.AutoSize = True
        Me.ManualInputSheetsRadioButton.Checked = True
        Me.ManualInputSheetsRadioButton.Location = New System.Drawing.Point(18, 39)
        Me.ManualInputSheetsRadioButton.Name = "ManualInputSheetsRadioButton"
        Me.ManualInputSheetsRadioButton.Size = New System.Drawing.Size(87, 17)
        Me.ManualInputSheetsRadioButton.TabIndex = 1
        Me.ManualInputSheetsRadioButton.TabStop = True
        Me.ManualInputSheetsRadioButton.Text = "Manual Input"
        Me.ManualInputSheetsRadioButton.UseVisualStyleBackColor = True
        '
        'SheetsToCreateDataGrid
        '
        DataGridViewCellStyle6.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.SheetsToCreateDataGrid.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle6
        Me.SheetsToCreateDataGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SheetsToCreateDataGrid.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.SheetsToCreateDataGrid.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.SheetsToCreateDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.SheetsToCreateDataGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn3})
        Me.SheetsToCreateDataGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.SheetsToCreateDataGrid.DefaultCellStyle = DataGridViewCellStyle7
        Me.SheetsToCreateDataGrid.Location = New System.Drawing.Point(18, 62)
        Me.SheetsToCreateDataGrid.Name = "SheetsToCreateDataGrid"
        Me.SheetsToCreateDataGrid.RowHeadersWidth = 25
        Me.SheetsToCreateDataGrid.Size = New System.Drawing.Size(402, 346)
        Me.SheetsToCreateDataGrid.TabIndex = 34
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "Number"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.Width = 69
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "Name"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.Width = 60
        '
        'LinkSheetListRadioButton
        '
        Me.LinkSheetListRadioButton.AutoSize = True
        Me.LinkSheetListRadioButton.Location = New System.Drawing.Point(18, 16)
        Me.LinkSheetListRadioButton.Name = "LinkSheetListRadioButton"
        Me.LinkSheetListRadioButton.Size = New System.Drawing.Size(147, 17)
        Me.LinkSheetListRadioButton.TabIndex = 0
        Me.LinkSheetListRadioButton.Text = "Link to Modified Template"
        Me.LinkSheetListRadioButton.UseVisualStyleBackColor = True
        '
        'SheetsPerProjectGroupBox
        '
        Me.SheetsPerProjectGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.SheetsPerProjectGroupBox.Controls.Add(Me.ReloadTemplateButton)
        Me.SheetsPerProjectGroupBox.Controls.Add(Me.SheetsPerLevelDataGrid)
        Me.SheetsPerProjectGroupBox.Controls.Add(Me.Label14)
        Me.SheetsPerProjectGroupBox.Controls.Add(Me.SheetsPerProjectDataGrid)
        Me.SheetsPerProjectGroupBox.Controls.Add(Me.ModifySheetsExcelTemplateButton)
        Me.SheetsPerProjectGroupBox.Controls.Add(Me.Label13)
        Me.SheetsPerProjectGroupBox.Location = New System.Drawing.Point(21, 73)
        Me.SheetsPerProjectGroupBox.Name = "SheetsPerProjectGroupBox"
        Me.SheetsPerProjectGroupBox.Size = New System.Drawing.Size(310, 494)
        Me.SheetsPerProjectGroupBox.TabIndex = 34
        Me.SheetsPerProjectGroupBox.TabStop = False
        Me.SheetsPerProjectGroupBox.Text = "Modify Base Template To Fit Project"
        Me.SheetsPerProjectGroupBox.Visible = False
        '
        'ReloadTemplateButton
        '
        Me.ReloadTemplateButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ReloadTemplateButton.Location = New System.Drawing.Point(16, 465)
        Me.ReloadTemplateButton.Name = "ReloadTemplateButton"
        Me.ReloadTemplateButton.Size = New System.Drawing.Size(116, 23)
        Me.ReloadTemplateButton.TabIndex = 30
        Me.ReloadTemplateButton.Text = "Reload from Excel"
        Me.ReloadTemplateButton.UseVisualStyleBackColor = True
        '
        'SheetsPerLevelDataGrid
        '
        DataGridViewCellStyle8.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.SheetsPerLevelDataGrid.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle8
        Me.SheetsPerLevelDataGrid.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.SheetsPerLevelDataGrid.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.SheetsPerLevelDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.SheetsPerLevelDataGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SheetNumber1, Me.SheetName1})
        Me.SheetsPerLevelDataGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle9.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle9.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.SheetsPerLevelDataGrid.DefaultCellStyle = DataGridViewCellStyle9
        Me.SheetsPerLevelDataGrid.Location = New System.Drawing.Point(16, 36)
        Me.SheetsPerLevelDataGrid.Name = "SheetsPerLevelDataGrid"
        Me.SheetsPerLevelDataGrid.RowHeadersWidth = 25
        Me.SheetsPerLevelDataGrid.Size = New System.Drawing.Size(288, 189)
        Me.SheetsPerLevelDataGrid.TabIndex = 26
        '
        'SheetNumber1
        '
        Me.SheetNumber1.HeaderText = "Number"
        Me.SheetNumber1.Name = "SheetNumber1"
        Me.SheetNumber1.Width = 69
        '
        'SheetName1
        '
        Me.SheetName1.HeaderText = "Name"
        Me.SheetName1.Name = "SheetName1"
        Me.SheetName1.Width = 60
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(13, 20)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(249, 13)
        Me.Label14.TabIndex = 28
        Me.Label14.Text = "Sheets per Level ('#' indicates insertion of Level ID)"
        '
        'SheetsPerProjectDataGrid
        '
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.SheetsPerProjectDataGrid.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle2
        Me.SheetsPerProjectDataGrid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.SheetsPerProjectDataGrid.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.SheetsPerProjectDataGrid.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.SheetsPerProjectDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.SheetsPerProjectDataGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SheesPerProjectNumber, Me.SheetsPerProjectName})
        Me.SheetsPerProjectDataGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.SheetsPerProjectDataGrid.DefaultCellStyle = DataGridViewCellStyle3
        Me.SheetsPerProjectDataGrid.Location = New System.Drawing.Point(16, 253)
        Me.SheetsPerProjectDataGrid.Name = "SheetsPerProjectDataGrid"
        Me.SheetsPerProjectDataGrid.RowHeadersWidth = 25
        Me.SheetsPerProjectDataGrid.Size = New System.Drawing.Size(288, 206)
        Me.SheetsPerProjectDataGrid.TabIndex = 27
        '
        'SheesPerProjectNumber
        '
        Me.SheesPerProjectNumber.HeaderText = "Number"
        Me.SheesPerProjectNumber.Name = "SheesPerProjectNumber"
        Me.SheesPerProjectNumber.Width = 69
        '
        'SheetsPerProjectName
        '
        Me.SheetsPerProjectName.HeaderText = "Name"
        Me.SheetsPerProjectName.Name = "SheetsPerProjectName"
        Me.SheetsPerProjectName.Width = 60
        '
        'ModifySheetsExcelTemplateButton
        '
        Me.ModifySheetsExcelTemplateButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ModifySheetsExcelTemplateButton.Location = New System.Drawing.Point(138, 465)
        Me.ModifySheetsExcelTemplateButton.Name = "ModifySheetsExcelTemplateButton"
        Me.ModifySheetsExcelTemplateButton.Size = New System.Drawing.Size(166, 23)
        Me.ModifySheetsExcelTemplateButton.TabIndex = 32
        Me.ModifySheetsExcelTemplateButton.Text = "Export/Modify In Excel"
        Me.ModifySheetsExcelTemplateButton.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(13, 237)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(94, 13)
        Me.Label13.TabIndex = 29
        Me.Label13.Text = "Sheets per Project"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.Panel9)
        Me.TabPage3.Controls.Add(Me.Splitter3)
        Me.TabPage3.Controls.Add(Me.Panel8)
        Me.TabPage3.Location = New System.Drawing.Point(204, 4)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(1151, 573)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "CREATE VIEWS"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'Panel9
        '
        Me.Panel9.Controls.Add(Me.LevelNameToComeAfterCheckBox2)
        Me.Panel9.Controls.Add(Me.GroupBoxLinkedViews)
        Me.Panel9.Controls.Add(Me.Label15)
        Me.Panel9.Controls.Add(Me.GroupBoxViewsToCreate)
        Me.Panel9.Controls.Add(Me.SeeLinkedViewsCheckBox)
        Me.Panel9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel9.Location = New System.Drawing.Point(3, 210)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(1145, 360)
        Me.Panel9.TabIndex = 50
        '
        'LevelNameToComeAfterCheckBox2
        '
        Me.LevelNameToComeAfterCheckBox2.AutoSize = True
        Me.LevelNameToComeAfterCheckBox2.Location = New System.Drawing.Point(363, 5)
        Me.LevelNameToComeAfterCheckBox2.Name = "LevelNameToComeAfterCheckBox2"
        Me.LevelNameToComeAfterCheckBox2.Size = New System.Drawing.Size(237, 17)
        Me.LevelNameToComeAfterCheckBox2.TabIndex = 47
        Me.LevelNameToComeAfterCheckBox2.Text = "Append Level To End of Sheet/View Names"
        Me.LevelNameToComeAfterCheckBox2.UseVisualStyleBackColor = True
        '
        'GroupBoxLinkedViews
        '
        Me.GroupBoxLinkedViews.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBoxLinkedViews.BackColor = System.Drawing.Color.WhiteSmoke
        Me.GroupBoxLinkedViews.Controls.Add(Me.LinkedViewPlansForCreateTabDataGridView)
        Me.GroupBoxLinkedViews.Location = New System.Drawing.Point(17, 26)
        Me.GroupBoxLinkedViews.Name = "GroupBoxLinkedViews"
        Me.GroupBoxLinkedViews.Size = New System.Drawing.Size(412, 331)
        Me.GroupBoxLinkedViews.TabIndex = 43
        Me.GroupBoxLinkedViews.TabStop = False
        Me.GroupBoxLinkedViews.Text = "Linked Model Plan Views for Reference (Select Link in Project Setup Tab)"
        Me.GroupBoxLinkedViews.Visible = False
        '
        'LinkedViewPlansForCreateTabDataGridView
        '
        Me.LinkedViewPlansForCreateTabDataGridView.AllowUserToAddRows = False
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.LinkedViewPlansForCreateTabDataGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle4
        Me.LinkedViewPlansForCreateTabDataGridView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LinkedViewPlansForCreateTabDataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.LinkedViewPlansForCreateTabDataGridView.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.LinkedViewPlansForCreateTabDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.LinkedViewPlansForCreateTabDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn6, Me.DataGridViewTextBoxColumn7, Me.DataGridViewTextBoxColumn8, Me.DataGridViewTextBoxColumn9})
        Me.LinkedViewPlansForCreateTabDataGridView.Location = New System.Drawing.Point(18, 30)
        Me.LinkedViewPlansForCreateTabDataGridView.Name = "LinkedViewPlansForCreateTabDataGridView"
        Me.LinkedViewPlansForCreateTabDataGridView.RowHeadersVisible = False
        Me.LinkedViewPlansForCreateTabDataGridView.Size = New System.Drawing.Size(388, 286)
        Me.LinkedViewPlansForCreateTabDataGridView.TabIndex = 8
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.HeaderText = "Name"
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.ReadOnly = True
        Me.DataGridViewTextBoxColumn6.Width = 60
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.HeaderText = "Scope Box"
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.ReadOnly = True
        Me.DataGridViewTextBoxColumn7.Width = 84
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.HeaderText = "Scale"
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.ReadOnly = True
        Me.DataGridViewTextBoxColumn8.Width = 59
        '
        'DataGridViewTextBoxColumn9
        '
        Me.DataGridViewTextBoxColumn9.HeaderText = "Dependency"
        Me.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        Me.DataGridViewTextBoxColumn9.ReadOnly = True
        Me.DataGridViewTextBoxColumn9.Width = 93
        '
        'Label15
        '
        Me.Label15.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(707, 9)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(284, 13)
        Me.Label15.TabIndex = 46
        Me.Label15.Text = "Click and drag or hold CTRL or SHIFT to edit multiple fields"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'GroupBoxViewsToCreate
        '
        Me.GroupBoxViewsToCreate.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBoxViewsToCreate.BackColor = System.Drawing.Color.AliceBlue
        Me.GroupBoxViewsToCreate.Controls.Add(Me.Label16)
        Me.GroupBoxViewsToCreate.Controls.Add(Me.ManualInputViewsRadioButton)
        Me.GroupBoxViewsToCreate.Controls.Add(Me.ClearViewsToBeCreatedButton)
        Me.GroupBoxViewsToCreate.Controls.Add(Me.LinkViewsListRadioButton)
        Me.GroupBoxViewsToCreate.Controls.Add(Me.EditViewsToCreateInExcelButton)
        Me.GroupBoxViewsToCreate.Controls.Add(Me.ReloadViewsToCreateFromExcelButton)
        Me.GroupBoxViewsToCreate.Controls.Add(Me.ViewsToCreateDataGrid)
        Me.GroupBoxViewsToCreate.Controls.Add(Me.UnitsComboBox)
        Me.GroupBoxViewsToCreate.Controls.Add(Me.YOffsetTextBox)
        Me.GroupBoxViewsToCreate.Controls.Add(Me.XOffsetTextBox)
        Me.GroupBoxViewsToCreate.Controls.Add(Me.LockViewTemplateCheckBox)
        Me.GroupBoxViewsToCreate.Controls.Add(Me.Button9)
        Me.GroupBoxViewsToCreate.Controls.Add(Me.YLabel)
        Me.GroupBoxViewsToCreate.Controls.Add(Me.XLabel)
        Me.GroupBoxViewsToCreate.Controls.Add(Me.PlaceViewOnSheetCheckBox)
        Me.GroupBoxViewsToCreate.Controls.Add(Me.UseTitleOnSheetCheckBox)
        Me.GroupBoxViewsToCreate.Location = New System.Drawing.Point(17, 26)
        Me.GroupBoxViewsToCreate.Name = "GroupBoxViewsToCreate"
        Me.GroupBoxViewsToCreate.Size = New System.Drawing.Size(1123, 331)
        Me.GroupBoxViewsToCreate.TabIndex = 42
        Me.GroupBoxViewsToCreate.TabStop = False
        Me.GroupBoxViewsToCreate.Text = "Views To Be Created (Modify Levels in Create Sheets Tab)"
        '
        'Label16
        '
        Me.Label16.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(10, 272)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(491, 13)
        Me.Label16.TabIndex = 19
        Me.Label16.Text = "Note: Views may be placed on sheets after creation using Manage Views or the Para" & _
    "meter Transformer"
        '
        'ManualInputViewsRadioButton
        '
        Me.ManualInputViewsRadioButton.AutoSize = True
        Me.ManualInputViewsRadioButton.Location = New System.Drawing.Point(206, 19)
        Me.ManualInputViewsRadioButton.Name = "ManualInputViewsRadioButton"
        Me.ManualInputViewsRadioButton.Size = New System.Drawing.Size(87, 17)
        Me.ManualInputViewsRadioButton.TabIndex = 38
        Me.ManualInputViewsRadioButton.Text = "Manual Input"
        Me.ManualInputViewsRadioButton.UseVisualStyleBackColor = True
        '
        'ClearViewsToBeCreatedButton
        '
        Me.ClearViewsToBeCreatedButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ClearViewsToBeCreatedButton.Location = New System.Drawing.Point(1057, 16)
        Me.ClearViewsToBeCreatedButton.Name = "ClearViewsToBeCreatedButton"
        Me.ClearViewsToBeCreatedButton.Size = New System.Drawing.Size(51, 23)
        Me.ClearViewsToBeCreatedButton.TabIndex = 39
        Me.ClearViewsToBeCreatedButton.Text = "Clear"
        Me.ClearViewsToBeCreatedButton.UseVisualStyleBackColor = True
        Me.ClearViewsToBeCreatedButton.Visible = False
        '
        'LinkViewsListRadioButton
        '
        Me.LinkViewsListRadioButton.AutoSize = True
        Me.LinkViewsListRadioButton.Checked = True
        Me.LinkViewsListRadioButton.Location = New System.Drawing.Point(16, 19)
        Me.LinkViewsListRadioButton.Name = "LinkViewsListRadioButton"
        Me.LinkViewsListRadioButton.Size = New System.Drawing.Size(147, 17)
        Me.LinkViewsListRadioButton.TabIndex = 37
        Me.LinkViewsListRadioButton.TabStop = True
        Me.LinkViewsListRadioButton.Text = "Link to Modified Template"
        Me.LinkViewsListRadioButton.UseVisualStyleBackColor = True
        '
        'EditViewsToCreateInExcelButton
        '
        Me.EditViewsToCreateInExcelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EditViewsToCreateInExcelButton.Location = New System.Drawing.Point(996, 194)
        Me.EditViewsToCreateInExcelButton.Name = "EditViewsToCreateInExcelButton"
        Me.EditViewsToCreateInExcelButton.Size = New System.Drawing.Size(113, 23)
        Me.EditViewsToCreateInExcelButton.TabIndex = 40
        Me.EditViewsToCreateInExcelButton.Text = "Edit in Excel"
        Me.EditViewsToCreateInExcelButton.UseVisualStyleBackColor = True
        '
        'ReloadViewsToCreateFromExcelButton
        '
        Me.ReloadViewsToCreateFromExcelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ReloadViewsToCreateFromExcelButton.Location = New System.Drawing.Point(864, 194)
        Me.ReloadViewsToCreateFromExcelButton.Name = "ReloadViewsToCreateFromExcelButton"
        Me.ReloadViewsToCreateFromExcelButton.Size = New System.Drawing.Size(126, 23)
        Me.ReloadViewsToCreateFromExcelButton.TabIndex = 41
        Me.ReloadViewsToCreateFromExcelButton.Text = "Reload from Excel"
        Me.ReloadViewsToCreateFromExcelButton.UseVisualStyleBackColor = True
        '
        'ViewsToCreateDataGrid
        '
        DataGridViewCellStyle10.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ViewsToCreateDataGrid.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle10
        Me.ViewsToCreateDataGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ViewsToCreateDataGrid.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ViewsToCreateDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ViewsToCreateDataGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ViewsToCreateName, Me.ViewsToCreateLevel, Me.ViewsToCreateSubDiscipline, Me.ViewsToCreateTemplate1, Me.ViewsToCreateTemplate2, Me.ViewsToCreateTemplate3, Me.ViewsToCreateTemplate4, Me.ViewsToCreateViewType, Me.ViewsToCreatePlaceOnSheet})
        Me.ViewsToCreateDataGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.ViewsToCreateDataGrid.Location = New System.Drawing.Point(16, 42)
        Me.ViewsToCreateDataGrid.Name = "ViewsToCreateDataGrid"
        Me.ViewsToCreateDataGrid.RowHeadersWidth = 25
        Me.ViewsToCreateDataGrid.Size = New System.Drawing.Size(1092, 146)
        Me.ViewsToCreateDataGrid.TabIndex = 35
        '
        'ViewsToCreateName
        '
        Me.ViewsToCreateName.Frozen = True
        Me.ViewsToCreateName.HeaderText = "Name"
        Me.ViewsToCreateName.Name = "ViewsToCreateName"
        Me.ViewsToCreateName.Width = 60
        '
        'ViewsToCreateLevel
        '
        Me.ViewsToCreateLevel.HeaderText = "Level"
        Me.ViewsToCreateLevel.Name = "ViewsToCreateLevel"
        Me.ViewsToCreateLevel.Width = 58
        '
        'ViewsToCreateSubDiscipline
        '
        Me.ViewsToCreateSubDiscipline.HeaderText = "SubDiscipline"
        Me.ViewsToCreateSubDiscipline.Name = "ViewsToCreateSubDiscipline"
        Me.ViewsToCreateSubDiscipline.Width = 96
        '
        'ViewsToCreateTemplate1
        '
        Me.ViewsToCreateTemplate1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ViewsToCreateTemplate1.HeaderText = "ViewTemplate1"
        Me.ViewsToCreateTemplate1.Name = "ViewsToCreateTemplate1"
        Me.ViewsToCreateTemplate1.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ViewsToCreateTemplate1.Sorted = True
        Me.ViewsToCreateTemplate1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ViewsToCreateTemplate1.Width = 105
        '
        'ViewsToCreateTemplate2
        '
        Me.ViewsToCreateTemplate2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ViewsToCreateTemplate2.HeaderText = "ViewTemplate2"
        Me.ViewsToCreateTemplate2.Name = "ViewsToCreateTemplate2"
        Me.ViewsToCreateTemplate2.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ViewsToCreateTemplate2.Sorted = True
        Me.ViewsToCreateTemplate2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ViewsToCreateTemplate2.Width = 105
        '
        'ViewsToCreateTemplate3
        '
        Me.ViewsToCreateTemplate3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ViewsToCreateTemplate3.HeaderText = "ViewTemplate3"
        Me.ViewsToCreateTemplate3.Name = "ViewsToCreateTemplate3"
        Me.ViewsToCreateTemplate3.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ViewsToCreateTemplate3.Sorted = True
        Me.ViewsToCreateTemplate3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ViewsToCreateTemplate3.Width = 105
        '
        'ViewsToCreateTemplate4
        '
        Me.ViewsToCreateTemplate4.HeaderText = "Additional Templates (csv)"
        Me.ViewsToCreateTemplate4.Name = "ViewsToCreateTemplate4"
        Me.ViewsToCreateTemplate4.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ViewsToCreateTemplate4.Width = 122
        '
        'ViewsToCreateViewType
        '
        Me.ViewsToCreateViewType.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ViewsToCreateViewType.HeaderText = "View Type"
        Me.ViewsToCreateViewType.Items.AddRange(New Object() {"Area", "Ceiling", "Drafting", "Plan", "Structural"})
        Me.ViewsToCreateViewType.Name = "ViewsToCreateViewType"
        Me.ViewsToCreateViewType.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ViewsToCreateViewType.Sorted = True
        Me.ViewsToCreateViewType.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ViewsToCreateViewType.Width = 76
        '
        'ViewsToCreatePlaceOnSheet
        '
        Me.ViewsToCreatePlaceOnSheet.HeaderText = "Place On Sheet #"
        Me.ViewsToCreatePlaceOnSheet.Name = "ViewsToCreatePlaceOnSheet"
        Me.ViewsToCreatePlaceOnSheet.Width = 98
        '
        'UnitsComboBox
        '
        Me.UnitsComboBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.UnitsComboBox.FormattingEnabled = True
        Me.UnitsComboBox.Items.AddRange(New Object() {"inches", "mm"})
        Me.UnitsComboBox.Location = New System.Drawing.Point(443, 240)
        Me.UnitsComboBox.Name = "UnitsComboBox"
        Me.UnitsComboBox.Size = New System.Drawing.Size(79, 21)
        Me.UnitsComboBox.TabIndex = 17
        Me.UnitsComboBox.Text = "inches"
        '
        'YOffsetTextBox
        '
        Me.YOffsetTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.YOffsetTextBox.Location = New System.Drawing.Point(405, 241)
        Me.YOffsetTextBox.Name = "YOffsetTextBox"
        Me.YOffsetTextBox.Size = New System.Drawing.Size(32, 20)
        Me.YOffsetTextBox.TabIndex = 15
        Me.YOffsetTextBox.Text = "2.5"
        Me.YOffsetTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'XOffsetTextBox
        '
        Me.XOffsetTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.XOffsetTextBox.Location = New System.Drawing.Point(346, 241)
        Me.XOffsetTextBox.Name = "XOffsetTextBox"
        Me.XOffsetTextBox.Size = New System.Drawing.Size(32, 20)
        Me.XOffsetTextBox.TabIndex = 14
        Me.XOffsetTextBox.Text = "7"
        Me.XOffsetTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'LockViewTemplateCheckBox
        '
        Me.LockViewTemplateCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LockViewTemplateCheckBox.AutoSize = True
        Me.LockViewTemplateCheckBox.Location = New System.Drawing.Point(29, 221)
        Me.LockViewTemplateCheckBox.Name = "LockViewTemplateCheckBox"
        Me.LockViewTemplateCheckBox.Size = New System.Drawing.Size(177, 17)
        Me.LockViewTemplateCheckBox.TabIndex = 8
        Me.LockViewTemplateCheckBox.Text = "Lock View Template #1 to View"
        Me.LockViewTemplateCheckBox.UseVisualStyleBackColor = True
        '
        'Button9
        '
        Me.Button9.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button9.Location = New System.Drawing.Point(59, 288)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(371, 23)
        Me.Button9.TabIndex = 2
        Me.Button9.Text = "Create Views"
        Me.Button9.UseVisualStyleBackColor = True
        '
        'YLabel
        '
        Me.YLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.YLabel.AutoSize = True
        Me.YLabel.Location = New System.Drawing.Point(387, 244)
        Me.YLabel.Name = "YLabel"
        Me.YLabel.Size = New System.Drawing.Size(17, 13)
        Me.YLabel.TabIndex = 13
        Me.YLabel.Text = "Y:"
        '
        'XLabel
        '
        Me.XLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.XLabel.AutoSize = True
        Me.XLabel.Location = New System.Drawing.Point(325, 244)
        Me.XLabel.Name = "XLabel"
        Me.XLabel.Size = New System.Drawing.Size(20, 13)
        Me.XLabel.TabIndex = 12
        Me.XLabel.Text = "-X:"
        '
        'PlaceViewOnSheetCheckBox
        '
        Me.PlaceViewOnSheetCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PlaceViewOnSheetCheckBox.AutoSize = True
        Me.PlaceViewOnSheetCheckBox.Location = New System.Drawing.Point(29, 244)
        Me.PlaceViewOnSheetCheckBox.Name = "PlaceViewOnSheetCheckBox"
        Me.PlaceViewOnSheetCheckBox.Size = New System.Drawing.Size(246, 17)
        Me.PlaceViewOnSheetCheckBox.TabIndex = 5
        Me.PlaceViewOnSheetCheckBox.Text = "Place Views on Sheets: Offset from lower right:"
        Me.PlaceViewOnSheetCheckBox.UseVisualStyleBackColor = True
        '
        'UseTitleOnSheetCheckBox
        '
        Me.UseTitleOnSheetCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.UseTitleOnSheetCheckBox.AutoSize = True
        Me.UseTitleOnSheetCheckBox.Enabled = False
        Me.UseTitleOnSheetCheckBox.Location = New System.Drawing.Point(245, 221)
        Me.UseTitleOnSheetCheckBox.Name = "UseTitleOnSheetCheckBox"
        Me.UseTitleOnSheetCheckBox.Size = New System.Drawing.Size(218, 17)
        Me.UseTitleOnSheetCheckBox.TabIndex = 18
        Me.UseTitleOnSheetCheckBox.Text = "Set 'Title on Sheet' value to Sheet Name"
        Me.UseTitleOnSheetCheckBox.UseVisualStyleBackColor = True
        '
        'SeeLinkedViewsCheckBox
        '
        Me.SeeLinkedViewsCheckBox.AutoSize = True
        Me.SeeLinkedViewsCheckBox.Location = New System.Drawing.Point(17, 5)
        Me.SeeLinkedViewsCheckBox.Name = "SeeLinkedViewsCheckBox"
        Me.SeeLinkedViewsCheckBox.Size = New System.Drawing.Size(314, 17)
        Me.SeeLinkedViewsCheckBox.TabIndex = 45
        Me.SeeLinkedViewsCheckBox.Text = "Show View Settings of Linked Model (Selected in Setup Tab)"
        Me.SeeLinkedViewsCheckBox.UseVisualStyleBackColor = True
        '
        'Splitter3
        '
        Me.Splitter3.BackColor = System.Drawing.Color.Silver
        Me.Splitter3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter3.Location = New System.Drawing.Point(3, 205)
        Me.Splitter3.Name = "Splitter3"
        Me.Splitter3.Size = New System.Drawing.Size(1145, 5)
        Me.Splitter3.TabIndex = 49
        Me.Splitter3.TabStop = False
        '
        'Panel8
        '
        Me.Panel8.Controls.Add(Me.GroupBox16)
        Me.Panel8.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel8.Location = New System.Drawing.Point(3, 3)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(1145, 202)
        Me.Panel8.TabIndex = 48
        '
        'GroupBox16
        '
        Me.GroupBox16.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox16.Controls.Add(Me.MaximizeButton)
        Me.GroupBox16.Controls.Add(Me.ResetOnViewTabButton)
        Me.GroupBox16.Controls.Add(Me.Label9)
        Me.GroupBox16.Controls.Add(Me.BrowseOnViewTabButton)
        Me.GroupBox16.Controls.Add(Me.SelectedTemplateOnViewTabComboBox)
        Me.GroupBox16.Controls.Add(Me.TableLayoutPanel1)
        Me.GroupBox16.Controls.Add(Me.ReloadViewsTemplateFromExcelButton)
        Me.GroupBox16.Controls.Add(Me.ModifyViewsExcelTemplateButton)
        Me.GroupBox16.Location = New System.Drawing.Point(17, 8)
        Me.GroupBox16.Name = "GroupBox16"
        Me.GroupBox16.Size = New System.Drawing.Size(1123, 187)
        Me.GroupBox16.TabIndex = 44
        Me.GroupBox16.TabStop = False
        Me.GroupBox16.Text = "Modify Base Template To Fit Project"
        '
        'ResetOnViewTabButton
        '
        Me.ResetOnViewTabButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ResetOnViewTabButton.Location = New System.Drawing.Point(458, 158)
        Me.ResetOnViewTabButton.Name = "ResetOnViewTabButton"
        Me.ResetOnViewTabButton.Size = New System.Drawing.Size(57, 23)
        Me.ResetOnViewTabButton.TabIndex = 37
        Me.ResetOnViewTabButton.Text = "Reset"
        Me.ToolTip1.SetToolTip(Me.ResetOnViewTabButton, "Reset template to example MEP template")
        Me.ResetOnViewTabButton.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(5, 163)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(81, 13)
        Me.Label9.TabIndex = 39
        Me.Label9.Text = "Base Template:"
        '
        'BrowseOnViewTabButton
        '
        Me.BrowseOnViewTabButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BrowseOnViewTabButton.Location = New System.Drawing.Point(521, 158)
        Me.BrowseOnViewTabButton.Name = "BrowseOnViewTabButton"
        Me.BrowseOnViewTabButton.Size = New System.Drawing.Size(75, 23)
        Me.BrowseOnViewTabButton.TabIndex = 36
        Me.BrowseOnViewTabButton.Text = "Browse"
        Me.BrowseOnViewTabButton.UseVisualStyleBackColor = True
        '
        'SelectedTemplateOnViewTabComboBox
        '
        Me.SelectedTemplateOnViewTabComboBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.SelectedTemplateOnViewTabComboBox.FormattingEnabled = True
        Me.SelectedTemplateOnViewTabComboBox.Location = New System.Drawing.Point(92, 160)
        Me.SelectedTemplateOnViewTabComboBox.Name = "SelectedTemplateOnViewTabComboBox"
        Me.SelectedTemplateOnViewTabComboBox.Size = New System.Drawing.Size(361, 21)
        Me.SelectedTemplateOnViewTabComboBox.TabIndex = 38
        '
        'ViewsPerLevelDataGrid
        '
        DataGridViewCellStyle11.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ViewsPerLevelDataGrid.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle11
        Me.ViewsPerLevelDataGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ViewsPerLevelDataGrid.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ViewsPerLevelDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ViewsPerLevelDataGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ViewsPerLevelName, Me.ViewsPerLevelSubDiscipline, Me.ViewsPerLevelTemplate1, Me.ViewsPerLevelTemplate2, Me.ViewsPerLevelTemplate3, Me.ViewsPerLevelTemplate4, Me.ViewsPerLevelViewType, Me.VeiwsPerLevelSheet})
        Me.ViewsPerLevelDataGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.ViewsPerLevelDataGrid.Location = New System.Drawing.Point(3, 16)
        Me.ViewsPerLevelDataGrid.Name = "ViewsPerLevelDataGrid"
        Me.ViewsPerLevelDataGrid.RowHeadersWidth = 25
        Me.ViewsPerLevelDataGrid.Size = New System.Drawing.Size(549, 114)
        Me.ViewsPerLevelDataGrid.TabIndex = 4
        '
        'ViewsPerLevelName
        '
        Me.ViewsPerLevelName.Frozen = True
        Me.ViewsPerLevelName.HeaderText = "Name"
        Me.ViewsPerLevelName.Name = "ViewsPerLevelName"
        Me.ViewsPerLevelName.Width = 60
        '
        'ViewsPerLevelSubDiscipline
        '
        Me.ViewsPerLevelSubDiscipline.HeaderText = "SubDiscipline"
        Me.ViewsPerLevelSubDiscipline.Name = "ViewsPerLevelSubDiscipline"
        Me.ViewsPerLevelSubDiscipline.Width = 96
        '
        'ViewsPerLevelTemplate1
        '
        Me.ViewsPerLevelTemplate1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ViewsPerLevelTemplate1.HeaderText = "Template 1"
        Me.ViewsPerLevelTemplate1.Name = "ViewsPerLevelTemplate1"
        Me.ViewsPerLevelTemplate1.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ViewsPerLevelTemplate1.Sorted = True
        Me.ViewsPerLevelTemplate1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ViewsPerLevelTemplate1.Width = 79
        '
        'ViewsPerLevelTemplate2
        '
        Me.ViewsPerLevelTemplate2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ViewsPerLevelTemplate2.HeaderText = "Template 2"
        Me.ViewsPerLevelTemplate2.Name = "ViewsPerLevelTemplate2"
        Me.ViewsPerLevelTemplate2.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ViewsPerLevelTemplate2.Sorted = True
        Me.ViewsPerLevelTemplate2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ViewsPerLevelTemplate2.Width = 79
        '
        'ViewsPerLevelTemplate3
        '
        Me.ViewsPerLevelTemplate3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ViewsPerLevelTemplate3.HeaderText = "Template 3"
        Me.ViewsPerLevelTemplate3.Name = "ViewsPerLevelTemplate3"
        Me.ViewsPerLevelTemplate3.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ViewsPerLevelTemplate3.Sorted = True
        Me.ViewsPerLevelTemplate3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ViewsPerLevelTemplate3.Width = 79
        '
        'ViewsPerLevelTemplate4
        '
        Me.ViewsPerLevelTemplate4.HeaderText = "Additional Templates (csv)"
        Me.ViewsPerLevelTemplate4.Name = "ViewsPerLevelTemplate4"
        Me.ViewsPerLevelTemplate4.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ViewsPerLevelTemplate4.Width = 122
        '
        'ViewsPerLevelViewType
        '
        Me.ViewsPerLevelViewType.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ViewsPerLevelViewType.HeaderText = "View Type"
        Me.ViewsPerLevelViewType.Items.AddRange(New Object() {"Area", "Ceiling", "Drafting", "Plan", "Structural"})
        Me.ViewsPerLevelViewType.Name = "ViewsPerLevelViewType"
        Me.ViewsPerLevelViewType.Sorted = True
        Me.ViewsPerLevelViewType.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ViewsPerLevelViewType.Width = 76
        '
        'VeiwsPerLevelSheet
        '
        Me.VeiwsPerLevelSheet.HeaderText = "Place on Sheet #"
        Me.VeiwsPerLevelSheet.Name = "VeiwsPerLevelSheet"
        Me.VeiwsPerLevelSheet.Width = 97
        '
        'ViewsPerProjectDataGrid
        '
        DataGridViewCellStyle12.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ViewsPerProjectDataGrid.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle12
        Me.ViewsPerProjectDataGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ViewsPerProjectDataGrid.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ViewsPerProjectDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ViewsPerProjectDataGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ViewsPerProjectName, Me.ViewsPerProjectSubDiscipline, Me.ViewsPerProjectTemplate1, Me.ViewsPerProjectTemplate2, Me.ViewsPerProjectTemplate3, Me.ViewsPerProjectTemplate4, Me.ViewsPerProjectViewType, Me.VeiwsPerProjectSheet})
        Me.ViewsPerProjectDataGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.ViewsPerProjectDataGrid.Location = New System.Drawing.Point(558, 16)
        Me.ViewsPerProjectDataGrid.Name = "ViewsPerProjectDataGrid"
        Me.ViewsPerProjectDataGrid.RowHeadersWidth = 25
        Me.ViewsPerProjectDataGrid.Size = New System.Drawing.Size(550, 114)
        Me.ViewsPerProjectDataGrid.TabIndex = 5
        '
        'ViewsPerProjectName
        '
        Me.ViewsPerProjectName.Frozen = True
        Me.ViewsPerProjectName.HeaderText = "Name"
        Me.ViewsPerProjectName.Name = "ViewsPerProjectName"
        Me.ViewsPerProjectName.Width = 60
        '
        'ViewsPerProjectSubDiscipline
        '
        Me.ViewsPerProjectSubDiscipline.HeaderText = "SubDiscipline"
        Me.ViewsPerProjectSubDiscipline.Name = "ViewsPerProjectSubDiscipline"
        Me.ViewsPerProjectSubDiscipline.Width = 96
        '
        'ViewsPerProjectTemplate1
        '
        Me.ViewsPerProjectTemplate1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ViewsPerProjectTemplate1.HeaderText = "Template 1"
        Me.ViewsPerProjectTemplate1.Name = "ViewsPerProjectTemplate1"
        Me.ViewsPerProjectTemplate1.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ViewsPerProjectTemplate1.Sorted = True
        Me.ViewsPerProjectTemplate1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ViewsPerProjectTemplate1.Width = 79
        '
        'ViewsPerProjectTemplate2
        '
        Me.ViewsPerProjectTemplate2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ViewsPerProjectTemplate2.HeaderText = "Template 2"
        Me.ViewsPerProjectTemplate2.Name = "ViewsPerProjectTemplate2"
        Me.ViewsPerProjectTemplate2.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ViewsPerProjectTemplate2.Sorted = True
        Me.ViewsPerProjectTemplate2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ViewsPerProjectTemplate2.Width = 79
        '
        'ViewsPerProjectTemplate3
        '
        Me.ViewsPerProjectTemplate3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ViewsPerProjectTemplate3.HeaderText = "Template 3"
        Me.ViewsPerProjectTemplate3.Name = "ViewsPerProjectTemplate3"
        Me.ViewsPerProjectTemplate3.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ViewsPerProjectTemplate3.Sorted = True
        Me.ViewsPerProjectTemplate3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ViewsPerProjectTemplate3.Width = 79
        '
        'ViewsPerProjectTemplate4
        '
        Me.ViewsPerProjectTemplate4.HeaderText = "Additional Templates (csv)"
        Me.ViewsPerProjectTemplate4.Name = "ViewsPerProjectTemplate4"
        Me.ViewsPerProjectTemplate4.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ViewsPerProjectTemplate4.Width = 122
        '
        'ViewsPerProjectViewType
        '
        Me.ViewsPerProjectViewType.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ViewsPerProjectViewType.HeaderText = "View Type"
        Me.ViewsPerProjectViewType.Items.AddRange(New Object() {"Area", "Ceiling", "Drafting", "Plan", "Structural"})
        Me.ViewsPerProjectViewType.Name = "ViewsPerProjectViewType"
        Me.ViewsPerProjectViewType.Sorted = True
        Me.ViewsPerProjectViewType.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ViewsPerProjectViewType.Width = 76
        '
        'VeiwsPerProjectSheet
        '
        Me.VeiwsPerProjectSheet.HeaderText = "Place on Sheet #"
        Me.VeiwsPerProjectSheet.Name = "VeiwsPerProjectSheet"
        Me.VeiwsPerProjectSheet.Width = 97
        '
        'ReloadViewsTemplateFromExcelButton
        '
        Me.ReloadViewsTemplateFromExcelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ReloadViewsTemplateFromExcelButton.Location = New System.Drawing.Point(813, 158)
        Me.ReloadViewsTemplateFromExcelButton.Name = "ReloadViewsTemplateFromExcelButton"
        Me.ReloadViewsTemplateFromExcelButton.Size = New System.Drawing.Size(126, 23)
        Me.ReloadViewsTemplateFromExcelButton.TabIndex = 33
        Me.ReloadViewsTemplateFromExcelButton.Text = "Reload from Excel"
        Me.ReloadViewsTemplateFromExcelButton.UseVisualStyleBackColor = True
        '
        'ModifyViewsExcelTemplateButton
        '
        Me.ModifyViewsExcelTemplateButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ModifyViewsExcelTemplateButton.Location = New System.Drawing.Point(945, 158)
        Me.ModifyViewsExcelTemplateButton.Name = "ModifyViewsExcelTemplateButton"
        Me.ModifyViewsExcelTemplateButton.Size = New System.Drawing.Size(163, 23)
        Me.ModifyViewsExcelTemplateButton.TabIndex = 34
        Me.ModifyViewsExcelTemplateButton.Text = "Export/Modify In Excel"
        Me.ModifyViewsExcelTemplateButton.UseVisualStyleBackColor = True
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.DependentViewsSearchTextBox)
        Me.TabPage4.Controls.Add(Me.Label28)
        Me.TabPage4.Controls.Add(Me.LinkedDependentsGroupBox)
        Me.TabPage4.Controls.Add(Me.GroupBox11)
        Me.TabPage4.Controls.Add(Me.GroupBox6)
        Me.TabPage4.Location = New System.Drawing.Point(204, 4)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(1151, 573)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "DEPENDENT VIEWS"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'DependentViewsSearchTextBox
        '
        Me.DependentViewsSearchTextBox.Location = New System.Drawing.Point(336, 9)
        Me.DependentViewsSearchTextBox.Name = "DependentViewsSearchTextBox"
        Me.DependentViewsSearchTextBox.Size = New System.Drawing.Size(208, 20)
        Me.DependentViewsSearchTextBox.TabIndex = 17
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(279, 12)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(44, 13)
        Me.Label28.TabIndex = 18
        Me.Label28.Text = "Search:"
        '
        'LinkedDependentsGroupBox
        '
        Me.LinkedDependentsGroupBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LinkedDependentsGroupBox.BackColor = System.Drawing.Color.WhiteSmoke
        Me.LinkedDependentsGroupBox.Controls.Add(Me.CheckBoxUseCurrentModelForLink)
        Me.LinkedDependentsGroupBox.Controls.Add(Me.LinkedDependentViewsForReferenceDataGridView)
        Me.LinkedDependentsGroupBox.Location = New System.Drawing.Point(577, 17)
        Me.LinkedDependentsGroupBox.Name = "LinkedDependentsGroupBox"
        Me.LinkedDependentsGroupBox.Size = New System.Drawing.Size(524, 553)
        Me.LinkedDependentsGroupBox.TabIndex = 16
        Me.LinkedDependentsGroupBox.TabStop = False
        Me.LinkedDependentsGroupBox.Text = "Linked Model Plan Views for Reference (Select Link in Project Setup Tab)"
        Me.LinkedDependentsGroupBox.Visible = False
        '
        'CheckBoxUseCurrentModelForLink
        '
        Me.CheckBoxUseCurrentModelForLink.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxUseCurrentModelForLink.AutoSize = True
        Me.CheckBoxUseCurrentModelForLink.Location = New System.Drawing.Point(18, 530)
        Me.CheckBoxUseCurrentModelForLink.Name = "CheckBoxUseCurrentModelForLink"
        Me.CheckBoxUseCurrentModelForLink.Size = New System.Drawing.Size(209, 17)
        Me.CheckBoxUseCurrentModelForLink.TabIndex = 10
        Me.CheckBoxUseCurrentModelForLink.Text = "Use Current Model for Linked View List"
        Me.ToolTip1.SetToolTip(Me.CheckBoxUseCurrentModelForLink, "Allows for transferring cropped regions (including non-rectangular) from one view" & _
        " to other views in the same model")
        Me.CheckBoxUseCurrentModelForLink.UseVisualStyleBackColor = True
        '
        'LinkedDependentViewsForReferenceDataGridView
        '
        Me.LinkedDependentViewsForReferenceDataGridView.AllowUserToAddRows = False
        End Sub

End Class
