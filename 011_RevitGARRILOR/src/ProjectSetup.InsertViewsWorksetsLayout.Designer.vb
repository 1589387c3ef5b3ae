Partial Class ProjectSetup
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart4()
        Dim DataGridViewCellStyle84 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle85 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle86 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle87 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        '
        'MaximizeButton
        '
        Me.MaximizeButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.MaximizeButton.Location = New System.Drawing.Point(602, 158)
        Me.MaximizeButton.Name = "MaximizeButton"
        Me.MaximizeButton.Size = New System.Drawing.Size(150, 23)
        Me.MaximizeButton.TabIndex = 40
        Me.MaximizeButton.Text = "Hide 'per Project'"
        Me.MaximizeButton.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Label11, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label6, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.ViewsPerLevelDataGrid, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.ViewsPerProjectDataGrid, 1, 1)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(6, 19)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 16.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(1111, 133)
        Me.TableLayoutPanel1.TabIndex = 41
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(3, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(79, 13)
        Me.Label11.TabIndex = 0
        Me.Label11.Text = "Views per Level"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(558, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(86, 13)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "Views per Project"
        '
        'ColumnElementID
        '
        Me.ColumnElementID.HeaderText = "ElementID"
        Me.ColumnElementID.Name = "ColumnElementID"
        Me.ColumnElementID.ReadOnly = True
        Me.ColumnElementID.Visible = False
        Me.ColumnElementID.Width = 81
        '
        'DataGridViewTextBoxColumn10
        '
        Me.DataGridViewTextBoxColumn10.HeaderText = "View Name"
        Me.DataGridViewTextBoxColumn10.Name = "DataGridViewTextBoxColumn10"
        Me.DataGridViewTextBoxColumn10.Width = 81
        '
        'ManageViewsGridSheetNum
        '
        Me.ManageViewsGridSheetNum.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ManageViewsGridSheetNum.HeaderText = "Sheet Number"
        Me.ManageViewsGridSheetNum.Name = "ManageViewsGridSheetNum"
        Me.ManageViewsGridSheetNum.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ManageViewsGridSheetNum.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ManageViewsGridSheetNum.Width = 79
        '
        'ManageViewsGridScopeBox
        '
        Me.ManageViewsGridScopeBox.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ManageViewsGridScopeBox.HeaderText = "Scope Box"
        Me.ManageViewsGridScopeBox.Name = "ManageViewsGridScopeBox"
        Me.ManageViewsGridScopeBox.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ManageViewsGridScopeBox.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ManageViewsGridScopeBox.Width = 65
        '
        'ScaleColumn1
        '
        Me.ScaleColumn1.HeaderText = "Scale"
        Me.ScaleColumn1.Name = "ScaleColumn1"
        Me.ScaleColumn1.Width = 59
        '
        'DataGridViewTextBoxColumn13
        '
        Me.DataGridViewTextBoxColumn13.HeaderText = "Level"
        Me.DataGridViewTextBoxColumn13.Name = "DataGridViewTextBoxColumn13"
        Me.DataGridViewTextBoxColumn13.ReadOnly = True
        Me.DataGridViewTextBoxColumn13.Width = 58
        '
        'DataGridViewTextBoxColumn14
        '
        Me.DataGridViewTextBoxColumn14.HeaderText = "View Type"
        Me.DataGridViewTextBoxColumn14.Name = "DataGridViewTextBoxColumn14"
        Me.DataGridViewTextBoxColumn14.ReadOnly = True
        Me.DataGridViewTextBoxColumn14.Width = 78
        '
        'ManageViewsGridPhase
        '
        Me.ManageViewsGridPhase.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ManageViewsGridPhase.HeaderText = "Phase"
        Me.ManageViewsGridPhase.Name = "ManageViewsGridPhase"
        Me.ManageViewsGridPhase.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ManageViewsGridPhase.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ManageViewsGridPhase.Width = 62
        '
        'ManageViewsGridPhaseFilter
        '
        Me.ManageViewsGridPhaseFilter.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ManageViewsGridPhaseFilter.HeaderText = "Phase Filter"
        Me.ManageViewsGridPhaseFilter.Name = "ManageViewsGridPhaseFilter"
        Me.ManageViewsGridPhaseFilter.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ManageViewsGridPhaseFilter.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ManageViewsGridPhaseFilter.Width = 86
        '
        'ManageViewsGridViewportX
        '
        Me.ManageViewsGridViewportX.HeaderText = "Viewport X"
        Me.ManageViewsGridViewportX.Name = "ManageViewsGridViewportX"
        Me.ManageViewsGridViewportX.Visible = False
        Me.ManageViewsGridViewportX.Width = 80
        '
        'ManageViewsGridViewportY
        '
        Me.ManageViewsGridViewportY.HeaderText = "Viewport Y"
        Me.ManageViewsGridViewportY.Name = "ManageViewsGridViewportY"
        Me.ManageViewsGridViewportY.Visible = False
        Me.ManageViewsGridViewportY.Width = 80
        '
        'ColumnTitleOnSheet
        '
        Me.ColumnTitleOnSheet.HeaderText = "Title on Sheet"
        Me.ColumnTitleOnSheet.Name = "ColumnTitleOnSheet"
        Me.ColumnTitleOnSheet.Width = 87
        '
        'ManageViewsGridViewportType
        '
        Me.ManageViewsGridViewportType.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ManageViewsGridViewportType.HeaderText = "Viewport Type"
        Me.ManageViewsGridViewportType.Name = "ManageViewsGridViewportType"
        Me.ManageViewsGridViewportType.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ManageViewsGridViewportType.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ManageViewsGridViewportType.Width = 90
        '
        'ViewTitleLineLengthColumn
        '
        Me.ViewTitleLineLengthColumn.HeaderText = "Title Line Length"
        Me.ViewTitleLineLengthColumn.Name = "ViewTitleLineLengthColumn"
        Me.ViewTitleLineLengthColumn.Visible = False
        Me.ViewTitleLineLengthColumn.Width = 80
        '
        'ViewTitleOffsetXColumn
        '
        Me.ViewTitleOffsetXColumn.HeaderText = "Title Offset X"
        Me.ViewTitleOffsetXColumn.Name = "ViewTitleOffsetXColumn"
        Me.ViewTitleOffsetXColumn.Visible = False
        Me.ViewTitleOffsetXColumn.Width = 80
        '
        'ViewTitleOffsetYColumn
        '
        Me.ViewTitleOffsetYColumn.HeaderText = "Title Offset Y"
        Me.ViewTitleOffsetYColumn.Name = "ViewTitleOffsetYColumn"
        Me.ViewTitleOffsetYColumn.Visible = False
        Me.ViewTitleOffsetYColumn.Width = 80
        Me.TabPage7.Controls.Add(Me.Label22)
        Me.TabPage7.Location = New System.Drawing.Point(204, 4)
        Me.TabPage7.Name = "TabPage7"
        Me.TabPage7.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage7.Size = New System.Drawing.Size(1151, 573)
        Me.TabPage7.TabIndex = 6
        Me.TabPage7.Text = "INSERT VIEWS"
        Me.TabPage7.UseVisualStyleBackColor = True
        '
        'Panel6
        '
        Me.Panel6.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel6.Controls.Add(Me.Panel5)
        Me.Panel6.Controls.Add(Me.Splitter2)
        Me.Panel6.Controls.Add(Me.Panel3)
        Me.Panel6.Location = New System.Drawing.Point(3, 38)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(1145, 532)
        Me.Panel6.TabIndex = 4
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.Panel7)
        Me.Panel5.Controls.Add(Me.Splitter1)
        Me.Panel5.Controls.Add(Me.Panel2)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel5.Location = New System.Drawing.Point(475, 0)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(670, 532)
        Me.Panel5.TabIndex = 2
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.WebBrowser2)
        Me.Panel2.Controls.Add(Me.Label26)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel2.Location = New System.Drawing.Point(370, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(300, 532)
        Me.Panel2.TabIndex = 2
        '
        'WebBrowser2
        '
        Me.WebBrowser2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebBrowser2.Location = New System.Drawing.Point(0, 20)
        Me.WebBrowser2.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser2.Name = "WebBrowser2"
        Me.WebBrowser2.Size = New System.Drawing.Size(300, 512)
        Me.WebBrowser2.TabIndex = 1
        '
        'Label26
        '
        Me.Label26.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label26.Location = New System.Drawing.Point(0, 0)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(300, 20)
        Me.Label26.TabIndex = 0
        Me.Label26.Text = "Preview:"
        '
        'Splitter1
        '
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Splitter1.Location = New System.Drawing.Point(367, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(3, 532)
        Me.Splitter1.TabIndex = 1
        Me.Splitter1.TabStop = False
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.Panel4)
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel7.Location = New System.Drawing.Point(0, 0)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(367, 532)
        Me.Panel7.TabIndex = 0
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.MissingFileLabel)
        Me.Panel4.Controls.Add(Me.DataGridViewInsertViewsSelected)
        Me.Panel4.Controls.Add(Me.SavePresetButton)
        Me.Panel4.Controls.Add(Me.CheckBoxShowPreviews)
        Me.Panel4.Controls.Add(Me.ApplySelectedParametersButton)
        Me.Panel4.Controls.Add(Me.Label23)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(367, 532)
        Me.Panel4.TabIndex = 0
        '
        'MissingFileLabel
        '
        Me.MissingFileLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.MissingFileLabel.AutoSize = True
        Me.MissingFileLabel.ForeColor = System.Drawing.Color.Red
        Me.MissingFileLabel.Location = New System.Drawing.Point(6, 480)
        Me.MissingFileLabel.Name = "MissingFileLabel"
        Me.MissingFileLabel.Size = New System.Drawing.Size(158, 13)
        Me.MissingFileLabel.TabIndex = 5
        Me.MissingFileLabel.Text = "Red rows: model file not found"
        Me.MissingFileLabel.Visible = False
        '
        'DataGridViewInsertViewsSelected
        '
        Me.DataGridViewInsertViewsSelected.AllowUserToAddRows = False
        Me.DataGridViewInsertViewsSelected.AllowUserToDeleteRows = False
        DataGridViewCellStyle84.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.DataGridViewInsertViewsSelected.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle84
        Me.DataGridViewInsertViewsSelected.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridViewInsertViewsSelected.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.DataGridViewInsertViewsSelected.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewInsertViewsSelected.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn11, Me.DataGridViewTextBoxColumn12, Me.DataGridViewTextBoxColumn15})
        Me.DataGridViewInsertViewsSelected.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.DataGridViewInsertViewsSelected.Location = New System.Drawing.Point(6, 20)
        Me.DataGridViewInsertViewsSelected.Name = "DataGridViewInsertViewsSelected"
        Me.DataGridViewInsertViewsSelected.RowHeadersWidth = 25
        Me.DataGridViewInsertViewsSelected.Size = New System.Drawing.Size(355, 455)
        Me.DataGridViewInsertViewsSelected.TabIndex = 1
        Me.DataGridViewInsertViewsSelected.ReadOnly = True
        Me.DataGridViewInsertViewsSelected.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'DataGridViewTextBoxColumn11
        '
        Me.DataGridViewTextBoxColumn11.HeaderText = "View Name"
        Me.DataGridViewTextBoxColumn11.Name = "DataGridViewTextBoxColumn11"
        Me.DataGridViewTextBoxColumn11.ReadOnly = True
        Me.DataGridViewTextBoxColumn11.Width = 81
        '
        'DataGridViewTextBoxColumn12
        '
        Me.DataGridViewTextBoxColumn12.HeaderText = "View Type"
        Me.DataGridViewTextBoxColumn12.Name = "DataGridViewTextBoxColumn12"
        Me.DataGridViewTextBoxColumn12.ReadOnly = True
        Me.DataGridViewTextBoxColumn12.Width = 78
        '
        'DataGridViewTextBoxColumn15
        '
        Me.DataGridViewTextBoxColumn15.HeaderText = "Model Path"
        Me.DataGridViewTextBoxColumn15.Name = "DataGridViewTextBoxColumn15"
        Me.DataGridViewTextBoxColumn15.ReadOnly = True
        Me.DataGridViewTextBoxColumn15.Width = 79
        '
        'SavePresetButton
        '
        Me.SavePresetButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.SavePresetButton.Location = New System.Drawing.Point(6, 500)
        Me.SavePresetButton.Name = "SavePresetButton"
        Me.SavePresetButton.Size = New System.Drawing.Size(110, 23)
        Me.SavePresetButton.TabIndex = 2
        Me.SavePresetButton.Text = "Save as Preset..."
        Me.SavePresetButton.UseVisualStyleBackColor = True
        '
        'CheckBoxShowPreviews
        '
        Me.CheckBoxShowPreviews.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxShowPreviews.AutoSize = True
        Me.CheckBoxShowPreviews.Location = New System.Drawing.Point(122, 504)
        Me.CheckBoxShowPreviews.Name = "CheckBoxShowPreviews"
        Me.CheckBoxShowPreviews.Size = New System.Drawing.Size(99, 17)
        Me.CheckBoxShowPreviews.TabIndex = 3
        Me.CheckBoxShowPreviews.Text = "Show Previews"
        Me.CheckBoxShowPreviews.UseVisualStyleBackColor = True
        '
        'ApplySelectedParametersButton
        '
        Me.ApplySelectedParametersButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ApplySelectedParametersButton.Location = New System.Drawing.Point(241, 500)
        Me.ApplySelectedParametersButton.Name = "ApplySelectedParametersButton"
        Me.ApplySelectedParametersButton.Size = New System.Drawing.Size(120, 23)
        Me.ApplySelectedParametersButton.TabIndex = 4
        Me.ApplySelectedParametersButton.Text = "Insert Views"
        Me.ApplySelectedParametersButton.UseVisualStyleBackColor = True
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(6, 4)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(87, 13)
        Me.Label23.TabIndex = 0
        Me.Label23.Text = "Views to Insert:"
        '
        'Splitter2
        '
        Me.Splitter2.Location = New System.Drawing.Point(472, 0)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(3, 532)
        Me.Splitter2.TabIndex = 1
        Me.Splitter2.TabStop = False
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.DeletePresetButton)
        Me.Panel3.Controls.Add(Me.ListBoxInsertViewsPresets)
        Me.Panel3.Controls.Add(Me.RenameButton)
        Me.Panel3.Controls.Add(Me.Label21)
        Me.Panel3.Controls.Add(Me.GroupBox7)
        Me.Panel3.Controls.Add(Me.Label20)
        Me.Panel3.Controls.Add(Me.DeleteFromSourceButton)
        Me.Panel3.Controls.Add(Me.RemoveFromListButton)
        Me.Panel3.Controls.Add(Me.DataGridInsertViewList)
        Me.Panel3.Controls.Add(Me.ClearSelectedSPListBox)
        Me.Panel3.Controls.Add(Me.InsertViewsSearchBox)
        Me.Panel3.Controls.Add(Me.AddToListButton)
        Me.Panel3.Controls.Add(Me.Label18)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(472, 532)
        Me.Panel3.TabIndex = 0
        '
        'DeletePresetButton
        '
        Me.DeletePresetButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DeletePresetButton.Location = New System.Drawing.Point(93, 500)
        Me.DeletePresetButton.Name = "DeletePresetButton"
        Me.DeletePresetButton.Size = New System.Drawing.Size(82, 23)
        Me.DeletePresetButton.TabIndex = 4
        Me.DeletePresetButton.Text = "Delete"
        Me.DeletePresetButton.UseVisualStyleBackColor = True
        '
        'ListBoxInsertViewsPresets
        '
        Me.ListBoxInsertViewsPresets.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ListBoxInsertViewsPresets.FormattingEnabled = True
        Me.ListBoxInsertViewsPresets.IntegralHeight = False
        Me.ListBoxInsertViewsPresets.Location = New System.Drawing.Point(3, 92)
        Me.ListBoxInsertViewsPresets.Name = "ListBoxInsertViewsPresets"
        Me.ListBoxInsertViewsPresets.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.ListBoxInsertViewsPresets.Size = New System.Drawing.Size(172, 402)
        Me.ListBoxInsertViewsPresets.TabIndex = 2
        '
        'RenameButton
        '
        Me.RenameButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.RenameButton.Location = New System.Drawing.Point(3, 500)
        Me.RenameButton.Name = "RenameButton"
        Me.RenameButton.Size = New System.Drawing.Size(84, 23)
        Me.RenameButton.TabIndex = 3
        Me.RenameButton.Text = "Rename"
        Me.RenameButton.UseVisualStyleBackColor = True
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(3, 76)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(45, 13)
        Me.Label21.TabIndex = 1
        Me.Label21.Text = "Presets:"
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.ButtonSelectRVTFile)
        Me.GroupBox7.Controls.Add(Me.TextBoxRVTFilePath)
        Me.GroupBox7.Controls.Add(Me.RadioButtonRVTFile)
        Me.GroupBox7.Controls.Add(Me.RadioButtonPresets)
        Me.GroupBox7.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(466, 68)
        Me.GroupBox7.TabIndex = 0
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Views From"
        '
        'ButtonSelectRVTFile
        '
        Me.ButtonSelectRVTFile.Location = New System.Drawing.Point(430, 38)
        Me.ButtonSelectRVTFile.Name = "ButtonSelectRVTFile"
        Me.ButtonSelectRVTFile.Size = New System.Drawing.Size(30, 23)
        Me.ButtonSelectRVTFile.TabIndex = 3
        Me.ButtonSelectRVTFile.Text = "..."
        Me.ButtonSelectRVTFile.UseVisualStyleBackColor = True
        Me.ButtonSelectRVTFile.Visible = False
        '
        'TextBoxRVTFilePath
        '
        Me.TextBoxRVTFilePath.Location = New System.Drawing.Point(100, 40)
        Me.TextBoxRVTFilePath.Name = "TextBoxRVTFilePath"
        Me.TextBoxRVTFilePath.Size = New System.Drawing.Size(324, 20)
        Me.TextBoxRVTFilePath.TabIndex = 2
        Me.TextBoxRVTFilePath.Visible = False
        '
        'RadioButtonRVTFile
        '
        Me.RadioButtonRVTFile.AutoSize = True
        Me.RadioButtonRVTFile.Location = New System.Drawing.Point(12, 41)
        Me.RadioButtonRVTFile.Name = "RadioButtonRVTFile"
        Me.RadioButtonRVTFile.Size = New System.Drawing.Size(78, 17)
        Me.RadioButtonRVTFile.TabIndex = 1
        Me.RadioButtonRVTFile.Text = "Revit File:"
        Me.RadioButtonRVTFile.UseVisualStyleBackColor = True
        '
        'RadioButtonPresets
        '
        Me.RadioButtonPresets.AutoSize = True
        Me.RadioButtonPresets.Checked = True
        Me.RadioButtonPresets.Location = New System.Drawing.Point(12, 18)
        Me.RadioButtonPresets.Name = "RadioButtonPresets"
        Me.RadioButtonPresets.Size = New System.Drawing.Size(60, 17)
        Me.RadioButtonPresets.TabIndex = 0
        Me.RadioButtonPresets.Text = "Presets"
        Me.RadioButtonPresets.TabStop = True
        Me.RadioButtonPresets.UseVisualStyleBackColor = True
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(181, 76)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(38, 13)
        Me.Label20.TabIndex = 5
        Me.Label20.Text = "Views:"
        '
        'DeleteFromSourceButton
        '
        Me.DeleteFromSourceButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DeleteFromSourceButton.Location = New System.Drawing.Point(181, 500)
        Me.DeleteFromSourceButton.Name = "DeleteFromSourceButton"
        Me.DeleteFromSourceButton.Size = New System.Drawing.Size(150, 23)
        Me.DeleteFromSourceButton.TabIndex = 7
        Me.DeleteFromSourceButton.Text = "Delete from Preset"
        Me.DeleteFromSourceButton.UseVisualStyleBackColor = True
        '
        'RemoveFromListButton
        '
        Me.RemoveFromListButton.Location = New System.Drawing.Point(406, 240)
        Me.RemoveFromListButton.Name = "RemoveFromListButton"
        Me.RemoveFromListButton.Size = New System.Drawing.Size(63, 23)
        Me.RemoveFromListButton.TabIndex = 10
        Me.RemoveFromListButton.Text = "< Remove"
        Me.RemoveFromListButton.UseVisualStyleBackColor = True
        '
        'DataGridInsertViewList
        '
        Me.DataGridInsertViewList.AllowUserToAddRows = False
        Me.DataGridInsertViewList.AllowUserToDeleteRows = False
        DataGridViewCellStyle85.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.DataGridInsertViewList.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle85
        Me.DataGridInsertViewList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DataGridInsertViewList.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.DataGridInsertViewList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridInsertViewList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DGV1ViewName, Me.DGV1ViewType, Me.DGV1RVTFilePath})
        Me.DataGridInsertViewList.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.DataGridInsertViewList.Location = New System.Drawing.Point(181, 92)
        Me.DataGridInsertViewList.Name = "DataGridInsertViewList"
        Me.DataGridInsertViewList.RowHeadersWidth = 25
        Me.DataGridInsertViewList.Size = New System.Drawing.Size(219, 376)
        Me.DataGridInsertViewList.TabIndex = 6
        Me.DataGridInsertViewList.ReadOnly = True
        Me.DataGridInsertViewList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'DGV1ViewName
        '
        Me.DGV1ViewName.HeaderText = "View Name"
        Me.DGV1ViewName.Name = "DGV1ViewName"
        Me.DGV1ViewName.ReadOnly = True
        Me.DGV1ViewName.Width = 81
        '
        'DGV1ViewType
        '
        Me.DGV1ViewType.HeaderText = "View Type"
        Me.DGV1ViewType.Name = "DGV1ViewType"
        Me.DGV1ViewType.ReadOnly = True
        Me.DGV1ViewType.Width = 78
        '
        'DGV1RVTFilePath
        '
        Me.DGV1RVTFilePath.HeaderText = "Model Path"
        Me.DGV1RVTFilePath.Name = "DGV1RVTFilePath"
        Me.DGV1RVTFilePath.ReadOnly = True
        Me.DGV1RVTFilePath.Width = 79
        '
        'ClearSelectedSPListBox
        '
        Me.ClearSelectedSPListBox.Location = New System.Drawing.Point(406, 269)
        Me.ClearSelectedSPListBox.Name = "ClearSelectedSPListBox"
        Me.ClearSelectedSPListBox.Size = New System.Drawing.Size(63, 23)
        Me.ClearSelectedSPListBox.TabIndex = 11
        Me.ClearSelectedSPListBox.Text = "Clear"
        Me.ClearSelectedSPListBox.UseVisualStyleBackColor = True
        '
        'InsertViewsSearchBox
        '
        Me.InsertViewsSearchBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.InsertViewsSearchBox.Location = New System.Drawing.Point(228, 474)
        Me.InsertViewsSearchBox.Name = "InsertViewsSearchBox"
        Me.InsertViewsSearchBox.Size = New System.Drawing.Size(172, 20)
        Me.InsertViewsSearchBox.TabIndex = 8
        '
        'AddToListButton
        '
        Me.AddToListButton.Location = New System.Drawing.Point(406, 211)
        Me.AddToListButton.Name = "AddToListButton"
        Me.AddToListButton.Size = New System.Drawing.Size(63, 23)
        Me.AddToListButton.TabIndex = 9
        Me.AddToListButton.Text = "Add >"
        Me.AddToListButton.UseVisualStyleBackColor = True
        '
        'Label18
        '
        Me.Label18.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(181, 477)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(44, 13)
        Me.Label18.TabIndex = 12
        Me.Label18.Text = "Search:"
        '
        'CheckBoxConvertPathAndVersion
        '
        Me.CheckBoxConvertPathAndVersion.AutoSize = True
        Me.CheckBoxConvertPathAndVersion.Location = New System.Drawing.Point(740, 12)
        Me.CheckBoxConvertPathAndVersion.Name = "CheckBoxConvertPathAndVersion"
        Me.CheckBoxConvertPathAndVersion.Size = New System.Drawing.Size(186, 17)
        Me.CheckBoxConvertPathAndVersion.TabIndex = 3
        Me.CheckBoxConvertPathAndVersion.Text = "Convert Model Paths and Versions"
        Me.CheckBoxConvertPathAndVersion.UseVisualStyleBackColor = True
        Me.CheckBoxConvertPathAndVersion.Visible = False
        '
        'PresetsFileBrowseButton
        '
        Me.PresetsFileBrowseButton.Location = New System.Drawing.Point(654, 8)
        Me.PresetsFileBrowseButton.Name = "PresetsFileBrowseButton"
        Me.PresetsFileBrowseButton.Size = New System.Drawing.Size(75, 23)
        Me.PresetsFileBrowseButton.TabIndex = 2
        Me.PresetsFileBrowseButton.Text = "Browse"
        Me.PresetsFileBrowseButton.UseVisualStyleBackColor = True
        '
        'CurrentPresetsFileBox
        '
        Me.CurrentPresetsFileBox.DropDownWidth = 700
        Me.CurrentPresetsFileBox.FormattingEnabled = True
        Me.CurrentPresetsFileBox.Location = New System.Drawing.Point(88, 9)
        Me.CurrentPresetsFileBox.Name = "CurrentPresetsFileBox"
        Me.CurrentPresetsFileBox.Size = New System.Drawing.Size(560, 21)
        Me.CurrentPresetsFileBox.TabIndex = 1
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(9, 13)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(67, 13)
        Me.Label22.TabIndex = 0
        Me.Label22.Text = "Presets File:"
        '
        'TabPage8
        '
        Me.TabPage8.Controls.Add(Me.GroupBox9)
        Me.TabPage8.Location = New System.Drawing.Point(204, 4)
        Me.TabPage8.Name = "TabPage8"
        Me.TabPage8.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage8.Size = New System.Drawing.Size(1151, 573)
        Me.TabPage8.TabIndex = 7
        Me.TabPage8.Text = "WORKSETS"
        Me.TabPage8.UseVisualStyleBackColor = True
        '
        'GroupBox9
        '
        Me.GroupBox9.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox9.Controls.Add(Me.GroupBox10)
        Me.GroupBox9.Controls.Add(Me.WorksetsEditInExcelButton)
        Me.GroupBox9.Controls.Add(Me.WorksetsReloadFromExcelButton)
        Me.GroupBox9.Controls.Add(Me.WorksetsApplyChangesButton)
        Me.GroupBox9.Controls.Add(Me.WorksetsDiscardButton)
        Me.GroupBox9.Controls.Add(Me.WorksetsDataGridView)
        Me.GroupBox9.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(1125, 545)
        Me.GroupBox9.TabIndex = 0
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "Worksets in Current Model"
        '
        'GroupBox10
        '
        Me.GroupBox10.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox10.Controls.Add(Me.WorksetsAppendLinkButton)
        Me.GroupBox10.Controls.Add(Me.WorksetsLinkDataGridView)
        Me.GroupBox10.Location = New System.Drawing.Point(650, 19)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(460, 512)
        Me.GroupBox10.TabIndex = 5
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "Worksets in Linked Model (Selected in Setup Tab)"
        '
        'WorksetsAppendLinkButton
        '
        Me.WorksetsAppendLinkButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.WorksetsAppendLinkButton.Location = New System.Drawing.Point(15, 480)
        Me.WorksetsAppendLinkButton.Name = "WorksetsAppendLinkButton"
        Me.WorksetsAppendLinkButton.Size = New System.Drawing.Size(220, 23)
        Me.WorksetsAppendLinkButton.TabIndex = 1
        Me.WorksetsAppendLinkButton.Text = "<- Append Selected to Current Model"
        Me.WorksetsAppendLinkButton.UseVisualStyleBackColor = True
        '
        'WorksetsLinkDataGridView
        '
        Me.WorksetsLinkDataGridView.AllowUserToAddRows = False
        Me.WorksetsLinkDataGridView.AllowUserToDeleteRows = False
        DataGridViewCellStyle86.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.WorksetsLinkDataGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle86
        Me.WorksetsLinkDataGridView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WorksetsLinkDataGridView.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.WorksetsLinkDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.WorksetsLinkDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn23})
        Me.WorksetsLinkDataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.WorksetsLinkDataGridView.Location = New System.Drawing.Point(15, 19)
        Me.WorksetsLinkDataGridView.Name = "WorksetsLinkDataGridView"
        Me.WorksetsLinkDataGridView.RowHeadersWidth = 25
        Me.WorksetsLinkDataGridView.Size = New System.Drawing.Size(430, 452)
        Me.WorksetsLinkDataGridView.TabIndex = 0
        Me.WorksetsLinkDataGridView.ReadOnly = True
        '
        'DataGridViewTextBoxColumn23
        '
        Me.DataGridViewTextBoxColumn23.HeaderText = "Workset Name"
        Me.DataGridViewTextBoxColumn23.Name = "DataGridViewTextBoxColumn23"
        Me.DataGridViewTextBoxColumn23.ReadOnly = True
        Me.DataGridViewTextBoxColumn23.Width = 98
        '
        'WorksetsEditInExcelButton
        '
        Me.WorksetsEditInExcelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.WorksetsEditInExcelButton.Location = New System.Drawing.Point(137, 508)
        Me.WorksetsEditInExcelButton.Name = "WorksetsEditInExcelButton"
        Me.WorksetsEditInExcelButton.Size = New System.Drawing.Size(94, 23)
        Me.WorksetsEditInExcelButton.TabIndex = 2
        Me.WorksetsEditInExcelButton.Text = "Edit in Excel"
        Me.WorksetsEditInExcelButton.UseVisualStyleBackColor = True
        '
        'WorksetsReloadFromExcelButton
        '
        Me.WorksetsReloadFromExcelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.WorksetsReloadFromExcelButton.Location = New System.Drawing.Point(15, 508)
        Me.WorksetsReloadFromExcelButton.Name = "WorksetsReloadFromExcelButton"
        Me.WorksetsReloadFromExcelButton.Size = New System.Drawing.Size(116, 23)
        Me.WorksetsReloadFromExcelButton.TabIndex = 1
        Me.WorksetsReloadFromExcelButton.Text = "Reload from Excel"
        Me.WorksetsReloadFromExcelButton.UseVisualStyleBackColor = True
        '
        'WorksetsApplyChangesButton
        '
        Me.WorksetsApplyChangesButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.WorksetsApplyChangesButton.Location = New System.Drawing.Point(384, 508)
        Me.WorksetsApplyChangesButton.Name = "WorksetsApplyChangesButton"
        Me.WorksetsApplyChangesButton.Size = New System.Drawing.Size(119, 23)
        Me.WorksetsApplyChangesButton.TabIndex = 4
        Me.WorksetsApplyChangesButton.Text = "Apply Changes"
        Me.WorksetsApplyChangesButton.UseVisualStyleBackColor = True
        '
        'WorksetsDiscardButton
        '
        Me.WorksetsDiscardButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.WorksetsDiscardButton.Location = New System.Drawing.Point(260, 508)
        Me.WorksetsDiscardButton.Name = "WorksetsDiscardButton"
        Me.WorksetsDiscardButton.Size = New System.Drawing.Size(118, 23)
        Me.WorksetsDiscardButton.TabIndex = 3
        Me.WorksetsDiscardButton.Text = "Discard Changes"
        Me.WorksetsDiscardButton.UseVisualStyleBackColor = True
        '
        'WorksetsDataGridView
        '
        DataGridViewCellStyle87.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.WorksetsDataGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle87
        Me.WorksetsDataGridView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WorksetsDataGridView.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.WorksetsDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.WorksetsDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn16, Me.DataGridViewTextBoxColumn22})
        Me.WorksetsDataGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.WorksetsDataGridView.Location = New System.Drawing.Point(15, 19)
        Me.WorksetsDataGridView.Name = "WorksetsDataGridView"
        Me.WorksetsDataGridView.RowHeadersWidth = 25
        Me.WorksetsDataGridView.Size = New System.Drawing.Size(620, 483)
        Me.WorksetsDataGridView.TabIndex = 0
        Me.WorksetsDataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        '
        'DataGridViewTextBoxColumn16
        '
        Me.DataGridViewTextBoxColumn16.HeaderText = "Workset Id"
        Me.DataGridViewTextBoxColumn16.Name = "DataGridViewTextBoxColumn16"
        Me.DataGridViewTextBoxColumn16.ReadOnly = True
        Me.DataGridViewTextBoxColumn16.Width = 80
        '
        'DataGridViewTextBoxColumn22
        '
        Me.DataGridViewTextBoxColumn22.HeaderText = "Workset Name"
        Me.DataGridViewTextBoxColumn22.Name = "DataGridViewTextBoxColumn22"
        Me.DataGridViewTextBoxColumn22.Width = 98
        '
        'WatchVideoButton
        '
        Me.WatchVideoButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WatchVideoButton.FlatAppearance.BorderSize = 3
        Me.WatchVideoButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.WatchVideoButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WatchVideoButton.ForeColor = System.Drawing.Color.Blue
        Me.WatchVideoButton.Location = New System.Drawing.Point(1093, 5)
        Me.WatchVideoButton.Name = "WatchVideoButton"
        Me.WatchVideoButton.Size = New System.Drawing.Size(162, 27)
        Me.WatchVideoButton.TabIndex = 2
        Me.WatchVideoButton.Text = "WATCH DEMO VIDEO"
        Me.WatchVideoButton.UseVisualStyleBackColor = True
        '
        'LanguageOptionsButton
        '
        Me.LanguageOptionsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LanguageOptionsButton.BackgroundImage = My.Resources.Resources.FlagsSmall
        Me.LanguageOptionsButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.LanguageOptionsButton.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LanguageOptionsButton.ForeColor = System.Drawing.Color.Black
        Me.LanguageOptionsButton.Location = New System.Drawing.Point(1261, 5)
        Me.LanguageOptionsButton.Name = "LanguageOptionsButton"
        Me.LanguageOptionsButton.Size = New System.Drawing.Size(110, 27)
        Me.LanguageOptionsButton.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.LanguageOptionsButton, "Language Options")
        Me.LanguageOptionsButton.UseVisualStyleBackColor = True
        '
        'ProgressBottomLabel
        '
        Me.ProgressBottomLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ProgressBottomLabel.AutoSize = True
        Me.ProgressBottomLabel.Location = New System.Drawing.Point(12, 628)
        Me.ProgressBottomLabel.Name = "ProgressBottomLabel"
        Me.ProgressBottomLabel.Size = New System.Drawing.Size(42, 13)
        Me.ProgressBottomLabel.TabIndex = 4
        Me.ProgressBottomLabel.Text = "Idle..."
        Me.ProgressBottomLabel.Visible = False
        '
        'ProgressBarBottom
        '
        Me.ProgressBarBottom.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ProgressBarBottom.Location = New System.Drawing.Point(150, 625)
        Me.ProgressBarBottom.Name = "ProgressBarBottom"
        Me.ProgressBarBottom.Size = New System.Drawing.Size(526, 18)
        Me.ProgressBarBottom.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBarBottom.TabIndex = 5
        Me.ProgressBarBottom.Visible = False
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(12, 9)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(120, 20)
        Me.Label10.TabIndex = 6
        Me.Label10.Text = "PROJECT SETUP"
        '
        'SearchTimer1
        '
        Me.SearchTimer1.Interval = 500
        '
        'ProgressCancelButton
        '
        Me.ProgressCancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ProgressCancelButton.Location = New System.Drawing.Point(682, 622)
        Me.ProgressCancelButton.Name = "ProgressCancelButton"
        Me.ProgressCancelButton.Size = New System.Drawing.Size(75, 23)
        Me.ProgressCancelButton.TabIndex = 7
        Me.ProgressCancelButton.Text = "Cancel"
        Me.ProgressCancelButton.UseVisualStyleBackColor = True
        Me.ProgressCancelButton.Visible = False
        '
        'SheetsSearchTimer
        '
        Me.SheetsSearchTimer.Interval = 500
        '
        'InsertViewsSearchTimer
        '
        Me.InsertViewsSearchTimer.Interval = 500
        '
        'ViewUserGuideButton
        '
        Me.ViewUserGuideButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ViewUserGuideButton.BackColor = System.Drawing.Color.White
        Me.ViewUserGuideButton.FlatAppearance.BorderSize = 3
        Me.ViewUserGuideButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ViewUserGuideButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ViewUserGuideButton.ForeColor = System.Drawing.Color.Blue
        Me.ViewUserGuideButton.Location = New System.Drawing.Point(941, 5)
        Me.ViewUserGuideButton.Name = "ViewUserGuideButton"
        Me.ViewUserGuideButton.Size = New System.Drawing.Size(146, 27)
        Me.ViewUserGuideButton.TabIndex = 1
        Me.ViewUserGuideButton.Text = "VIEW USER GUIDE"
        Me.ViewUserGuideButton.UseVisualStyleBackColor = False
        '
        'DependentSearchTimer
        '
        Me.DependentSearchTimer.Interval = 500
        '
        'ProjectSetup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1383, 653)
        Me.Controls.Add(Me.ViewUserGuideButton)
        Me.Controls.Add(Me.ProgressCancelButton)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.ProgressBarBottom)
        Me.Controls.Add(Me.ProgressBottomLabel)
        Me.Controls.Add(Me.LanguageOptionsButton)
        Me.Controls.Add(Me.WatchVideoButton)
        Me.Controls.Add(Me.TabControl1)
        Me.MinimumSize = New System.Drawing.Size(1000, 500)
        Me.Name = "ProjectSetup"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Project Setup"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.UnplacedRoomsDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.ScopeBoxDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.GroupBox14.ResumeLayout(False)
        Me.GroupBox14.PerformLayout()
        Me.LevelMapperGroupBox.ResumeLayout(False)
        Me.LevelMapperGroupBox.PerformLayout()
        CType(Me.LevelDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LinkedSheetsGroupBox.ResumeLayout(False)
        Me.LinkedSheetsGroupBox.PerformLayout()
        CType(Me.LinkedModelSheetsDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        CType(Me.SheetsToCreateDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SheetsPerProjectGroupBox.ResumeLayout(False)
        Me.SheetsPerProjectGroupBox.PerformLayout()
        CType(Me.SheetsPerLevelDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SheetsPerProjectDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.Panel9.ResumeLayout(False)
        Me.Panel9.PerformLayout()
        Me.GroupBoxLinkedViews.ResumeLayout(False)
        Me.GroupBoxLinkedViews.PerformLayout()
        CType(Me.LinkedViewPlansForCreateTabDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBoxViewsToCreate.ResumeLayout(False)
        Me.GroupBoxViewsToCreate.PerformLayout()
        CType(Me.ViewsToCreateDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel8.ResumeLayout(False)
        Me.GroupBox16.ResumeLayout(False)
        Me.GroupBox16.PerformLayout()
        CType(Me.ViewsPerLevelDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ViewsPerProjectDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.LinkedDependentsGroupBox.ResumeLayout(False)
        Me.LinkedDependentsGroupBox.PerformLayout()
        CType(Me.LinkedDependentViewsForReferenceDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        CType(Me.SelectParentViewsDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        CType(Me.DependentNamesDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage5.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox12.PerformLayout()
        CType(Me.LinkedViewportsDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox17.ResumeLayout(False)
        Me.GroupBox17.PerformLayout()
        Me.GroupBox18.ResumeLayout(False)
        Me.GroupBox18.PerformLayout()
        CType(Me.ManageViewsDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage6.ResumeLayout(False)
        Me.TabPage6.PerformLayout()
        Me.GroupBox19.ResumeLayout(False)
        Me.GroupBox19.PerformLayout()
        Me.GroupBox20.ResumeLayout(False)
        Me.GroupBox20.PerformLayout()
        Me.GroupBox21.ResumeLayout(False)
        Me.GroupBox21.PerformLayout()
        CType(Me.ManageSheetsDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage7.ResumeLayout(False)
        Me.TabPage7.PerformLayout()
        Me.Panel6.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        CType(Me.DataGridViewInsertViewsSelected, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        CType(Me.DataGridInsertViewList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage8.ResumeLayout(False)
        Me.TabPage8.PerformLayout()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        CType(Me.WorksetsLinkDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.WorksetsDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

End Class
