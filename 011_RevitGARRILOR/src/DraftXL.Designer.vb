Partial Class DraftXL
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DraftXL))
        Me.ProcessFileButton = New System.Windows.Forms.Button()
        Me.ExcelFileNameTextBox = New System.Windows.Forms.TextBox()
        Me.SelectFileButton = New System.Windows.Forms.Button()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.SaveAsRevitViewCheckBox = New System.Windows.Forms.CheckBox()
        Me.RevitViewNameTextBox = New System.Windows.Forms.TextBox()
        Me.ProgressLabel = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ShowNonVisRangesCheckBox = New System.Windows.Forms.CheckBox()
        Me.LabelSearch = New System.Windows.Forms.Label()
        Me.TextBoxSearch = New System.Windows.Forms.TextBox()
        Me.SpecifyRangeRadioButton = New System.Windows.Forms.RadioButton()
        Me.BottomRightCellTextbox = New System.Windows.Forms.TextBox()
        Me.TopLeftCellTextBox = New System.Windows.Forms.TextBox()
        Me.Listbox1Label = New System.Windows.Forms.Label()
        Me.BottomRightLabel = New System.Windows.Forms.Label()
        Me.TopLeftLabel = New System.Windows.Forms.Label()
        Me.LineAsButton = New System.Windows.Forms.Button()
        Me.NamedRangeRadioButton = New System.Windows.Forms.RadioButton()
        Me.SaveAsDXFCheckbox = New System.Windows.Forms.CheckBox()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.Status = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Source = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Range = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RevitView = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CADFile = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DateUpdated = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FontBaseSize = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FontNumerator = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FontDenominator = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FontUnits = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CellWidthScale = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CellHeightScale = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TextboxWidthScale = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ViewFactorScale = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LineStyleThin = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LineStyleMedium = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LineStyleThick = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.UseShading = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.UseColors = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SelectAllButton = New System.Windows.Forms.Button()
        Me.SelectNoneButton = New System.Windows.Forms.Button()
        Me.UpdateSelectedButton = New System.Windows.Forms.Button()
        Me.RemoveSelectedButton = New System.Windows.Forms.Button()
        Me.HistoryLabel = New System.Windows.Forms.Label()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.DXFFilePathTextBox = New System.Windows.Forms.TextBox()
        Me.BrowseDXFButton = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.OpenFilesReadOnlyCheckBox = New System.Windows.Forms.CheckBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.MediumLineStyleComboBox = New System.Windows.Forms.ComboBox()
        Me.CheckBoxUseMultipleThreads = New System.Windows.Forms.CheckBox()
        Me.UseExcelColorsCheckBox = New System.Windows.Forms.CheckBox()
        Me.UseExcelShadingCheckBox = New System.Windows.Forms.CheckBox()
        Me.ResetDefaultsButton = New System.Windows.Forms.Button()
        Me.SaveSettingsButton = New System.Windows.Forms.Button()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.ThickLineStyleComboBox = New System.Windows.Forms.ComboBox()
        Me.ThinLineStyleComboBox = New System.Windows.Forms.ComboBox()
        Me.ViewScaleFactorTextBox = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.ExcelFontSizeTextBox = New System.Windows.Forms.TextBox()
        Me.TextBoxWidthTextBox = New System.Windows.Forms.TextBox()
        Me.CellHeightTextBox = New System.Windows.Forms.TextBox()
        Me.CellWidthScaleTextBox = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.FontDenominatorTextBox = New System.Windows.Forms.TextBox()
        Me.FontSizeNumeratorBox = New System.Windows.Forms.TextBox()
        Me.InchesVsMmComboBox = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ResetPathLinkLabel = New System.Windows.Forms.LinkLabel()
        Me.ChangePathLinkLabel = New System.Windows.Forms.LinkLabel()
        Me.ProjectPathLabel = New System.Windows.Forms.Label()
        Me.OpenFileButton = New System.Windows.Forms.Button()
        Me.LanguageOptionsButton = New System.Windows.Forms.Button()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.SearchTimer1 = New System.Windows.Forms.Timer(Me.components)
        Me.ApplyChangesButton = New System.Windows.Forms.Button()
        Me.DiscardButton = New System.Windows.Forms.Button()
        Me.WatchVideoButton = New System.Windows.Forms.Button()
        Me.CheckBoxOpenReadOnly = New System.Windows.Forms.CheckBox()
        Me.GroupBox1.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.SuspendLayout()
        'ProcessFileButton
        Me.ProcessFileButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ProcessFileButton.Location = New System.Drawing.Point(21, 431)
        Me.ProcessFileButton.Name = "ProcessFileButton"
        Me.ProcessFileButton.Size = New System.Drawing.Size(403, 23)
        Me.ProcessFileButton.TabIndex = 0
        Me.ProcessFileButton.Text = "Process File"
        Me.ProcessFileButton.UseVisualStyleBackColor = True
        'ExcelFileNameTextBox
        Me.ExcelFileNameTextBox.Location = New System.Drawing.Point(158, 8)
        Me.ExcelFileNameTextBox.Name = "ExcelFileNameTextBox"
        Me.ExcelFileNameTextBox.Size = New System.Drawing.Size(285, 20)
        Me.ExcelFileNameTextBox.TabIndex = 1
        'SelectFileButton
        Me.SelectFileButton.Location = New System.Drawing.Point(6, 6)
        Me.SelectFileButton.Name = "SelectFileButton"
        Me.SelectFileButton.Size = New System.Drawing.Size(146, 23)
        Me.SelectFileButton.TabIndex = 2
        Me.SelectFileButton.Text = "Select Excel File"
        Me.SelectFileButton.UseVisualStyleBackColor = True
        'ListBox1
        Me.ListBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.HorizontalScrollbar = True
        Me.ListBox1.Location = New System.Drawing.Point(164, 36)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.ListBox1.Size = New System.Drawing.Size(270, 277)
        Me.ListBox1.Sorted = True
        Me.ListBox1.TabIndex = 3
        'ProgressBar1
        Me.ProgressBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar1.Location = New System.Drawing.Point(13, 522)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(1027, 10)
        Me.ProgressBar1.TabIndex = 4
        'SaveAsRevitViewCheckBox
        Me.SaveAsRevitViewCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.SaveAsRevitViewCheckBox.AutoSize = True
        Me.SaveAsRevitViewCheckBox.Checked = True
        Me.SaveAsRevitViewCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.SaveAsRevitViewCheckBox.Location = New System.Drawing.Point(21, 394)
        Me.SaveAsRevitViewCheckBox.Name = "SaveAsRevitViewCheckBox"
        Me.SaveAsRevitViewCheckBox.Size = New System.Drawing.Size(120, 17)
        Me.SaveAsRevitViewCheckBox.TabIndex = 5
        Me.SaveAsRevitViewCheckBox.Text = "Save As Revit View"
        Me.SaveAsRevitViewCheckBox.UseVisualStyleBackColor = True
        Me.SaveAsRevitViewCheckBox.Visible = False
        'RevitViewNameTextBox
        Me.RevitViewNameTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.RevitViewNameTextBox.Location = New System.Drawing.Point(158, 392)
        Me.RevitViewNameTextBox.Name = "RevitViewNameTextBox"
        Me.RevitViewNameTextBox.Size = New System.Drawing.Size(285, 20)
        Me.RevitViewNameTextBox.TabIndex = 7
        'ProgressLabel
        Me.ProgressLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ProgressLabel.AutoSize = True
        Me.ProgressLabel.Location = New System.Drawing.Point(12, 506)
        Me.ProgressLabel.Name = "ProgressLabel"
        Me.ProgressLabel.Size = New System.Drawing.Size(60, 13)
        Me.ProgressLabel.TabIndex = 8
        Me.ProgressLabel.Text = "Status: Idle"
        'GroupBox1
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.ShowNonVisRangesCheckBox)
        Me.GroupBox1.Controls.Add(Me.LabelSearch)
        Me.GroupBox1.Controls.Add(Me.TextBoxSearch)
        Me.GroupBox1.Controls.Add(Me.SpecifyRangeRadioButton)
        Me.GroupBox1.Controls.Add(Me.BottomRightCellTextbox)
        Me.GroupBox1.Controls.Add(Me.TopLeftCellTextBox)
        Me.GroupBox1.Controls.Add(Me.ListBox1)
        Me.GroupBox1.Controls.Add(Me.Listbox1Label)
        Me.GroupBox1.Controls.Add(Me.BottomRightLabel)
        Me.GroupBox1.Controls.Add(Me.TopLeftLabel)
        Me.GroupBox1.Controls.Add(Me.LineAsButton)
        Me.GroupBox1.Controls.Add(Me.NamedRangeRadioButton)
        Me.GroupBox1.Enabled = False
        Me.GroupBox1.Location = New System.Drawing.Point(3, 34)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(440, 349)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Source Range"
        'ShowNonVisRangesCheckBox
        Me.ShowNonVisRangesCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ShowNonVisRangesCheckBox.AutoSize = True
        Me.ShowNonVisRangesCheckBox.Location = New System.Drawing.Point(164, 319)
        Me.ShowNonVisRangesCheckBox.Name = "ShowNonVisRangesCheckBox"
        Me.ShowNonVisRangesCheckBox.Size = New System.Drawing.Size(176, 17)
        Me.ShowNonVisRangesCheckBox.TabIndex = 26
        Me.ShowNonVisRangesCheckBox.Text = "Show non-visible named ranges"
        Me.ShowNonVisRangesCheckBox.UseVisualStyleBackColor = True
        'LabelSearch
        Me.LabelSearch.AutoSize = True
        Me.LabelSearch.Location = New System.Drawing.Point(325, 13)
        Me.LabelSearch.Name = "LabelSearch"
        Me.LabelSearch.Size = New System.Drawing.Size(44, 13)
        Me.LabelSearch.TabIndex = 24
        Me.LabelSearch.Text = "Search:"
        'TextBoxSearch
        Me.TextBoxSearch.Location = New System.Drawing.Point(375, 10)
        Me.TextBoxSearch.Name = "TextBoxSearch"
        Me.TextBoxSearch.Size = New System.Drawing.Size(59, 20)
        Me.TextBoxSearch.TabIndex = 23
        'SpecifyRangeRadioButton
        Me.SpecifyRangeRadioButton.AutoSize = True
        Me.SpecifyRangeRadioButton.Location = New System.Drawing.Point(6, 42)
        Me.SpecifyRangeRadioButton.Name = "SpecifyRangeRadioButton"
        Me.SpecifyRangeRadioButton.Size = New System.Drawing.Size(95, 17)
        Me.SpecifyRangeRadioButton.TabIndex = 14
        Me.SpecifyRangeRadioButton.Text = "Specify Range"
        Me.SpecifyRangeRadioButton.UseVisualStyleBackColor = True
        'BottomRightCellTextbox
        Me.BottomRightCellTextbox.Location = New System.Drawing.Point(315, 109)
        Me.BottomRightCellTextbox.Name = "BottomRightCellTextbox"
        Me.BottomRightCellTextbox.Size = New System.Drawing.Size(43, 20)
        Me.BottomRightCellTextbox.TabIndex = 12
        Me.BottomRightCellTextbox.Text = "F22"
        Me.BottomRightCellTextbox.Visible = False
        'TopLeftCellTextBox
        Me.TopLeftCellTextBox.Location = New System.Drawing.Point(315, 58)
        Me.TopLeftCellTextBox.Name = "TopLeftCellTextBox"
        Me.TopLeftCellTextBox.Size = New System.Drawing.Size(43, 20)
        Me.TopLeftCellTextBox.TabIndex = 5
        Me.TopLeftCellTextBox.Text = "B2"
        Me.TopLeftCellTextBox.Visible = False
        'Listbox1Label
        Me.Listbox1Label.AutoSize = True
        Me.Listbox1Label.Location = New System.Drawing.Point(161, 19)
        Me.Listbox1Label.Name = "Listbox1Label"
        Me.Listbox1Label.Size = New System.Drawing.Size(148, 13)
        Me.Listbox1Label.TabIndex = 4
        Me.Listbox1Label.Text = "Named Ranges (Multi-Select):"
        'BottomRightLabel
        Me.BottomRightLabel.AutoSize = True
        Me.BottomRightLabel.Location = New System.Drawing.Point(301, 93)
        Me.BottomRightLabel.Name = "BottomRightLabel"
        Me.BottomRightLabel.Size = New System.Drawing.Size(91, 13)
        Me.BottomRightLabel.TabIndex = 11
        Me.BottomRightLabel.Text = "Bottom Right Cell:"
        Me.BottomRightLabel.Visible = False
        'TopLeftLabel
        Me.TopLeftLabel.AutoSize = True
        Me.TopLeftLabel.Location = New System.Drawing.Point(301, 40)
        Me.TopLeftLabel.Name = "TopLeftLabel"
        Me.TopLeftLabel.Size = New System.Drawing.Size(70, 13)
        Me.TopLeftLabel.TabIndex = 10
        Me.TopLeftLabel.Text = "Top Left Cell:"
        Me.TopLeftLabel.Visible = False
        'LineAsButton
        Me.LineAsButton.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LineAsButton.Enabled = False
        Me.LineAsButton.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.LineAsButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.LineAsButton.Location = New System.Drawing.Point(147, 6)
        Me.LineAsButton.Name = "LineAsButton"
        Me.LineAsButton.Size = New System.Drawing.Size(293, 343)
        Me.LineAsButton.TabIndex = 9
        Me.LineAsButton.UseVisualStyleBackColor = True
        'NamedRangeRadioButton
        Me.NamedRangeRadioButton.AutoSize = True
        Me.NamedRangeRadioButton.Checked = True
        Me.NamedRangeRadioButton.Location = New System.Drawing.Point(6, 19)
        Me.NamedRangeRadioButton.Name = "NamedRangeRadioButton"
        Me.NamedRangeRadioButton.Size = New System.Drawing.Size(105, 17)
        Me.NamedRangeRadioButton.TabIndex = 13
        Me.NamedRangeRadioButton.TabStop = True
        Me.NamedRangeRadioButton.Text = "Named Range(s)"
        Me.NamedRangeRadioButton.UseVisualStyleBackColor = True
        'SaveAsDXFCheckbox
        Me.SaveAsDXFCheckbox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.SaveAsDXFCheckbox.AutoSize = True
        Me.SaveAsDXFCheckbox.Location = New System.Drawing.Point(94, 516)
        Me.SaveAsDXFCheckbox.Name = "SaveAsDXFCheckbox"
        Me.SaveAsDXFCheckbox.Size = New System.Drawing.Size(136, 17)
        Me.SaveAsDXFCheckbox.TabIndex = 10
        Me.SaveAsDXFCheckbox.Text = "Save As CAD File (.dxf)"
        Me.SaveAsDXFCheckbox.UseVisualStyleBackColor = True
        Me.SaveAsDXFCheckbox.Visible = False
        'DataGridView1
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Status, Me.Source, Me.Range, Me.RevitView, Me.CADFile, Me.DateUpdated, Me.FontBaseSize, Me.FontNumerator, Me.FontDenominator, Me.FontUnits, Me.CellWidthScale, Me.CellHeightScale, Me.TextboxWidthScale, Me.ViewFactorScale, Me.LineStyleThin, Me.LineStyleMedium, Me.LineStyleThick, Me.UseShading, Me.UseColors})
        Me.DataGridView1.Location = New System.Drawing.Point(478, 29)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.Size = New System.Drawing.Size(636, 445)
        Me.DataGridView1.TabIndex = 11
        'Status
        Me.Status.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.Status.HeaderText = "Status"
        Me.Status.Name = "Status"
        Me.Status.ReadOnly = True
        Me.Status.Width = 62
        'Source
        Me.Source.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.Source.HeaderText = "Source"
        Me.Source.Name = "Source"
        Me.Source.Width = 66
        'Range
        Me.Range.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.Range.HeaderText = "Range"
        Me.Range.Name = "Range"
        Me.Range.Width = 64
        'RevitView
        Me.RevitView.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.RevitView.HeaderText = "Revit View"
        Me.RevitView.Name = "RevitView"
        Me.RevitView.Width = 77
        'CADFile
        Me.CADFile.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.CADFile.HeaderText = "CAD File"
        Me.CADFile.Name = "CADFile"
        Me.CADFile.ReadOnly = True
        Me.CADFile.Visible = False
        'DateUpdated
        Me.DateUpdated.HeaderText = "Date Updated"
        Me.DateUpdated.Name = "DateUpdated"
        Me.DateUpdated.Visible = False
        'FontBaseSize
        Me.FontBaseSize.HeaderText = "Font Base Size"
        Me.FontBaseSize.Name = "FontBaseSize"
        'FontNumerator
        Me.FontNumerator.HeaderText = "Font Numerator"
        Me.FontNumerator.Name = "FontNumerator"
        'FontDenominator
        Me.FontDenominator.HeaderText = "Font Denominator"
        Me.FontDenominator.Name = "FontDenominator"
        'FontUnits
        Me.FontUnits.HeaderText = "Font Units"
        Me.FontUnits.Name = "FontUnits"
        'CellWidthScale
        Me.CellWidthScale.HeaderText = "Cell Width Scale"
        Me.CellWidthScale.Name = "CellWidthScale"
        'CellHeightScale
        Me.CellHeightScale.HeaderText = "Cell Height Scale"
        Me.CellHeightScale.Name = "CellHeightScale"
        'TextboxWidthScale
        Me.TextboxWidthScale.HeaderText = "Textbox Width Scale"
        Me.TextboxWidthScale.Name = "TextboxWidthScale"
        'ViewFactorScale
        Me.ViewFactorScale.HeaderText = "View Factor Scale"
        Me.ViewFactorScale.Name = "ViewFactorScale"
        'LineStyleThin
        Me.LineStyleThin.HeaderText = "Line Style Thin"
        Me.LineStyleThin.Name = "LineStyleThin"
        'LineStyleMedium
        Me.LineStyleMedium.HeaderText = "Line Style Medium"
        Me.LineStyleMedium.Name = "LineStyleMedium"
        'LineStyleThick
        Me.LineStyleThick.HeaderText = "Line Style Thick"
        Me.LineStyleThick.Name = "LineStyleThick"
        'UseShading
        Me.UseShading.HeaderText = "Use Shading"
        Me.UseShading.Name = "UseShading"
        'UseColors
        Me.UseColors.HeaderText = "Use Colors"
        Me.UseColors.Name = "UseColors"
        'SelectAllButton
        Me.SelectAllButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SelectAllButton.Location = New System.Drawing.Point(680, 3)
        Me.SelectAllButton.Name = "SelectAllButton"
        Me.SelectAllButton.Size = New System.Drawing.Size(51, 23)
        Me.SelectAllButton.TabIndex = 12
        Me.SelectAllButton.Text = "All"
        Me.SelectAllButton.UseVisualStyleBackColor = True
        'SelectNoneButton
        Me.SelectNoneButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SelectNoneButton.Location = New System.Drawing.Point(737, 3)
        Me.SelectNoneButton.Name = "SelectNoneButton"
        Me.SelectNoneButton.Size = New System.Drawing.Size(51, 23)
        Me.SelectNoneButton.TabIndex = 13
        Me.SelectNoneButton.Text = "None"
        Me.SelectNoneButton.UseVisualStyleBackColor = True
        'UpdateSelectedButton
        Me.UpdateSelectedButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UpdateSelectedButton.Location = New System.Drawing.Point(990, 480)
        Me.UpdateSelectedButton.Name = "UpdateSelectedButton"
        Me.UpdateSelectedButton.Size = New System.Drawing.Size(124, 23)
        Me.UpdateSelectedButton.TabIndex = 15
        Me.UpdateSelectedButton.Text = "Update Selected"
        Me.UpdateSelectedButton.UseVisualStyleBackColor = True
        'RemoveSelectedButton
        Me.RemoveSelectedButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RemoveSelectedButton.Location = New System.Drawing.Point(902, 480)
        Me.RemoveSelectedButton.Name = "RemoveSelectedButton"
        Me.RemoveSelectedButton.Size = New System.Drawing.Size(82, 23)
        Me.RemoveSelectedButton.TabIndex = 14
        Me.RemoveSelectedButton.Text = "Remove"
        Me.RemoveSelectedButton.UseVisualStyleBackColor = True
        'HistoryLabel
        Me.HistoryLabel.AutoSize = True
        Me.HistoryLabel.Location = New System.Drawing.Point(475, 13)
        Me.HistoryLabel.Name = "HistoryLabel"
        Me.HistoryLabel.Size = New System.Drawing.Size(174, 13)
        Me.HistoryLabel.TabIndex = 16
        Me.HistoryLabel.Text = "History of Converted Files in Project"
        'CancelButton
        Me.CancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelButton.Enabled = False
        Me.CancelButton.Location = New System.Drawing.Point(1046, 510)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(68, 23)
        Me.CancelButton.TabIndex = 17
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        'DXFFilePathTextBox
        Me.DXFFilePathTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DXFFilePathTextBox.Enabled = False
        Me.DXFFilePathTextBox.Location = New System.Drawing.Point(205, 516)
        Me.DXFFilePathTextBox.Name = "DXFFilePathTextBox"
        Me.DXFFilePathTextBox.Size = New System.Drawing.Size(254, 20)
        Me.DXFFilePathTextBox.TabIndex = 18
        Me.DXFFilePathTextBox.Visible = False
        'BrowseDXFButton
        Me.BrowseDXFButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BrowseDXFButton.Enabled = False
        Me.BrowseDXFButton.Location = New System.Drawing.Point(454, 516)
        Me.BrowseDXFButton.Name = "BrowseDXFButton"
        Me.BrowseDXFButton.Size = New System.Drawing.Size(25, 23)
        Me.BrowseDXFButton.TabIndex = 19
        Me.BrowseDXFButton.Text = "..."
        Me.BrowseDXFButton.UseVisualStyleBackColor = True
        Me.BrowseDXFButton.Visible = False
        'Label1
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(16, 539)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(771, 13)
        Me.Label1.TabIndex = 20
        Me.Label1.Text = "NOTE: Revit elements should be scheduled using Revit schedules.  This tool is inte" & _
    "nded for importing Excel calculations and other tables not schedulable in Revit."
        'TabControl1
        Me.TabControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(12, 5)
        Me.TabControl1.MinimumSize = New System.Drawing.Size(435, 398)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(457, 498)
        Me.TabControl1.TabIndex = 21
        'TabPage1
        Me.TabPage1.BackColor = System.Drawing.Color.White
        Me.TabPage1.Controls.Add(Me.Label11)
        Me.TabPage1.Controls.Add(Me.RevitViewNameTextBox)
        Me.TabPage1.Controls.Add(Me.SelectFileButton)
        Me.TabPage1.Controls.Add(Me.ProcessFileButton)
        Me.TabPage1.Controls.Add(Me.ExcelFileNameTextBox)
        Me.TabPage1.Controls.Add(Me.SaveAsRevitViewCheckBox)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(449, 472)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "File Select"
        'Label11
        Me.Label11.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(23, 394)
        Me.Label11.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(92, 13)
        Me.Label11.TabIndex = 21
        Me.Label11.Text = "Revit View Name:"
        'TabPage2
        Me.TabPage2.BackColor = System.Drawing.Color.White
        Me.TabPage2.Controls.Add(Me.CheckBoxOpenReadOnly)
        Me.TabPage2.Controls.Add(Me.Label15)
        Me.TabPage2.Controls.Add(Me.Label14)
        Me.TabPage2.Controls.Add(Me.OpenFilesReadOnlyCheckBox)
        Me.TabPage2.Controls.Add(Me.Label13)
        Me.TabPage2.Controls.Add(Me.MediumLineStyleComboBox)
        Me.TabPage2.Controls.Add(Me.CheckBoxUseMultipleThreads)
        Me.TabPage2.Controls.Add(Me.UseExcelColorsCheckBox)
        Me.TabPage2.Controls.Add(Me.UseExcelShadingCheckBox)
        Me.TabPage2.Controls.Add(Me.ResetDefaultsButton)
        Me.TabPage2.Controls.Add(Me.SaveSettingsButton)
        Me.TabPage2.Controls.Add(Me.Label10)
        Me.TabPage2.Controls.Add(Me.Label9)
        Me.TabPage2.Controls.Add(Me.ThickLineStyleComboBox)
        Me.TabPage2.Controls.Add(Me.ThinLineStyleComboBox)
        Me.TabPage2.Controls.Add(Me.ViewScaleFactorTextBox)
        Me.TabPage2.Controls.Add(Me.Label8)
        Me.TabPage2.Controls.Add(Me.ExcelFontSizeTextBox)
        Me.TabPage2.Controls.Add(Me.TextBoxWidthTextBox)
        Me.TabPage2.Controls.Add(Me.CellHeightTextBox)
        Me.TabPage2.Controls.Add(Me.CellWidthScaleTextBox)
        Me.TabPage2.Controls.Add(Me.Label6)
        Me.TabPage2.Controls.Add(Me.Label5)
        Me.TabPage2.Controls.Add(Me.FontDenominatorTextBox)
        Me.TabPage2.Controls.Add(Me.FontSizeNumeratorBox)
        Me.TabPage2.Controls.Add(Me.InchesVsMmComboBox)
        Me.TabPage2.Controls.Add(Me.Label4)
        Me.TabPage2.Controls.Add(Me.Label2)
        Me.TabPage2.Controls.Add(Me.Label3)
        Me.TabPage2.Controls.Add(Me.Label7)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(449, 472)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Options"
        'Label15
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(24, 172)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(371, 13)
        Me.Label15.TabIndex = 33
        Me.Label15.Text = "View Scale can be used to scale the total size of the table.  1.23 = 23% larger"
        'Label14
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(24, 53)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(318, 13)
        Me.Label14.TabIndex = 32
        Me.Label14.Text = "(NOTE: Cell Width and Height are affected by text scale changes)"
        'OpenFilesReadOnlyCheckBox
        Me.OpenFilesReadOnlyCheckBox.AutoSize = True
        Me.OpenFilesReadOnlyCheckBox.Location = New System.Drawing.Point(9, 316)
        Me.OpenFilesReadOnlyCheckBox.Margin = New System.Windows.Forms.Padding(2)
        Me.OpenFilesReadOnlyCheckBox.Name = "OpenFilesReadOnlyCheckBox"
        Me.OpenFilesReadOnlyCheckBox.Size = New System.Drawing.Size(216, 17)
        Me.OpenFilesReadOnlyCheckBox.TabIndex = 31
        Me.OpenFilesReadOnlyCheckBox.Text = "Open Files Read-Only (Avoid user locks)"
        Me.OpenFilesReadOnlyCheckBox.UseVisualStyleBackColor = True
        'Label13
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(7, 222)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(165, 13)
        Me.Label13.TabIndex = 30
        Me.Label13.Text = "Line Style for Excel Medium Lines"
        'MediumLineStyleComboBox
        Me.MediumLineStyleComboBox.FormattingEnabled = True
        Me.MediumLineStyleComboBox.Location = New System.Drawing.Point(260, 219)
        Me.MediumLineStyleComboBox.Name = "MediumLineStyleComboBox"
        Me.MediumLineStyleComboBox.Size = New System.Drawing.Size(121, 21)
        Me.MediumLineStyleComboBox.Sorted = True
        Me.MediumLineStyleComboBox.TabIndex = 19
        Me.MediumLineStyleComboBox.Text = "Medium Lines"
        'CheckBoxUseMultipleThreads
        Me.CheckBoxUseMultipleThreads.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxUseMultipleThreads.AutoSize = True
        Me.CheckBoxUseMultipleThreads.Checked = True
        Me.CheckBoxUseMultipleThreads.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxUseMultipleThreads.Location = New System.Drawing.Point(10, 449)
        Me.CheckBoxUseMultipleThreads.Name = "CheckBoxUseMultipleThreads"
        Me.CheckBoxUseMultipleThreads.Size = New System.Drawing.Size(150, 17)
        Me.CheckBoxUseMultipleThreads.TabIndex = 26
        Me.CheckBoxUseMultipleThreads.Text = "Use Multi-Core Processing"
        Me.CheckBoxUseMultipleThreads.UseVisualStyleBackColor = True
        'UseExcelColorsCheckBox
        Me.UseExcelColorsCheckBox.AutoSize = True
        Me.UseExcelColorsCheckBox.Location = New System.Drawing.Point(9, 295)
        Me.UseExcelColorsCheckBox.Margin = New System.Windows.Forms.Padding(2)
        Me.UseExcelColorsCheckBox.Name = "UseExcelColorsCheckBox"
        Me.UseExcelColorsCheckBox.Size = New System.Drawing.Size(132, 17)
        Me.UseExcelColorsCheckBox.TabIndex = 25
        Me.UseExcelColorsCheckBox.Text = "Use Colors From Excel"
        Me.UseExcelColorsCheckBox.UseVisualStyleBackColor = True
        'UseExcelShadingCheckBox
        Me.UseExcelShadingCheckBox.AutoSize = True
        Me.UseExcelShadingCheckBox.Checked = True
        Me.UseExcelShadingCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.UseExcelShadingCheckBox.Location = New System.Drawing.Point(9, 274)
        Me.UseExcelShadingCheckBox.Margin = New System.Windows.Forms.Padding(2)
        Me.UseExcelShadingCheckBox.Name = "UseExcelShadingCheckBox"
        Me.UseExcelShadingCheckBox.Size = New System.Drawing.Size(162, 17)
        Me.UseExcelShadingCheckBox.TabIndex = 24
        Me.UseExcelShadingCheckBox.Text = "Use Cell Shading From Excel"
        Me.UseExcelShadingCheckBox.UseVisualStyleBackColor = True
        'ResetDefaultsButton
        Me.ResetDefaultsButton.Location = New System.Drawing.Point(292, 341)
        Me.ResetDefaultsButton.Name = "ResetDefaultsButton"
        Me.ResetDefaultsButton.Size = New System.Drawing.Size(151, 23)
        Me.ResetDefaultsButton.TabIndex = 23
        Me.ResetDefaultsButton.Text = "Restore Defaults"
        Me.ResetDefaultsButton.UseVisualStyleBackColor = True
        'SaveSettingsButton
        Me.SaveSettingsButton.Location = New System.Drawing.Point(51, 341)
        Me.SaveSettingsButton.Name = "SaveSettingsButton"
        Me.SaveSettingsButton.Size = New System.Drawing.Size(235, 23)
        Me.SaveSettingsButton.TabIndex = 22
        Me.SaveSettingsButton.Text = "Save Settings as Default"
        Me.SaveSettingsButton.UseVisualStyleBackColor = True
        'Label10
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(7, 249)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(155, 13)
        Me.Label10.TabIndex = 21
        Me.Label10.Text = "Line Style for Excel Thick Lines"
        'Label9
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(7, 195)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(149, 13)
        Me.Label9.TabIndex = 20
        Me.Label9.Text = "Line Style for Excel Thin Lines"
        'ThickLineStyleComboBox
        Me.ThickLineStyleComboBox.FormattingEnabled = True
        Me.ThickLineStyleComboBox.Location = New System.Drawing.Point(260, 246)
        Me.ThickLineStyleComboBox.Name = "ThickLineStyleComboBox"
        Me.ThickLineStyleComboBox.Size = New System.Drawing.Size(121, 21)
        Me.ThickLineStyleComboBox.Sorted = True
        Me.ThickLineStyleComboBox.TabIndex = 20
        Me.ThickLineStyleComboBox.Text = "Wide Lines"
        'ThinLineStyleComboBox
        Me.ThinLineStyleComboBox.FormattingEnabled = True
        Me.ThinLineStyleComboBox.Location = New System.Drawing.Point(260, 192)
        Me.ThinLineStyleComboBox.Name = "ThinLineStyleComboBox"
        Me.ThinLineStyleComboBox.Size = New System.Drawing.Size(121, 21)
        Me.ThinLineStyleComboBox.Sorted = True
        Me.ThinLineStyleComboBox.TabIndex = 18
        Me.ThinLineStyleComboBox.Text = "Thin Lines"
        'ViewScaleFactorTextBox
        Me.ViewScaleFactorTextBox.Location = New System.Drawing.Point(260, 149)
        Me.ViewScaleFactorTextBox.Name = "ViewScaleFactorTextBox"
        Me.ViewScaleFactorTextBox.Size = New System.Drawing.Size(33, 20)
        Me.ViewScaleFactorTextBox.TabIndex = 17
        Me.ViewScaleFactorTextBox.Text = "1"
        Me.ViewScaleFactorTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        'Label8
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(6, 152)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(207, 13)
        Me.Label8.TabIndex = 16
        Me.Label8.Text = "View Scale Factor (Use 96 for 1/8""=1'-0""):"
        'ExcelFontSizeTextBox
        Me.ExcelFontSizeTextBox.Location = New System.Drawing.Point(19, 29)
        Me.ExcelFontSizeTextBox.Name = "ExcelFontSizeTextBox"
        Me.ExcelFontSizeTextBox.Size = New System.Drawing.Size(27, 20)
        Me.ExcelFontSizeTextBox.TabIndex = 0
        Me.ExcelFontSizeTextBox.Text = "11"
        Me.ExcelFontSizeTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        'TextBoxWidthTextBox
        Me.TextBoxWidthTextBox.Location = New System.Drawing.Point(259, 123)
        Me.TextBoxWidthTextBox.Name = "TextBoxWidthTextBox"
        Me.TextBoxWidthTextBox.Size = New System.Drawing.Size(33, 20)
        Me.TextBoxWidthTextBox.TabIndex = 15
        Me.TextBoxWidthTextBox.Text = "1"
        Me.TextBoxWidthTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        'CellHeightTextBox
        Me.CellHeightTextBox.Location = New System.Drawing.Point(259, 97)
        Me.CellHeightTextBox.Name = "CellHeightTextBox"
        Me.CellHeightTextBox.Size = New System.Drawing.Size(33, 20)
        Me.CellHeightTextBox.TabIndex = 14
        Me.CellHeightTextBox.Text = "1"
        Me.CellHeightTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        'CellWidthScaleTextBox
        Me.CellWidthScaleTextBox.Location = New System.Drawing.Point(259, 71)
        Me.CellWidthScaleTextBox.Name = "CellWidthScaleTextBox"
        Me.CellWidthScaleTextBox.Size = New System.Drawing.Size(33, 20)
        Me.CellWidthScaleTextBox.TabIndex = 13
        Me.CellWidthScaleTextBox.Text = "1"
        Me.CellWidthScaleTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        'Label6
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 100)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(91, 13)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "Cell Height Scale:"
        'Label5
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 74)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(88, 13)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "Cell Width Scale:"
        'FontDenominatorTextBox
        Me.FontDenominatorTextBox.Location = New System.Drawing.Point(158, 29)
        Me.FontDenominatorTextBox.Name = "FontDenominatorTextBox"
        Me.FontDenominatorTextBox.Size = New System.Drawing.Size(32, 20)
        Me.FontDenominatorTextBox.TabIndex = 9
        Me.FontDenominatorTextBox.Text = "32"
        Me.FontDenominatorTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        'FontSizeNumeratorBox
        Me.FontSizeNumeratorBox.Location = New System.Drawing.Point(104, 29)
        Me.FontSizeNumeratorBox.Name = "FontSizeNumeratorBox"
        Me.FontSizeNumeratorBox.Size = New System.Drawing.Size(32, 20)
        Me.FontSizeNumeratorBox.TabIndex = 8
        Me.FontSizeNumeratorBox.Text = "3"
        Me.FontSizeNumeratorBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        'InchesVsMmComboBox
        Me.InchesVsMmComboBox.FormattingEnabled = True
        Me.InchesVsMmComboBox.Items.AddRange(New Object() {"inches", "mm"})
        Me.InchesVsMmComboBox.Location = New System.Drawing.Point(196, 29)
        Me.InchesVsMmComboBox.Name = "InchesVsMmComboBox"
        Me.InchesVsMmComboBox.Size = New System.Drawing.Size(65, 21)
        Me.InchesVsMmComboBox.TabIndex = 7
        Me.InchesVsMmComboBox.Text = "inches"
        'Label4
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(142, 32)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(12, 13)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "/"
        'Label2
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 13)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(78, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Font Size Map:"
        'Label3
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(48, 32)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(54, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "pt Excel ="
        'Label7
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(6, 126)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(109, 13)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "Textbox Width Scale:"
        'ResetPathLinkLabel
        Me.ResetPathLinkLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ResetPathLinkLabel.AutoSize = True
        Me.ResetPathLinkLabel.Location = New System.Drawing.Point(308, 565)
        Me.ResetPathLinkLabel.Name = "ResetPathLinkLabel"
        Me.ResetPathLinkLabel.Size = New System.Drawing.Size(60, 13)
        Me.ResetPathLinkLabel.TabIndex = 69
        Me.ResetPathLinkLabel.TabStop = True
        Me.ResetPathLinkLabel.Text = "Reset Path"
        'ChangePathLinkLabel
        Me.ChangePathLinkLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ChangePathLinkLabel.AutoSize = True
        Me.ChangePathLinkLabel.Location = New System.Drawing.Point(233, 565)
        Me.ChangePathLinkLabel.Name = "ChangePathLinkLabel"
        Me.ChangePathLinkLabel.Size = New System.Drawing.Size(69, 13)
        Me.ChangePathLinkLabel.TabIndex = 68
        Me.ChangePathLinkLabel.TabStop = True
        Me.ChangePathLinkLabel.Text = "Change Path"
        'ProjectPathLabel
        Me.ProjectPathLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ProjectPathLabel.AutoSize = True
        Me.ProjectPathLabel.Location = New System.Drawing.Point(10, 582)
        Me.ProjectPathLabel.Name = "ProjectPathLabel"
        Me.ProjectPathLabel.Size = New System.Drawing.Size(220, 13)
        Me.ProjectPathLabel.TabIndex = 67
        Me.ProjectPathLabel.Text = "Project Linked Parameter Settings Saved To:"
        'OpenFileButton
        Me.OpenFileButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OpenFileButton.Location = New System.Drawing.Point(769, 480)
        Me.OpenFileButton.Margin = New System.Windows.Forms.Padding(2)
        Me.OpenFileButton.Name = "OpenFileButton"
        Me.OpenFileButton.Size = New System.Drawing.Size(106, 23)
        Me.OpenFileButton.TabIndex = 70
        Me.OpenFileButton.Text = "Open File(s)"
        Me.OpenFileButton.UseVisualStyleBackColor = True
        'LanguageOptionsButton
        Me.LanguageOptionsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LanguageOptionsButton.BackgroundImage = My.Resources.Resources.FlagsSmall
        Me.LanguageOptionsButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.LanguageOptionsButton.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LanguageOptionsButton.ForeColor = System.Drawing.Color.Black
        Me.LanguageOptionsButton.Location = New System.Drawing.Point(1004, 1)
        Me.LanguageOptionsButton.Name = "LanguageOptionsButton"
        Me.LanguageOptionsButton.Size = New System.Drawing.Size(110, 27)
        Me.LanguageOptionsButton.TabIndex = 71
        Me.LanguageOptionsButton.UseVisualStyleBackColor = True
        'Label12
        Me.Label12.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(964, 567)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(150, 13)
        Me.Label12.TabIndex = 72
        Me.Label12.Text = "© 2010-2020 Jane Example"
        'SearchTimer1
        Me.SearchTimer1.Interval = 500
        'ApplyChangesButton
        Me.ApplyChangesButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ApplyChangesButton.Location = New System.Drawing.Point(612, 480)
        Me.ApplyChangesButton.Name = "ApplyChangesButton"
        Me.ApplyChangesButton.Size = New System.Drawing.Size(125, 23)
        Me.ApplyChangesButton.TabIndex = 76
        Me.ApplyChangesButton.Text = "Apply Changes"
        Me.ApplyChangesButton.UseVisualStyleBackColor = True
        'DiscardButton
        Me.DiscardButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DiscardButton.Location = New System.Drawing.Point(478, 480)
        Me.DiscardButton.Name = "DiscardButton"
        Me.DiscardButton.Size = New System.Drawing.Size(128, 23)
        Me.DiscardButton.TabIndex = 75
        Me.DiscardButton.Text = "Discard Changes"
        Me.DiscardButton.UseVisualStyleBackColor = True
        'WatchVideoButton
        Me.WatchVideoButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WatchVideoButton.FlatAppearance.BorderSize = 3
        Me.WatchVideoButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.WatchVideoButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WatchVideoButton.ForeColor = System.Drawing.Color.Blue
        Me.WatchVideoButton.Location = New System.Drawing.Point(836, 1)
        Me.WatchVideoButton.Name = "WatchVideoButton"
        Me.WatchVideoButton.Size = New System.Drawing.Size(162, 27)
        Me.WatchVideoButton.TabIndex = 77
        Me.WatchVideoButton.Text = "WATCH DEMO VIDEO"
        Me.WatchVideoButton.UseVisualStyleBackColor = True
        'CheckBoxOpenReadOnly
        Me.CheckBoxOpenReadOnly.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxOpenReadOnly.AutoSize = True
        Me.CheckBoxOpenReadOnly.Checked = True
        Me.CheckBoxOpenReadOnly.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxOpenReadOnly.Location = New System.Drawing.Point(10, 430)
        Me.CheckBoxOpenReadOnly.Name = "CheckBoxOpenReadOnly"
        Me.CheckBoxOpenReadOnly.Size = New System.Drawing.Size(172, 17)
        Me.CheckBoxOpenReadOnly.TabIndex = 34
        Me.CheckBoxOpenReadOnly.Text = "Open Excel Files as Read-Only"
        Me.CheckBoxOpenReadOnly.UseVisualStyleBackColor = True
        'DraftXL
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1126, 604)
        Me.Controls.Add(Me.WatchVideoButton)
        Me.Controls.Add(Me.ApplyChangesButton)
        Me.Controls.Add(Me.DiscardButton)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.BrowseDXFButton)
        Me.Controls.Add(Me.LanguageOptionsButton)
        Me.Controls.Add(Me.OpenFileButton)
        Me.Controls.Add(Me.DXFFilePathTextBox)
        Me.Controls.Add(Me.ResetPathLinkLabel)
        Me.Controls.Add(Me.ChangePathLinkLabel)
        Me.Controls.Add(Me.ProjectPathLabel)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.SaveAsDXFCheckbox)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.RemoveSelectedButton)
        Me.Controls.Add(Me.UpdateSelectedButton)
        Me.Controls.Add(Me.SelectNoneButton)
        Me.Controls.Add(Me.SelectAllButton)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.ProgressLabel)
        Me.Controls.Add(Me.HistoryLabel)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(1142, 643)
        Me.Name = "DraftXL"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "DraftXL"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
