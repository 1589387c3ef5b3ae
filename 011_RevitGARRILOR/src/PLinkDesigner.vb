Partial Class PLink
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PLink))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.FormSkin1 = New Skinner.FormSkin()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.CreateByPickRadioButton = New System.Windows.Forms.RadioButton()
        Me.CreateByMatchRadioButton = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Elem1ParameterComboBox2 = New System.Windows.Forms.ComboBox()
        Me.Elem2ParameterCombobox2 = New System.Windows.Forms.ComboBox()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.CurrentParamSetComboBox2 = New System.Windows.Forms.ComboBox()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.ButtonCreateMatchElement = New System.Windows.Forms.Button()
        Me.CheckBoxHideExistingLinks = New System.Windows.Forms.CheckBox()
        Me.CheckBoxShowMissingMatches = New System.Windows.Forms.CheckBox()
        Me.LinkToSelfCheckBox = New System.Windows.Forms.CheckBox()
        Me.ManageRulesButton = New System.Windows.Forms.Button()
        Me.ApplyRuleButton = New System.Windows.Forms.Button()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.AcceptPairsAndParamSetButton = New System.Windows.Forms.Button()
        Me.ParameterMatchesDataGridView = New System.Windows.Forms.DataGridView()
        Me.ElementID1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ElementID2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Elem2ParameterCombobox = New System.Windows.Forms.ComboBox()
        Me.TreeView2 = New System.Windows.Forms.TreeView()
        Me.Model2ComboBox = New System.Windows.Forms.ComboBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Elem1ParameterComboBox = New System.Windows.Forms.ComboBox()
        Me.TreeView1 = New System.Windows.Forms.TreeView()
        Me.Model1ComboBox = New System.Windows.Forms.ComboBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.SelectMultipleElementsButton = New System.Windows.Forms.Button()
        Me.AddPairAndAssignSetButton = New System.Windows.Forms.Button()
        Me.SelectedElement1TextBox = New System.Windows.Forms.TextBox()
        Me.SelectFirstElementButton = New System.Windows.Forms.Button()
        Me.PickedLinkedElements2CheckBox = New System.Windows.Forms.CheckBox()
        Me.SelectSecondElementButton = New System.Windows.Forms.Button()
        Me.PickLinkedElements1CheckBox = New System.Windows.Forms.CheckBox()
        Me.SelectedElem2TextBox = New System.Windows.Forms.TextBox()
        Me.Specify2ByIDButton = New System.Windows.Forms.Button()
        Me.Specify1ByIDButton = New System.Windows.Forms.Button()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Link1TextBox = New System.Windows.Forms.TextBox()
        Me.Link2TextBox = New System.Windows.Forms.TextBox()
        Me.AddParamsToSetButton = New System.Windows.Forms.Button()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Element2ListBox = New System.Windows.Forms.ListBox()
        Me.Element1ListBox = New System.Windows.Forms.ListBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ImportParamSetsButton = New System.Windows.Forms.Button()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.MatchParameter2DestinationTextBox = New System.Windows.Forms.TextBox()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.MatchParameter2SourceTextBox = New System.Windows.Forms.TextBox()
        Me.MatchParameterSetTextBox = New System.Windows.Forms.TextBox()
        Me.ImportRulesButton = New System.Windows.Forms.Button()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.DeleteButton = New System.Windows.Forms.Button()
        Me.MatchParameterDestinationTextBox = New System.Windows.Forms.TextBox()
        Me.MatchTypeDestinationTextBox = New System.Windows.Forms.TextBox()
        Me.MatchFamilyDestinationTextBox = New System.Windows.Forms.TextBox()
        Me.MatchCategoryDestinationTextBox = New System.Windows.Forms.TextBox()
        Me.MatchDocumentDestinationTextBox = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.MatchParameterSourceTextBox = New System.Windows.Forms.TextBox()
        Me.MatchTypeSourceTextBox = New System.Windows.Forms.TextBox()
        Me.MatchFamilySourceTextBox = New System.Windows.Forms.TextBox()
        Me.MatchCategorySourceTextBox = New System.Windows.Forms.TextBox()
        Me.MatchDocumentSourceTextBox = New System.Windows.Forms.TextBox()
        Me.RuleNameListBox = New System.Windows.Forms.ListBox()
        Me.ApplyValuesButton = New System.Windows.Forms.Button()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.SaveAsNewSetButton = New System.Windows.Forms.Button()
        Me.RemoveParamRowsButton = New System.Windows.Forms.Button()
        Me.CreateAndSetCurrentButton = New System.Windows.Forms.Button()
        Me.CurrentParamSetComboBox = New System.Windows.Forms.ComboBox()
        Me.ParametersInSetDataGridView = New System.Windows.Forms.DataGridView()
        Me.Element1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Element2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.ElementMapsDataGrid = New System.Windows.Forms.DataGridView()
        Me.MapType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ExpansionColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SourceFamilyType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SourceID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SourceParameterSet = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DestinationParameterSet = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DestinationID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DestinationFamilyType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SourceUniqueID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DestinationUniqueID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.RemoveSelectedLinksButton = New System.Windows.Forms.Button()
        Me.UpdateSelectedElementsButton = New System.Windows.Forms.Button()
        Me.AddElement1ParametersToSourceButton = New System.Windows.Forms.Button()
        Me.AddElement2ParametersToDestinationButton = New System.Windows.Forms.Button()
        Me.ShowLinkedElementsButton = New System.Windows.Forms.Button()
        Me.CollapseAllButton = New System.Windows.Forms.Button()
        Me.ExpandAllButton = New System.Windows.Forms.Button()
        Me.ToggleAutoUpdatesButton = New System.Windows.Forms.Button()
        Me.LanguageOptionsButton = New System.Windows.Forms.Button()
        Me.SortParametersComboBox = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.SwapSourceAndDestinationButton = New System.Windows.Forms.Button()
        Me.ProjectPathLabel = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.DeleteParamSetButton = New System.Windows.Forms.Button()
        Me.UpdateAllElementMapsButton = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.EmptySetLabel = New System.Windows.Forms.Label()
        Me.UnregisteredLabel = New System.Windows.Forms.Label()
        Me.ExpandDiscrepanciesButton = New System.Windows.Forms.Button()
        Me.ExpandSelectedButton = New System.Windows.Forms.Button()
        Me.ViewUserGuideButton = New System.Windows.Forms.Button()
        Me.WatchVideoButton = New System.Windows.Forms.Button()
        Me.ResetPathLinkLabel = New System.Windows.Forms.LinkLabel()
        Me.ChangePathLinkLabel = New System.Windows.Forms.LinkLabel()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.ProgressTextBox = New System.Windows.Forms.TextBox()
        Me.ParameterSetFilterComboBox = New System.Windows.Forms.ComboBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.ParameterMatchesDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        CType(Me.ParametersInSetDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ElementMapsDataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'FormSkin1
        '
        Me.FormSkin1.BackColor = System.Drawing.Color.FromArgb(CType(CType(1, Byte), Integer), CType(CType(1, Byte), Integer), CType(CType(1, Byte), Integer))
        Me.FormSkin1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FormSkin1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(232, Byte), Integer), CType(CType(171, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.FormSkin1.Location = New System.Drawing.Point(0, 0)
        Me.FormSkin1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.FormSkin1.Name = "FormSkin1"
        Me.FormSkin1.Size = New System.Drawing.Size(1381, 767)
        Me.FormSkin1.TabIndex = 0
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Location = New System.Drawing.Point(53, 43)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(436, 683)
        Me.TabControl1.TabIndex = 1
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.Color.White
        Me.TabPage1.Controls.Add(Me.CreateByPickRadioButton)
        Me.TabPage1.Controls.Add(Me.CreateByMatchRadioButton)
        Me.TabPage1.Controls.Add(Me.GroupBox2)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(428, 657)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Create Element Links"
        '
        'CreateByPickRadioButton
        '
        Me.CreateByPickRadioButton.AutoSize = True
        Me.CreateByPickRadioButton.BackColor = System.Drawing.Color.White
        Me.CreateByPickRadioButton.Location = New System.Drawing.Point(14, 4)
        Me.CreateByPickRadioButton.Name = "CreateByPickRadioButton"
        Me.CreateByPickRadioButton.Size = New System.Drawing.Size(218, 17)
        Me.CreateByPickRadioButton.TabIndex = 20
        Me.CreateByPickRadioButton.Text = "Create Element Link by Picking Elements"
        Me.CreateByPickRadioButton.UseVisualStyleBackColor = False
        '
        'CreateByMatchRadioButton
        '
        Me.CreateByMatchRadioButton.AutoSize = True
        Me.CreateByMatchRadioButton.BackColor = System.Drawing.Color.White
        Me.CreateByMatchRadioButton.Checked = True
        Me.CreateByMatchRadioButton.Location = New System.Drawing.Point(14, 22)
        Me.CreateByMatchRadioButton.Name = "CreateByMatchRadioButton"
        Me.CreateByMatchRadioButton.Size = New System.Drawing.Size(272, 17)
        Me.CreateByMatchRadioButton.TabIndex = 19
        Me.CreateByMatchRadioButton.TabStop = True
        Me.CreateByMatchRadioButton.Text = "Create Element Links by Matching Parameter Values"
        Me.CreateByMatchRadioButton.UseVisualStyleBackColor = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.GroupBox4)
        Me.GroupBox2.Controls.Add(Me.Label37)
        Me.GroupBox2.Controls.Add(Me.CurrentParamSetComboBox2)
        Me.GroupBox2.Controls.Add(Me.LinkLabel1)
        Me.GroupBox2.Controls.Add(Me.ButtonCreateMatchElement)
        Me.GroupBox2.Controls.Add(Me.CheckBoxHideExistingLinks)
        Me.GroupBox2.Controls.Add(Me.CheckBoxShowMissingMatches)
        Me.GroupBox2.Controls.Add(Me.LinkToSelfCheckBox)
        Me.GroupBox2.Controls.Add(Me.ManageRulesButton)
        Me.GroupBox2.Controls.Add(Me.ApplyRuleButton)
        Me.GroupBox2.Controls.Add(Me.Label23)
        Me.GroupBox2.Controls.Add(Me.AcceptPairsAndParamSetButton)
        Me.GroupBox2.Controls.Add(Me.ParameterMatchesDataGridView)
        Me.GroupBox2.Controls.Add(Me.Label20)
        Me.GroupBox2.Controls.Add(Me.Label21)
        Me.GroupBox2.Controls.Add(Me.Label22)
        Me.GroupBox2.Controls.Add(Me.Elem2ParameterCombobox)
        Me.GroupBox2.Controls.Add(Me.TreeView2)
        Me.GroupBox2.Controls.Add(Me.Model2ComboBox)
        Me.GroupBox2.Controls.Add(Me.Label19)
        Me.GroupBox2.Controls.Add(Me.Label17)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.Elem1ParameterComboBox)
        Me.GroupBox2.Controls.Add(Me.TreeView1)
        Me.GroupBox2.Controls.Add(Me.Model1ComboBox)
        Me.GroupBox2.Location = New System.Drawing.Point(6, 36)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(416, 618)
        Me.GroupBox2.TabIndex = 19
        Me.GroupBox2.TabStop = False
        '
        'GroupBox4
        '
        Me.GroupBox4.BackColor = System.Drawing.Color.Gainsboro
        Me.GroupBox4.Controls.Add(Me.Elem1ParameterComboBox2)
        Me.GroupBox4.Controls.Add(Me.Elem2ParameterCombobox2)
        Me.GroupBox4.Controls.Add(Me.Label39)
        Me.GroupBox4.Controls.Add(Me.Label38)
        Me.GroupBox4.Location = New System.Drawing.Point(6, 252)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(404, 43)
        Me.GroupBox4.TabIndex = 77
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "(Optional)"
        '
        'Elem1ParameterComboBox2
        '
        Me.Elem1ParameterComboBox2.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.Elem1ParameterComboBox2.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.Elem1ParameterComboBox2.FormattingEnabled = True
        Me.Elem1ParameterComboBox2.Location = New System.Drawing.Point(48, 16)
        Me.Elem1ParameterComboBox2.Name = "Elem1ParameterComboBox2"
        Me.Elem1ParameterComboBox2.Size = New System.Drawing.Size(142, 21)
        Me.Elem1ParameterComboBox2.Sorted = True
        Me.Elem1ParameterComboBox2.TabIndex = 78
        '
        'Elem2ParameterCombobox2
        '
        Me.Elem2ParameterCombobox2.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.Elem2ParameterCombobox2.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.Elem2ParameterCombobox2.FormattingEnabled = True
        Me.Elem2ParameterCombobox2.Location = New System.Drawing.Point(246, 16)
        Me.Elem2ParameterCombobox2.Name = "Elem2ParameterCombobox2"
        Me.Elem2ParameterCombobox2.Size = New System.Drawing.Size(142, 21)
        Me.Elem2ParameterCombobox2.Sorted = True
        Me.Elem2ParameterCombobox2.TabIndex = 78
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Location = New System.Drawing.Point(201, 19)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(46, 13)
        Me.Label39.TabIndex = 79
        Me.Label39.Text = "Param2:"
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(3, 19)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(46, 13)
        Me.Label38.TabIndex = 79
        Me.Label38.Text = "Param2:"
        '
        'Label37
        '
        Me.Label37.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label37.AutoSize = True
        Me.Label37.Location = New System.Drawing.Point(9, 538)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(155, 13)
        Me.Label37.TabIndex = 76
        Me.Label37.Text = "Parameter Set to Share Values:"
        '
        'CurrentParamSetComboBox2
        '
        Me.CurrentParamSetComboBox2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CurrentParamSetComboBox2.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.CurrentParamSetComboBox2.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.CurrentParamSetComboBox2.FormattingEnabled = True
        Me.CurrentParamSetComboBox2.Location = New System.Drawing.Point(207, 535)
        Me.CurrentParamSetComboBox2.Name = "CurrentParamSetComboBox2"
        Me.CurrentParamSetComboBox2.Size = New System.Drawing.Size(203, 21)
        Me.CurrentParamSetComboBox2.Sorted = True
        Me.CurrentParamSetComboBox2.TabIndex = 76
        Me.CurrentParamSetComboBox2.Text = "Default"
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Location = New System.Drawing.Point(124, 12)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(143, 13)
        Me.LinkLabel1.TabIndex = 76
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "Load options from saved rule"
        '
        'ButtonCreateMatchElement
        '
        Me.ButtonCreateMatchElement.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButtonCreateMatchElement.Enabled = False
        Me.ButtonCreateMatchElement.Location = New System.Drawing.Point(6, 560)
        Me.ButtonCreateMatchElement.Name = "ButtonCreateMatchElement"
        Me.ButtonCreateMatchElement.Size = New System.Drawing.Size(178, 23)
        Me.ButtonCreateMatchElement.TabIndex = 24
        Me.ButtonCreateMatchElement.Text = "Create/Place Matching Element"
        Me.ToolTip1.SetToolTip(Me.ButtonCreateMatchElement, "Create an element of category and type listad above with a parameter value that ma" &
        "tches the existing element.")
        Me.ButtonCreateMatchElement.UseVisualStyleBackColor = True
        '
        'CheckBoxHideExistingLinks
        '
        Me.CheckBoxHideExistingLinks.AutoSize = True
        Me.CheckBoxHideExistingLinks.Checked = True
        Me.CheckBoxHideExistingLinks.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxHideExistingLinks.Location = New System.Drawing.Point(280, 301)
        Me.CheckBoxHideExistingLinks.Name = "CheckBoxHideExistingLinks"
        Me.CheckBoxHideExistingLinks.Size = New System.Drawing.Size(115, 17)
        Me.CheckBoxHideExistingLinks.TabIndex = 23
        Me.CheckBoxHideExistingLinks.Text = "Hide Existing Links"
        Me.CheckBoxHideExistingLinks.UseVisualStyleBackColor = True
        '
        'CheckBoxShowMissingMatches
        '
        Me.CheckBoxShowMissingMatches.AutoSize = True
        Me.CheckBoxShowMissingMatches.Location = New System.Drawing.Point(114, 301)
        Me.CheckBoxShowMissingMatches.Name = "CheckBoxShowMissingMatches"
        Me.CheckBoxShowMissingMatches.Size = New System.Drawing.Size(112, 17)
        Me.CheckBoxShowMissingMatches.TabIndex = 22
        Me.CheckBoxShowMissingMatches.Text = "Show Mismatches"
        Me.CheckBoxShowMissingMatches.UseVisualStyleBackColor = True
        '
        'LinkToSelfCheckBox
        '
        Me.LinkToSelfCheckBox.AutoSize = True
        Me.LinkToSelfCheckBox.Location = New System.Drawing.Point(6, 301)
        Me.LinkToSelfCheckBox.Name = "LinkToSelfCheckBox"
        Me.LinkToSelfCheckBox.Size = New System.Drawing.Size(79, 17)
        Me.LinkToSelfCheckBox.TabIndex = 21
        Me.LinkToSelfCheckBox.Text = "Link to Self"
        Me.LinkToSelfCheckBox.UseVisualStyleBackColor = True
        '
        'ManageRulesButton
        '
        Me.ManageRulesButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ManageRulesButton.Location = New System.Drawing.Point(261, 589)
        Me.ManageRulesButton.Name = "ManageRulesButton"
        Me.ManageRulesButton.Size = New System.Drawing.Size(149, 23)
        Me.ManageRulesButton.TabIndex = 20
        Me.ManageRulesButton.Text = "Manage Rules"
        Me.ManageRulesButton.UseVisualStyleBackColor = True
        '
        'ApplyRuleButton
        '
        Me.ApplyRuleButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ApplyRuleButton.Location = New System.Drawing.Point(6, 589)
        Me.ApplyRuleButton.Name = "ApplyRuleButton"
        Me.ApplyRuleButton.Size = New System.Drawing.Size(249, 23)
        Me.ApplyRuleButton.TabIndex = 19
        Me.ApplyRuleButton.Text = "Save Rule and Apply to New Elements"
        Me.ToolTip1.SetToolTip(Me.ApplyRuleButton, "Save rule to create new element pairs automatically when new elements are created " &
        "in Revit.")
        Me.ApplyRuleButton.UseVisualStyleBackColor = True
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(9, 321)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(356, 39)
        Me.Label23.TabIndex = 16
        Me.Label23.Text = resources.GetString("Label23.Text")
        '
        'AcceptPairsAndParamSetButton
        '
        Me.AcceptPairsAndParamSetButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.AcceptPairsAndParamSetButton.Location = New System.Drawing.Point(190, 560)
        Me.AcceptPairsAndParamSetButton.Name = "AcceptPairsAndParamSetButton"
        Me.AcceptPairsAndParamSetButton.Size = New System.Drawing.Size(220, 23)
        Me.AcceptPairsAndParamSetButton.TabIndex = 15
        Me.AcceptPairsAndParamSetButton.Text = "Add Link(s) with Current Parameter Set"
        Me.ToolTip1.SetToolTip(Me.AcceptPairsAndParamSetButton, "Create selected element links and add to the list of linked elements in the proje" &
        "ct.  Uses current Parameter Set for sharing parameter values.")
        Me.AcceptPairsAndParamSetButton.UseVisualStyleBackColor = True
        '
        'ParameterMatchesDataGridView
        '
        Me.ParameterMatchesDataGridView.AllowUserToAddRows = False
        Me.ParameterMatchesDataGridView.AllowUserToDeleteRows = False
        Me.ParameterMatchesDataGridView.AllowUserToResizeRows = False
        Me.ParameterMatchesDataGridView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ParameterMatchesDataGridView.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ParameterMatchesDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ParameterMatchesDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ElementID1, Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2, Me.ElementID2})
        Me.ParameterMatchesDataGridView.Location = New System.Drawing.Point(6, 366)
        Me.ParameterMatchesDataGridView.Name = "ParameterMatchesDataGridView"
        Me.ParameterMatchesDataGridView.RowHeadersVisible = False
        Me.ParameterMatchesDataGridView.Size = New System.Drawing.Size(404, 163)
        Me.ParameterMatchesDataGridView.TabIndex = 13
        '
        'ElementID1
        '
        Me.ElementID1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.ElementID1.HeaderText = "ElementID"
        Me.ElementID1.Name = "ElementID1"
        Me.ElementID1.ReadOnly = True
        Me.ElementID1.Width = 81
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.DataGridViewTextBoxColumn1.HeaderText = "Parameter1"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.Width = 86
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.DataGridViewTextBoxColumn2.HeaderText = "Parameter2"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.Width = 86
        '
        'ElementID2
        '
        Me.ElementID2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.ElementID2.HeaderText = "ElementID"
        Me.ElementID2.Name = "ElementID2"
        Me.ElementID2.ReadOnly = True
        Me.ElementID2.Width = 81
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.Location = New System.Drawing.Point(221, 29)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(165, 13)
        Me.Label20.TabIndex = 11
        Me.Label20.Text = "DESTINATION ELEMENTS:"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(207, 228)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(40, 13)
        Me.Label21.TabIndex = 10
        Me.Label21.Text = "Param:"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(207, 52)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(39, 13)
        Me.Label22.TabIndex = 9
        Me.Label22.Text = "Model:"
        '
        'Elem2ParameterCombobox
        '
        Me.Elem2ParameterCombobox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.Elem2ParameterCombobox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.Elem2ParameterCombobox.FormattingEnabled = True
        Me.Elem2ParameterCombobox.Location = New System.Drawing.Point(252, 225)
        Me.Elem2ParameterCombobox.Name = "Elem2ParameterCombobox"
        Me.Elem2ParameterCombobox.Size = New System.Drawing.Size(142, 21)
        Me.Elem2ParameterCombobox.Sorted = True
        Me.Elem2ParameterCombobox.TabIndex = 8
        '
        'TreeView2
        '
        Me.TreeView2.HideSelection = False
        Me.TreeView2.Location = New System.Drawing.Point(207, 76)
        Me.TreeView2.Name = "TreeView2"
        Me.TreeView2.Size = New System.Drawing.Size(187, 143)
        Me.TreeView2.TabIndex = 7
        '
        'Model2ComboBox
        '
        Me.Model2ComboBox.FormattingEnabled = True
        Me.Model2ComboBox.Location = New System.Drawing.Point(252, 49)
        Me.Model2ComboBox.Name = "Model2ComboBox"
        Me.Model2ComboBox.Size = New System.Drawing.Size(142, 21)
        Me.Model2ComboBox.TabIndex = 6
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(36, 29)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(132, 13)
        Me.Label19.TabIndex = 5
        Me.Label19.Text = "SOURCE ELEMENTS:"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(9, 228)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(40, 13)
        Me.Label17.TabIndex = 4
        Me.Label17.Text = "Param:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 52)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(39, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Model:"
        '
        'Elem1ParameterComboBox
        '
        Me.Elem1ParameterComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.Elem1ParameterComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.Elem1ParameterComboBox.FormattingEnabled = True
        Me.Elem1ParameterComboBox.Location = New System.Drawing.Point(54, 225)
        Me.Elem1ParameterComboBox.Name = "Elem1ParameterComboBox"
        Me.Elem1ParameterComboBox.Size = New System.Drawing.Size(142, 21)
        Me.Elem1ParameterComboBox.Sorted = True
        Me.Elem1ParameterComboBox.TabIndex = 2
        '
        'TreeView1
        '
        Me.TreeView1.HideSelection = False
        Me.TreeView1.Location = New System.Drawing.Point(6, 76)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.Size = New System.Drawing.Size(187, 143)
        Me.TreeView1.TabIndex = 1
        '
        'Model1ComboBox
        '
        Me.Model1ComboBox.FormattingEnabled = True
        Me.Model1ComboBox.Location = New System.Drawing.Point(51, 49)
        Me.Model1ComboBox.Name = "Model1ComboBox"
        Me.Model1ComboBox.Size = New System.Drawing.Size(142, 21)
        Me.Model1ComboBox.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label28)
        Me.GroupBox1.Controls.Add(Me.Label27)
        Me.GroupBox1.Controls.Add(Me.SelectMultipleElementsButton)
        Me.GroupBox1.Controls.Add(Me.AddPairAndAssignSetButton)
        Me.GroupBox1.Controls.Add(Me.SelectedElement1TextBox)
        Me.GroupBox1.Controls.Add(Me.SelectFirstElementButton)
        Me.GroupBox1.Controls.Add(Me.PickedLinkedElements2CheckBox)
        Me.GroupBox1.Controls.Add(Me.SelectSecondElementButton)
        Me.GroupBox1.Controls.Add(Me.PickLinkedElements1CheckBox)
        Me.GroupBox1.Controls.Add(Me.SelectedElem2TextBox)
        Me.GroupBox1.Controls.Add(Me.Specify2ByIDButton)
        Me.GroupBox1.Controls.Add(Me.Specify1ByIDButton)
        Me.GroupBox1.Controls.Add(Me.Label26)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 36)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(416, 217)
        Me.GroupBox1.TabIndex = 18
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Visible = False
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label28.Location = New System.Drawing.Point(6, 92)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(169, 13)
        Me.Label28.TabIndex = 22
        Me.Label28.Text = "DESTINATION ELEMENT(S)"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.Location = New System.Drawing.Point(6, 12)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(120, 13)
        Me.Label27.TabIndex = 21
        Me.Label27.Text = "SOURCE ELEMENT"
        '
        'SelectMultipleElementsButton
        '
        Me.SelectMultipleElementsButton.Location = New System.Drawing.Point(166, 108)
        Me.SelectMultipleElementsButton.Name = "SelectMultipleElementsButton"
        Me.SelectMultipleElementsButton.Size = New System.Drawing.Size(64, 23)
        Me.SelectMultipleElementsButton.TabIndex = 19
        Me.SelectMultipleElementsButton.Text = "Multiple"
        Me.ToolTip1.SetToolTip(Me.SelectMultipleElementsButton, "Select multiple elements as the destination.")
        Me.SelectMultipleElementsButton.UseVisualStyleBackColor = True
        '
        'AddPairAndAssignSetButton
        '
        Me.AddPairAndAssignSetButton.Location = New System.Drawing.Point(181, 188)
        Me.AddPairAndAssignSetButton.Name = "AddPairAndAssignSetButton"
        Me.AddPairAndAssignSetButton.Size = New System.Drawing.Size(213, 23)
        Me.AddPairAndAssignSetButton.TabIndex = 18
        Me.AddPairAndAssignSetButton.Text = "Add Link(s) with Current Parameter Set"
        Me.AddPairAndAssignSetButton.UseVisualStyleBackColor = True
        '
        'SelectedElement1TextBox
        '
        Me.SelectedElement1TextBox.Location = New System.Drawing.Point(6, 57)
        Me.SelectedElement1TextBox.Name = "SelectedElement1TextBox"
        Me.SelectedElement1TextBox.ReadOnly = True
        Me.SelectedElement1TextBox.Size = New System.Drawing.Size(404, 20)
        Me.SelectedElement1TextBox.TabIndex = 11
        '
        'SelectFirstElementButton
        '
        Me.SelectFirstElementButton.Location = New System.Drawing.Point(6, 28)
        Me.SelectFirstElementButton.Name = "SelectFirstElementButton"
        Me.SelectFirstElementButton.Size = New System.Drawing.Size(76, 23)
        Me.SelectFirstElementButton.TabIndex = 9
        Me.SelectFirstElementButton.Text = "Pick"
        Me.ToolTip1.SetToolTip(Me.SelectFirstElementButton, "Pick the element in the Revit Project")
        Me.SelectFirstElementButton.UseVisualStyleBackColor = True
        '
        'PickedLinkedElements2CheckBox
        '
        Me.PickedLinkedElements2CheckBox.Location = New System.Drawing.Point(235, 112)
        Me.PickedLinkedElements2CheckBox.Name = "PickedLinkedElements2CheckBox"
        Me.PickedLinkedElements2CheckBox.Size = New System.Drawing.Size(180, 17)
        Me.PickedLinkedElements2CheckBox.TabIndex = 16
        Me.PickedLinkedElements2CheckBox.Text = "Pick Linked Elements"
        Me.PickedLinkedElements2CheckBox.UseVisualStyleBackColor = True
        '
        'SelectSecondElementButton
        '
        Me.SelectSecondElementButton.Location = New System.Drawing.Point(6, 108)
        Me.SelectSecondElementButton.Name = "SelectSecondElementButton"
        Me.SelectSecondElementButton.Size = New System.Drawing.Size(76, 23)
        Me.SelectSecondElementButton.TabIndex = 10
        Me.SelectSecondElementButton.Text = "Pick"
        Me.ToolTip1.SetToolTip(Me.SelectSecondElementButton, "Pick the element in the Revit Project")
        Me.SelectSecondElementButton.UseVisualStyleBackColor = True
        '
        'PickLinkedElements1CheckBox
        '
        Me.PickLinkedElements1CheckBox.AutoSize = True
        Me.PickLinkedElements1CheckBox.Location = New System.Drawing.Point(166, 32)
        Me.PickLinkedElements1CheckBox.Name = "PickLinkedElements1CheckBox"
        Me.PickLinkedElements1CheckBox.Size = New System.Drawing.Size(128, 17)
        Me.PickLinkedElements1CheckBox.TabIndex = 15
        Me.PickLinkedElements1CheckBox.Text = "Pick Linked Elements"
        Me.PickLinkedElements1CheckBox.UseVisualStyleBackColor = True
        '
        'SelectedElem2TextBox
        '
        Me.SelectedElem2TextBox.Location = New System.Drawing.Point(6, 137)
        Me.SelectedElem2TextBox.Name = "SelectedElem2TextBox"
        Me.SelectedElem2TextBox.ReadOnly = True
        Me.SelectedElem2TextBox.Size = New System.Drawing.Size(404, 20)
        Me.SelectedElem2TextBox.TabIndex = 12
        '
        'Specify2ByIDButton
        '
        Me.Specify2ByIDButton.Location = New System.Drawing.Point(88, 108)
        Me.Specify2ByIDButton.Name = "Specify2ByIDButton"
        Me.Specify2ByIDButton.Size = New System.Drawing.Size(72, 23)
        Me.Specify2ByIDButton.TabIndex = 14
        Me.Specify2ByIDButton.Text = "ElementID"
        Me.ToolTip1.SetToolTip(Me.Specify2ByIDButton, "Specify the ElementID for the desired element")
        Me.Specify2ByIDButton.UseVisualStyleBackColor = True
        '
        'Specify1ByIDButton
        '
        Me.Specify1ByIDButton.Location = New System.Drawing.Point(88, 28)
        Me.Specify1ByIDButton.Name = "Specify1ByIDButton"
        Me.Specify1ByIDButton.Size = New System.Drawing.Size(72, 23)
        Me.Specify1ByIDButton.TabIndex = 13
        Me.Specify1ByIDButton.Text = "ElementID"
        Me.ToolTip1.SetToolTip(Me.Specify1ByIDButton, "Specify the ElementID for the desired element")
        Me.Specify1ByIDButton.UseVisualStyleBackColor = True
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(6, 160)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(189, 13)
        Me.Label26.TabIndex = 20
        Me.Label26.Text = "(Note: Cannot write to linked elements)"
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.Color.White
        Me.TabPage2.Controls.Add(Me.Link1TextBox)
        Me.TabPage2.Controls.Add(Me.Link2TextBox)
        Me.TabPage2.Controls.Add(Me.AddParamsToSetButton)
        Me.TabPage2.Controls.Add(Me.Label11)
        Me.TabPage2.Controls.Add(Me.Label10)
        Me.TabPage2.Controls.Add(Me.Element2ListBox)
        Me.TabPage2.Controls.Add(Me.Element1ListBox)
        Me.TabPage2.Controls.Add(Me.Label16)
        Me.TabPage2.Controls.Add(Me.Label15)
        Me.TabPage2.Controls.Add(Me.Label9)
        Me.TabPage2.Controls.Add(Me.Label8)
        Me.TabPage2.Controls.Add(Me.Label7)
        Me.TabPage2.Controls.Add(Me.Label6)
        Me.TabPage2.Controls.Add(Me.ImportParamSetsButton)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(428, 657)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Edit Parameter Sets"
        '
        'Link1TextBox
        '
        Me.Link1TextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Link1TextBox.Location = New System.Drawing.Point(66, 470)
        Me.Link1TextBox.Name = "Link1TextBox"
        Me.Link1TextBox.Size = New System.Drawing.Size(112, 20)
        Me.Link1TextBox.TabIndex = 4
        '
        'Link2TextBox
        '
        Me.Link2TextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Link2TextBox.Location = New System.Drawing.Point(256, 470)
        Me.Link2TextBox.Name = "Link2TextBox"
        Me.Link2TextBox.Size = New System.Drawing.Size(117, 20)
        Me.Link2TextBox.TabIndex = 22
        '
        'AddParamsToSetButton
        '
        Me.AddParamsToSetButton.Location = New System.Drawing.Point(21, 496)
        Me.AddParamsToSetButton.Name = "AddParamsToSetButton"
        Me.AddParamsToSetButton.Size = New System.Drawing.Size(352, 23)
        Me.AddParamsToSetButton.TabIndex = 10
        Me.AddParamsToSetButton.Text = "Add Parameter Link to Current Set"
        Me.AddParamsToSetButton.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Enabled = False
        Me.Label11.Location = New System.Drawing.Point(21, 473)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(27, 13)
        Me.Label11.TabIndex = 9
        Me.Label11.Text = "Link"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Enabled = False
        Me.Label10.Location = New System.Drawing.Point(216, 473)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(20, 13)
        Me.Label10.TabIndex = 8
        Me.Label10.Text = "To"
        '
        'Element2ListBox
        '
        Me.Element2ListBox.FormattingEnabled = True
        Me.Element2ListBox.Location = New System.Drawing.Point(216, 53)
        Me.Element2ListBox.Name = "Element2ListBox"
        Me.Element2ListBox.Size = New System.Drawing.Size(157, 394)
        Me.Element2ListBox.Sorted = True
        Me.Element2ListBox.TabIndex = 1
        '
        'Element1ListBox
        '
        Me.Element1ListBox.FormattingEnabled = True
        Me.Element1ListBox.Location = New System.Drawing.Point(21, 53)
        Me.Element1ListBox.Name = "Element1ListBox"
        Me.Element1ListBox.Size = New System.Drawing.Size(157, 394)
        Me.Element1ListBox.Sorted = True
        Me.Element1ListBox.TabIndex = 0
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(213, 37)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(151, 13)
        Me.Label16.TabIndex = 21
        Me.Label16.Text = "Selected Destination Elements"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(21, 37)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(132, 13)
        Me.Label15.TabIndex = 20
        Me.Label15.Text = "Selected Source Elements"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(253, 8)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(76, 13)
        Me.Label9.TabIndex = 7
        Me.Label9.Text = "ELEMENT 2"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(63, 8)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(76, 13)
        Me.Label8.TabIndex = 6
        Me.Label8.Text = "ELEMENT 1"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(213, 24)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(83, 13)
        Me.Label7.TabIndex = 3
        Me.Label7.Text = "Parameters from"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(21, 24)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(83, 13)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "Parameters from"
        '
        'ImportParamSetsButton
        '
        Me.ImportParamSetsButton.Location = New System.Drawing.Point(21, 555)
        Me.ImportParamSetsButton.Name = "ImportParamSetsButton"
        Me.ImportParamSetsButton.Size = New System.Drawing.Size(308, 23)
        Me.ImportParamSetsButton.TabIndex = 11
        Me.ImportParamSetsButton.Text = "Import Parameter Sets from File"
        Me.ImportParamSetsButton.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.MatchParameter2DestinationTextBox)
        Me.TabPage3.Controls.Add(Me.Label40)
        Me.TabPage3.Controls.Add(Me.MatchParameter2SourceTextBox)
        Me.TabPage3.Controls.Add(Me.MatchParameterSetTextBox)
        Me.TabPage3.Controls.Add(Me.ImportRulesButton)
        Me.TabPage3.Controls.Add(Me.Label35)
        Me.TabPage3.Controls.Add(Me.DeleteButton)
        Me.TabPage3.Controls.Add(Me.MatchParameterDestinationTextBox)
        Me.TabPage3.Controls.Add(Me.MatchTypeDestinationTextBox)
        Me.TabPage3.Controls.Add(Me.MatchFamilyDestinationTextBox)
        Me.TabPage3.Controls.Add(Me.MatchCategoryDestinationTextBox)
        Me.TabPage3.Controls.Add(Me.MatchDocumentDestinationTextBox)
        Me.TabPage3.Controls.Add(Me.Label13)
        Me.TabPage3.Controls.Add(Me.Label24)
        Me.TabPage3.Controls.Add(Me.Label25)
        Me.TabPage3.Controls.Add(Me.Label29)
        Me.TabPage3.Controls.Add(Me.Label30)
        Me.TabPage3.Controls.Add(Me.Label31)
        Me.TabPage3.Controls.Add(Me.MatchParameterSourceTextBox)
        Me.TabPage3.Controls.Add(Me.MatchTypeSourceTextBox)
        Me.TabPage3.Controls.Add(Me.MatchFamilySourceTextBox)
        Me.TabPage3.Controls.Add(Me.MatchCategorySourceTextBox)
        Me.TabPage3.Controls.Add(Me.MatchDocumentSourceTextBox)
        Me.TabPage3.Controls.Add(Me.RuleNameListBox)
        Me.TabPage3.Controls.Add(Me.ApplyValuesButton)
        Me.TabPage3.Controls.Add(Me.Label32)
        Me.TabPage3.Controls.Add(Me.Label33)
        Me.TabPage3.Controls.Add(Me.Label34)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(428, 657)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Manage Saved Match Rules"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'MatchParameter2DestinationTextBox
        '
        Me.MatchParameter2DestinationTextBox.Enabled = False
        Me.MatchParameter2DestinationTextBox.Location = New System.Drawing.Point(255, 416)
        Me.MatchParameter2DestinationTextBox.Name = "MatchParameter2DestinationTextBox"
        Me.MatchParameter2DestinationTextBox.Size = New System.Drawing.Size(147, 20)
        Me.MatchParameter2DestinationTextBox.TabIndex = 58
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Location = New System.Drawing.Point(14, 419)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(61, 13)
        Me.Label40.TabIndex = 57
        Me.Label40.Text = "Parameter2"
        '
        'MatchParameter2SourceTextBox
        '
        Me.MatchParameter2SourceTextBox.Enabled = False
        Me.MatchParameter2SourceTextBox.Location = New System.Drawing.Point(100, 416)
        Me.MatchParameter2SourceTextBox.Name = "MatchParameter2SourceTextBox"
        Me.MatchParameter2SourceTextBox.Size = New System.Drawing.Size(147, 20)
        Me.MatchParameter2SourceTextBox.TabIndex = 56
        '
        'MatchParameterSetTextBox
        '
        Me.MatchParameterSetTextBox.Enabled = False
        Me.MatchParameterSetTextBox.Location = New System.Drawing.Point(134, 442)
        Me.MatchParameterSetTextBox.Name = "MatchParameterSetTextBox"
        Me.MatchParameterSetTextBox.Size = New System.Drawing.Size(268, 20)
        Me.MatchParameterSetTextBox.TabIndex = 39
        '
        'ImportRulesButton
        '
        Me.ImportRulesButton.Location = New System.Drawing.Point(247, 553)
        Me.ImportRulesButton.Name = "ImportRulesButton"
        Me.ImportRulesButton.Size = New System.Drawing.Size(155, 23)
        Me.ImportRulesButton.TabIndex = 55
        Me.ImportRulesButton.Text = "Import Rules from File"
        Me.ImportRulesButton.UseVisualStyleBackColor = True
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(195, 28)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(209, 52)
        Me.Label35.TabIndex = 54
        Me.Label35.Text = "NOTE: Rules are created and saved in the" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "'Create Element Links' tab using the" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "opti" &
    "on to 'Create Element Links by " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Matching Parameter Values'."
        '
        'DeleteButton
        '
        Me.DeleteButton.Location = New System.Drawing.Point(72, 475)
        Me.DeleteButton.Name = "DeleteButton"
        Me.DeleteButton.Size = New System.Drawing.Size(110, 23)
        Me.DeleteButton.TabIndex = 53
        Me.DeleteButton.Text = "Delete Rule"
        Me.DeleteButton.UseVisualStyleBackColor = True
        '
        'MatchParameterDestinationTextBox
        '
        Me.MatchParameterDestinationTextBox.Enabled = False
        Me.MatchParameterDestinationTextBox.Location = New System.Drawing.Point(255, 390)
        Me.MatchParameterDestinationTextBox.Name = "MatchParameterDestinationTextBox"
        Me.MatchParameterDestinationTextBox.Size = New System.Drawing.Size(147, 20)
        Me.MatchParameterDestinationTextBox.TabIndex = 52
        '
        'MatchTypeDestinationTextBox
        '
        Me.MatchTypeDestinationTextBox.Enabled = False
        Me.MatchTypeDestinationTextBox.Location = New System.Drawing.Point(255, 364)
        Me.MatchTypeDestinationTextBox.Name = "MatchTypeDestinationTextBox"
        Me.MatchTypeDestinationTextBox.Size = New System.Drawing.Size(147, 20)
        Me.MatchTypeDestinationTextBox.TabIndex = 51
        '
        'MatchFamilyDestinationTextBox
        '
        Me.MatchFamilyDestinationTextBox.Enabled = False
        Me.MatchFamilyDestinationTextBox.Location = New System.Drawing.Point(255, 338)
        Me.MatchFamilyDestinationTextBox.Name = "MatchFamilyDestinationTextBox"
        Me.MatchFamilyDestinationTextBox.Size = New System.Drawing.Size(147, 20)
        Me.MatchFamilyDestinationTextBox.TabIndex = 50
        '
        'MatchCategoryDestinationTextBox
        '
        Me.MatchCategoryDestinationTextBox.Enabled = False
        Me.MatchCategoryDestinationTextBox.Location = New System.Drawing.Point(255, 312)
        Me.MatchCategoryDestinationTextBox.Name = "MatchCategoryDestinationTextBox"
        Me.MatchCategoryDestinationTextBox.Size = New System.Drawing.Size(147, 20)
        Me.MatchCategoryDestinationTextBox.TabIndex = 49
        '
        'MatchDocumentDestinationTextBox
        '
        Me.MatchDocumentDestinationTextBox.Enabled = False
        Me.MatchDocumentDestinationTextBox.Location = New System.Drawing.Point(255, 286)
        Me.MatchDocumentDestinationTextBox.Name = "MatchDocumentDestinationTextBox"
        Me.MatchDocumentDestinationTextBox.Size = New System.Drawing.Size(147, 20)
        Me.MatchDocumentDestinationTextBox.TabIndex = 48
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(14, 445)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(74, 13)
        Me.Label13.TabIndex = 47
        Me.Label13.Text = "Parameter Set"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(14, 393)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(55, 13)
        Me.Label24.TabIndex = 46
        Me.Label24.Text = "Parameter"
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(14, 367)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(31, 13)
        Me.Label25.TabIndex = 45
        Me.Label25.Text = "Type"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(14, 341)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(36, 13)
        Me.Label29.TabIndex = 44
        Me.Label29.Text = "Family"
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(14, 315)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(49, 13)
        Me.Label30.TabIndex = 43
        Me.Label30.Text = "Category"
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(14, 289)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(56, 13)
        Me.Label31.TabIndex = 42
        Me.Label31.Text = "Document"
        '
        'MatchParameterSourceTextBox
        '
        Me.MatchParameterSourceTextBox.Enabled = False
        Me.MatchParameterSourceTextBox.Location = New System.Drawing.Point(100, 390)
        Me.MatchParameterSourceTextBox.Name = "MatchParameterSourceTextBox"
        Me.MatchParameterSourceTextBox.Size = New System.Drawing.Size(147, 20)
        Me.MatchParameterSourceTextBox.TabIndex = 38
        '
        'MatchTypeSourceTextBox
        '
        Me.MatchTypeSourceTextBox.Enabled = False
        Me.MatchTypeSourceTextBox.Location = New System.Drawing.Point(100, 364)
        Me.MatchTypeSourceTextBox.Name = "MatchTypeSourceTextBox"
        Me.MatchTypeSourceTextBox.Size = New System.Drawing.Size(147, 20)
        Me.MatchTypeSourceTextBox.TabIndex = 37
        '
        'MatchFamilySourceTextBox
        '
        Me.MatchFamilySourceTextBox.Enabled = False
        Me.MatchFamilySourceTextBox.Location = New System.Drawing.Point(100, 338)
        Me.MatchFamilySourceTextBox.Name = "MatchFamilySourceTextBox"
        Me.MatchFamilySourceTextBox.Size = New System.Drawing.Size(147, 20)
        Me.MatchFamilySourceTextBox.TabIndex = 36
        '
        'MatchCategorySourceTextBox
        '
        Me.MatchCategorySourceTextBox.Enabled = False
        Me.MatchCategorySourceTextBox.Location = New System.Drawing.Point(100, 312)
        Me.MatchCategorySourceTextBox.Name = "MatchCategorySourceTextBox"
        Me.MatchCategorySourceTextBox.Size = New System.Drawing.Size(147, 20)
        Me.MatchCategorySourceTextBox.TabIndex = 35
        '
        'MatchDocumentSourceTextBox
        '
        Me.MatchDocumentSourceTextBox.Enabled = False
        Me.MatchDocumentSourceTextBox.Location = New System.Drawing.Point(100, 286)
        Me.MatchDocumentSourceTextBox.Name = "MatchDocumentSourceTextBox"
        Me.MatchDocumentSourceTextBox.Size = New System.Drawing.Size(147, 20)
        Me.MatchDocumentSourceTextBox.TabIndex = 34
        '
        'RuleNameListBox
        '
        Me.RuleNameListBox.FormattingEnabled = True
        Me.RuleNameListBox.Location = New System.Drawing.Point(17, 24)
        Me.RuleNameListBox.Name = "RuleNameListBox"
        Me.RuleNameListBox.Size = New System.Drawing.Size(165, 225)
        Me.RuleNameListBox.TabIndex = 32
        '
        'ApplyValuesButton
        '
        Me.ApplyValuesButton.Location = New System.Drawing.Point(188, 475)
        Me.ApplyValuesButton.Name = "ApplyValuesButton"
        Me.ApplyValuesButton.Size = New System.Drawing.Size(214, 23)
        Me.ApplyValuesButton.TabIndex = 31
        Me.ApplyValuesButton.Text = "Edit Rule in Creation Tab"
        Me.ApplyValuesButton.UseVisualStyleBackColor = True
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(283, 270)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(80, 13)
        Me.Label32.TabIndex = 41
        Me.Label32.Text = "DESTINATION"
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(149, 270)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(52, 13)
        Me.Label33.TabIndex = 40
        Me.Label33.Text = "SOURCE"
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(14, 10)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(60, 13)
        Me.Label34.TabIndex = 33
        Me.Label34.Text = "Rule Name"
        '
        'SaveAsNewSetButton
        '
        Me.SaveAsNewSetButton.Location = New System.Drawing.Point(569, 83)
        Me.SaveAsNewSetButton.Name = "SaveAsNewSetButton"
        Me.SaveAsNewSetButton.Size = New System.Drawing.Size(78, 23)
        Me.SaveAsNewSetButton.TabIndex = 25
        Me.SaveAsNewSetButton.Text = "Rename"
        Me.SaveAsNewSetButton.UseVisualStyleBackColor = True
        '
        'RemoveParamRowsButton
        '
        Me.RemoveParamRowsButton.Location = New System.Drawing.Point(7, 19)
        Me.RemoveParamRowsButton.Name = "RemoveParamRowsButton"
        Me.RemoveParamRowsButton.Size = New System.Drawing.Size(107, 23)
        Me.RemoveParamRowsButton.TabIndex = 24
        Me.RemoveParamRowsButton.Text = "Delete Selected"
        Me.RemoveParamRowsButton.UseVisualStyleBackColor = True
        '
        'CreateAndSetCurrentButton
        '
        Me.CreateAndSetCurrentButton.Location = New System.Drawing.Point(653, 83)
        Me.CreateAndSetCurrentButton.Name = "CreateAndSetCurrentButton"
        Me.CreateAndSetCurrentButton.Size = New System.Drawing.Size(67, 23)
        Me.CreateAndSetCurrentButton.TabIndex = 17
        Me.CreateAndSetCurrentButton.Text = "New"
        Me.CreateAndSetCurrentButton.UseVisualStyleBackColor = True
        '
        'CurrentParamSetComboBox
        '
        Me.CurrentParamSetComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.CurrentParamSetComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.CurrentParamSetComboBox.FormattingEnabled = True
        Me.CurrentParamSetComboBox.Location = New System.Drawing.Point(517, 60)
        Me.CurrentParamSetComboBox.Name = "CurrentParamSetComboBox"
        Me.CurrentParamSetComboBox.Size = New System.Drawing.Size(203, 21)
        Me.CurrentParamSetComboBox.Sorted = True
        Me.CurrentParamSetComboBox.TabIndex = 13
        Me.CurrentParamSetComboBox.Text = "Default"
        '
        'ParametersInSetDataGridView
        '
        Me.ParametersInSetDataGridView.AllowUserToAddRows = False
        Me.ParametersInSetDataGridView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ParametersInSetDataGridView.BackgroundColor = System.Drawing.Color.White
        Me.ParametersInSetDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ParametersInSetDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Element1, Me.Element2})
        Me.ParametersInSetDataGridView.Location = New System.Drawing.Point(517, 185)
        Me.ParametersInSetDataGridView.Name = "ParametersInSetDataGridView"
        Me.ParametersInSetDataGridView.RowHeadersVisible = False
        Me.ParametersInSetDataGridView.Size = New System.Drawing.Size(203, 390)
        Me.ParametersInSetDataGridView.TabIndex = 12
        '
        'Element1
        '
        Me.Element1.DividerWidth = 5
        Me.Element1.HeaderText = "Element1"
        Me.Element1.Name = "Element1"
        Me.Element1.ReadOnly = True
        '
        'Element2
        '
        Me.Element2.HeaderText = "Element2"
        Me.Element2.Name = "Element2"
        Me.Element2.ReadOnly = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(493, 43)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(175, 13)
        Me.Label12.TabIndex = 14
        Me.Label12.Text = "CURRENT PARAMETER SET"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(514, 169)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(90, 13)
        Me.Label14.TabIndex = 19
        Me.Label14.Text = "Parameters in Set"
        '
        'ElementMapsDataGrid
        '
        Me.ElementMapsDataGrid.AllowUserToAddRows = False
        Me.ElementMapsDataGrid.AllowUserToDeleteRows = False
        Me.ElementMapsDataGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ElementMapsDataGrid.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.ElementMapsDataGrid.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ElementMapsDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ElementMapsDataGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.MapType, Me.ExpansionColumn, Me.SourceFamilyType, Me.SourceID, Me.SourceParameterSet, Me.DestinationParameterSet, Me.DestinationID, Me.DestinationFamilyType, Me.SourceUniqueID, Me.DestinationUniqueID})
        Me.ElementMapsDataGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.ElementMapsDataGrid.Location = New System.Drawing.Point(745, 133)
        Me.ElementMapsDataGrid.Name = "ElementMapsDataGrid"
        Me.ElementMapsDataGrid.RowHeadersWidth = 20
        Me.ElementMapsDataGrid.Size = New System.Drawing.Size(624, 529)
        Me.ElementMapsDataGrid.TabIndex = 3
        '
        'MapType
        '
        Me.MapType.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.MapType.Frozen = True
        Me.MapType.HeaderText = "MapType"
        Me.MapType.Name = "MapType"
        Me.MapType.ReadOnly = True
        Me.MapType.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.MapType.Visible = False
        '
        'ExpansionColumn
        '
        Me.ExpansionColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.White
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ExpansionColumn.DefaultCellStyle = DataGridViewCellStyle1
        Me.ExpansionColumn.Frozen = True
        Me.ExpansionColumn.HeaderText = ""
        Me.ExpansionColumn.MinimumWidth = 30
        Me.ExpansionColumn.Name = "ExpansionColumn"
        Me.ExpansionColumn.ReadOnly = True
        Me.ExpansionColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ExpansionColumn.Width = 30
        '
        'SourceFamilyType
        '
        Me.SourceFamilyType.HeaderText = "[Category]->Family-Type"
        Me.SourceFamilyType.Name = "SourceFamilyType"
        Me.SourceFamilyType.ReadOnly = True
        Me.SourceFamilyType.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.SourceFamilyType.Width = 150
        '
        'SourceID
        '
        Me.SourceID.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.SourceID.HeaderText = "ElementID"
        Me.SourceID.Name = "SourceID"
        Me.SourceID.ReadOnly = True
        Me.SourceID.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.SourceID.Width = 62
        '
        'SourceParameterSet
        '
        Me.SourceParameterSet.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.SourceParameterSet.DividerWidth = 10
        Me.SourceParameterSet.HeaderText = "Parameter Set"
        Me.SourceParameterSet.Name = "SourceParameterSet"
        Me.SourceParameterSet.ReadOnly = True
        Me.SourceParameterSet.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.SourceParameterSet.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.SourceParameterSet.Width = 90
        '
        'DestinationParameterSet
        '
        Me.DestinationParameterSet.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.DestinationParameterSet.HeaderText = "Parameter Set"
        Me.DestinationParameterSet.Name = "DestinationParameterSet"
        Me.DestinationParameterSet.ReadOnly = True
        Me.DestinationParameterSet.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DestinationParameterSet.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DestinationParameterSet.Width = 80
        '
        'DestinationID
        '
        Me.DestinationID.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.DestinationID.HeaderText = "ElementID"
        Me.DestinationID.Name = "DestinationID"
        Me.DestinationID.ReadOnly = True
        Me.DestinationID.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DestinationID.Width = 62
        '
        'DestinationFamilyType
        '
        Me.DestinationFamilyType.HeaderText = "[Category]->Family-Type"
        Me.DestinationFamilyType.Name = "DestinationFamilyType"
        Me.DestinationFamilyType.ReadOnly = True
        Me.DestinationFamilyType.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DestinationFamilyType.Width = 150
        '
        'SourceUniqueID
        '
        Me.SourceUniqueID.HeaderText = "SourceUniqueID"
        Me.SourceUniqueID.Name = "SourceUniqueID"
        Me.SourceUniqueID.ReadOnly = True
        Me.SourceUniqueID.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.SourceUniqueID.Visible = False
        Me.SourceUniqueID.Width = 111
        '
        'DestinationUniqueID
        '
        Me.DestinationUniqueID.HeaderText = "DestinationUniqueID"
        Me.DestinationUniqueID.Name = "DestinationUniqueID"
        Me.DestinationUniqueID.ReadOnly = True
        Me.DestinationUniqueID.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DestinationUniqueID.Visible = False
        Me.DestinationUniqueID.Width = 130
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(29, 745)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(150, 13)
        Me.Label4.TabIndex = 32
        Me.Label4.Text = "© 2010-2016 Jordan Ellis"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(742, 117)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(82, 13)
        Me.Label5.TabIndex = 33
        Me.Label5.Text = "Source Element"
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(1250, 117)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(101, 13)
        Me.Label1.TabIndex = 34
        Me.Label1.Text = "Destination Element"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'ToolTip1
        '
        Me.ToolTip1.AutoPopDelay = 7000
        Me.ToolTip1.InitialDelay = 500
        Me.ToolTip1.ReshowDelay = 100
        Me.ToolTip1.Tag = ""
        '
        'RemoveSelectedLinksButton
        '
        Me.RemoveSelectedLinksButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RemoveSelectedLinksButton.Location = New System.Drawing.Point(745, 668)
        Me.RemoveSelectedLinksButton.Name = "RemoveSelectedLinksButton"
        Me.RemoveSelectedLinksButton.Size = New System.Drawing.Size(174, 23)
        Me.RemoveSelectedLinksButton.TabIndex = 35
        Me.RemoveSelectedLinksButton.Text = "Remove Selected Links"
        Me.ToolTip1.SetToolTip(Me.RemoveSelectedLinksButton, "This will remove the selected linked element maps including all parameter maps.")
        Me.RemoveSelectedLinksButton.UseVisualStyleBackColor = True
        '
        'UpdateSelectedElementsButton
        '
        Me.UpdateSelectedElementsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UpdateSelectedElementsButton.Location = New System.Drawing.Point(925, 668)
        Me.UpdateSelectedElementsButton.Name = "UpdateSelectedElementsButton"
        Me.UpdateSelectedElementsButton.Size = New System.Drawing.Size(270, 23)
        Me.UpdateSelectedElementsButton.TabIndex = 40
        Me.UpdateSelectedElementsButton.Text = "Update Parameters of Selected Elements"
        Me.ToolTip1.SetToolTip(Me.UpdateSelectedElementsButton, "This will copy parameter values from the source parameters listed to the destinat" &
        "ion parameters listed.")
        Me.UpdateSelectedElementsButton.UseVisualStyleBackColor = True
        '
        'AddElement1ParametersToSourceButton
        '
        Me.AddElement1ParametersToSourceButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AddElement1ParametersToSourceButton.Location = New System.Drawing.Point(506, 112)
        Me.AddElement1ParametersToSourceButton.Name = "AddElement1ParametersToSourceButton"
        Me.AddElement1ParametersToSourceButton.Size = New System.Drawing.Size(223, 23)
        Me.AddElement1ParametersToSourceButton.TabIndex = 47
        Me.AddElement1ParametersToSourceButton.Text = "Assign to Selected Sources ->"
        Me.ToolTip1.SetToolTip(Me.AddElement1ParametersToSourceButton, "Assigns the parameter list in the Element 1 column to the selected source element" &
        "s at the right")
        Me.AddElement1ParametersToSourceButton.UseVisualStyleBackColor = True
        '
        'AddElement2ParametersToDestinationButton
        '
        Me.AddElement2ParametersToDestinationButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AddElement2ParametersToDestinationButton.Location = New System.Drawing.Point(506, 141)
        Me.AddElement2ParametersToDestinationButton.Name = "AddElement2ParametersToDestinationButton"
        Me.AddElement2ParametersToDestinationButton.Size = New System.Drawing.Size(223, 23)
        Me.AddElement2ParametersToDestinationButton.TabIndex = 48
        Me.AddElement2ParametersToDestinationButton.Text = "Assign to Selected Destinations ->"
        Me.ToolTip1.SetToolTip(Me.AddElement2ParametersToDestinationButton, "Assigns the parameter list in the Element 1 column to the selected destination el" &
        "ements at the right")
        Me.AddElement2ParametersToDestinationButton.UseVisualStyleBackColor = True
        '
        'ShowLinkedElementsButton
        '
        Me.ShowLinkedElementsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ShowLinkedElementsButton.Location = New System.Drawing.Point(998, 698)
        Me.ShowLinkedElementsButton.Name = "ShowLinkedElementsButton"
        Me.ShowLinkedElementsButton.Size = New System.Drawing.Size(197, 23)
        Me.ShowLinkedElementsButton.TabIndex = 50
        Me.ShowLinkedElementsButton.Text = "Set Highlighted as Selection"
        Me.ToolTip1.SetToolTip(Me.ShowLinkedElementsButton, "The selected elements above will be set as the current Revit selection for easy v" &
        "iewing and finding.")
        Me.ShowLinkedElementsButton.UseVisualStyleBackColor = True
        '
        'CollapseAllButton
        '
        Me.CollapseAllButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CollapseAllButton.Font = New System.Drawing.Font("Arial Black", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CollapseAllButton.Location = New System.Drawing.Point(1339, 90)
        Me.CollapseAllButton.Name = "CollapseAllButton"
        Me.CollapseAllButton.Size = New System.Drawing.Size(30, 23)
        Me.CollapseAllButton.TabIndex = 58
        Me.CollapseAllButton.Text = "-"
        Me.ToolTip1.SetToolTip(Me.CollapseAllButton, "Collapse All")
        Me.CollapseAllButton.UseVisualStyleBackColor = True
        '
        'ExpandAllButton
        '
        Me.ExpandAllButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExpandAllButton.Font = New System.Drawing.Font("Arial Black", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ExpandAllButton.Location = New System.Drawing.Point(1302, 90)
        Me.ExpandAllButton.Name = "ExpandAllButton"
        Me.ExpandAllButton.Size = New System.Drawing.Size(30, 23)
        Me.ExpandAllButton.TabIndex = 57
        Me.ExpandAllButton.Text = "+"
        Me.ToolTip1.SetToolTip(Me.ExpandAllButton, "Expand All")
        Me.ExpandAllButton.UseVisualStyleBackColor = True
        '
        'ToggleAutoUpdatesButton
        '
        Me.ToggleAutoUpdatesButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ToggleAutoUpdatesButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ToggleAutoUpdatesButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToggleAutoUpdatesButton.Location = New System.Drawing.Point(1201, 698)
        Me.ToggleAutoUpdatesButton.Name = "ToggleAutoUpdatesButton"
        Me.ToggleAutoUpdatesButton.Size = New System.Drawing.Size(168, 23)
        Me.ToggleAutoUpdatesButton.TabIndex = 59
        Me.ToggleAutoUpdatesButton.Text = "Enable Auto-Sync"
        Me.ToolTip1.SetToolTip(Me.ToggleAutoUpdatesButton, "Enable auto-synchronization of element parameters for this session of Revit.")
        Me.ToggleAutoUpdatesButton.UseVisualStyleBackColor = False
        '
        'LanguageOptionsButton
        '
        Me.LanguageOptionsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LanguageOptionsButton.BackgroundImage = Global.Revit.GARRILOR.My.Resources.Resources.FlagsSmall
        Me.LanguageOptionsButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.LanguageOptionsButton.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LanguageOptionsButton.ForeColor = System.Drawing.Color.Black
        Me.LanguageOptionsButton.Location = New System.Drawing.Point(1195, 5)
        Me.LanguageOptionsButton.Name = "LanguageOptionsButton"
        Me.LanguageOptionsButton.Size = New System.Drawing.Size(110, 27)
        Me.LanguageOptionsButton.TabIndex = 69
        Me.ToolTip1.SetToolTip(Me.LanguageOptionsButton, "Language Options")
        Me.LanguageOptionsButton.UseVisualStyleBackColor = True
        '
        'SortParametersComboBox
        '
        Me.SortParametersComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SortParametersComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.SortParametersComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.SortParametersComboBox.FormattingEnabled = True
        Me.SortParametersComboBox.Location = New System.Drawing.Point(817, 92)
        Me.SortParametersComboBox.Name = "SortParametersComboBox"
        Me.SortParametersComboBox.Size = New System.Drawing.Size(175, 21)
        Me.SortParametersComboBox.Sorted = True
        Me.SortParametersComboBox.TabIndex = 41
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(742, 95)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(43, 13)
        Me.Label3.TabIndex = 42
        Me.Label3.Text = "Sort by:"
        '
        'SwapSourceAndDestinationButton
        '
        Me.SwapSourceAndDestinationButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SwapSourceAndDestinationButton.Location = New System.Drawing.Point(745, 698)
        Me.SwapSourceAndDestinationButton.Name = "SwapSourceAndDestinationButton"
        Me.SwapSourceAndDestinationButton.Size = New System.Drawing.Size(247, 23)
        Me.SwapSourceAndDestinationButton.TabIndex = 43
        Me.SwapSourceAndDestinationButton.Text = "Swap Selected Source and Destination"
        Me.SwapSourceAndDestinationButton.UseVisualStyleBackColor = True
        '
        'ProjectPathLabel
        '
        Me.ProjectPathLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ProjectPathLabel.AutoSize = True
        Me.ProjectPathLabel.Location = New System.Drawing.Point(269, 729)
        Me.ProjectPathLabel.Name = "ProjectPathLabel"
        Me.ProjectPathLabel.Size = New System.Drawing.Size(220, 13)
        Me.ProjectPathLabel.TabIndex = 45
        Me.ProjectPathLabel.Text = "Project Linked Parameter Settings Saved To:"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(742, 43)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(199, 13)
        Me.Label18.TabIndex = 46
        Me.Label18.Text = "LINKED ELEMENTS IN PROJECT"
        '
        'DeleteParamSetButton
        '
        Me.DeleteParamSetButton.Location = New System.Drawing.Point(123, 19)
        Me.DeleteParamSetButton.Name = "DeleteParamSetButton"
        Me.DeleteParamSetButton.Size = New System.Drawing.Size(107, 23)
        Me.DeleteParamSetButton.TabIndex = 49
        Me.DeleteParamSetButton.Text = "Delete Set"
        Me.DeleteParamSetButton.UseVisualStyleBackColor = True
        '
        'UpdateAllElementMapsButton
        '
        Me.UpdateAllElementMapsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UpdateAllElementMapsButton.Location = New System.Drawing.Point(1201, 667)
        Me.UpdateAllElementMapsButton.Name = "UpdateAllElementMapsButton"
        Me.UpdateAllElementMapsButton.Size = New System.Drawing.Size(168, 23)
        Me.UpdateAllElementMapsButton.TabIndex = 51
        Me.UpdateAllElementMapsButton.Text = "Update All Parameters"
        Me.UpdateAllElementMapsButton.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.DeleteParamSetButton)
        Me.GroupBox3.Controls.Add(Me.RemoveParamRowsButton)
        Me.GroupBox3.Location = New System.Drawing.Point(499, 580)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(238, 50)
        Me.GroupBox3.TabIndex = 52
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Set Tools"
        Me.GroupBox3.Visible = False
        '
        'EmptySetLabel
        '
        Me.EmptySetLabel.AutoSize = True
        Me.EmptySetLabel.BackColor = System.Drawing.Color.Transparent
        Me.EmptySetLabel.ForeColor = System.Drawing.Color.Red
        Me.EmptySetLabel.Location = New System.Drawing.Point(536, 235)
        Me.EmptySetLabel.Name = "EmptySetLabel"
        Me.EmptySetLabel.Size = New System.Drawing.Size(164, 78)
        Me.EmptySetLabel.TabIndex = 53
        Me.EmptySetLabel.Text = "No Parameters Links found in" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "current set." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Use the 'Edi" &
    "t Parameter Sets'" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "tab to define Parameter Links" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "to be applied to " & _
    "Linked Elements."
        Me.EmptySetLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.EmptySetLabel.Visible = False
        '
        'UnregisteredLabel
        '
        Me.UnregisteredLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.UnregisteredLabel.AutoSize = True
        Me.UnregisteredLabel.ForeColor = System.Drawing.Color.Red
        Me.UnregisteredLabel.Location = New System.Drawing.Point(72, 698)
        Me.UnregisteredLabel.Name = "UnregisteredLabel"
        Me.UnregisteredLabel.Size = New System.Drawing.Size(463, 13)
        Me.UnregisteredLabel.TabIndex = 54
        Me.UnregisteredLabel.Text = "Unlicensed version running in update-only mode.  Activate license to enable creat" &
    "ion and editing."
        Me.UnregisteredLabel.Visible = False
        '
        'ExpandDiscrepanciesButton
        '
        Me.ExpandDiscrepanciesButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExpandDiscrepanciesButton.Location = New System.Drawing.Point(1015, 90)
        Me.ExpandDiscrepanciesButton.Name = "ExpandDiscrepanciesButton"
        Me.ExpandDiscrepanciesButton.Size = New System.Drawing.Size(138, 23)
        Me.ExpandDiscrepanciesButton.TabIndex = 55
        Me.ExpandDiscrepanciesButton.Text = "Expand Discrepancies"
        Me.ExpandDiscrepanciesButton.UseVisualStyleBackColor = True
        '
        'ExpandSelectedButton
        '
        Me.ExpandSelectedButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExpandSelectedButton.Location = New System.Drawing.Point(1159, 90)
        Me.ExpandSelectedButton.Name = "ExpandSelectedButton"
        Me.ExpandSelectedButton.Size = New System.Drawing.Size(137, 23)
        Me.ExpandSelectedButton.TabIndex = 56
        Me.ExpandSelectedButton.Text = "Expand Selected"
        Me.ExpandSelectedButton.UseVisualStyleBackColor = True
        '
        'ViewUserGuideButton
        '
        Me.ViewUserGuideButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ViewUserGuideButton.FlatAppearance.BorderSize = 3
        Me.ViewUserGuideButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ViewUserGuideButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ViewUserGuideButton.ForeColor = System.Drawing.Color.Blue
        Me.ViewUserGuideButton.Location = New System.Drawing.Point(875, 5)
        Me.ViewUserGuideButton.Name = "ViewUserGuideButton"
        Me.ViewUserGuideButton.Size = New System.Drawing.Size(146, 27)
        Me.ViewUserGuideButton.TabIndex = 60
        Me.ViewUserGuideButton.Text = "VIEW USER GUIDE"
        Me.ViewUserGuideButton.UseVisualStyleBackColor = True
        Me.ViewUserGuideButton.Visible = False
        '
        'WatchVideoButton
        '
        Me.WatchVideoButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WatchVideoButton.FlatAppearance.BorderSize = 3
        Me.WatchVideoButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.WatchVideoButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WatchVideoButton.ForeColor = System.Drawing.Color.Blue
        Me.WatchVideoButton.Location = New System.Drawing.Point(1027, 5)
        Me.WatchVideoButton.Name = "WatchVideoButton"
        Me.WatchVideoButton.Size = New System.Drawing.Size(162, 27)
        Me.WatchVideoButton.TabIndex = 61
        Me.WatchVideoButton.Text = "WATCH DEMO VIDEO"
        Me.WatchVideoButton.UseVisualStyleBackColor = True
        '
        'ResetPathLinkLabel
        '
        Me.ResetPathLinkLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ResetPathLinkLabel.AutoSize = True
        Me.ResetPathLinkLabel.Location = New System.Drawing.Point(591, 712)
        Me.ResetPathLinkLabel.Name = "ResetPathLinkLabel"
        Me.ResetPathLinkLabel.Size = New System.Drawing.Size(60, 13)
        Me.ResetPathLinkLabel.TabIndex = 65
        Me.ResetPathLinkLabel.TabStop = True
        Me.ResetPathLinkLabel.Text = "Reset Path"
        '
        'ChangePathLinkLabel
        '
        Me.ChangePathLinkLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ChangePathLinkLabel.AutoSize = True
        Me.ChangePathLinkLabel.Location = New System.Drawing.Point(495, 712)
        Me.ChangePathLinkLabel.Name = "ChangePathLinkLabel"
        Me.ChangePathLinkLabel.Size = New System.Drawing.Size(69, 13)
        Me.ChangePathLinkLabel.TabIndex = 64
        Me.ChangePathLinkLabel.TabStop = True
        Me.ChangePathLinkLabel.Text = "Change Path"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar1.Location = New System.Drawing.Point(468, 746)
        Me.ProgressBar1.Margin = New System.Windows.Forms.Padding(2)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(821, 12)
        Me.ProgressBar1.TabIndex = 66
        '
        'ProgressTextBox
        '
        Me.ProgressTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ProgressTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ProgressTextBox.Location = New System.Drawing.Point(191, 746)
        Me.ProgressTextBox.Margin = New System.Windows.Forms.Padding(2)
        Me.ProgressTextBox.Name = "ProgressTextBox"
        Me.ProgressTextBox.Size = New System.Drawing.Size(271, 13)
        Me.ProgressTextBox.TabIndex = 68
        Me.ProgressTextBox.Text = "Idle..."
        Me.ProgressTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ParameterSetFilterComboBox
        '
        Me.ParameterSetFilterComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.ParameterSetFilterComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ParameterSetFilterComboBox.FormattingEnabled = True
        Me.ParameterSetFilterComboBox.Location = New System.Drawing.Point(875, 65)
        Me.ParameterSetFilterComboBox.Name = "ParameterSetFilterComboBox"
        Me.ParameterSetFilterComboBox.Size = New System.Drawing.Size(115, 21)
        Me.ParameterSetFilterComboBox.Sorted = True
        Me.ParameterSetFilterComboBox.TabIndex = 70
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(742, 68)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(102, 13)
        Me.Label36.TabIndex = 71
        Me.Label36.Text = "Filter Parameter Set:"
        '
        'CancelButton
        '
        Me.CancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelButton.Location = New System.Drawing.Point(1294, 736)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelButton.TabIndex = 75
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        Me.CancelButton.Visible = False
        '
        'PLink
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1381, 767)
        Me.Controls.Add(Me.AddElement2ParametersToDestinationButton)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.Label36)
        Me.Controls.Add(Me.AddElement1ParametersToSourceButton)
        Me.Controls.Add(Me.ParameterSetFilterComboBox)
        Me.Controls.Add(Me.SortParametersComboBox)
        Me.Controls.Add(Me.LanguageOptionsButton)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.ResetPathLinkLabel)
        Me.Controls.Add(Me.ChangePathLinkLabel)
        Me.Controls.Add(Me.WatchVideoButton)
        Me.Controls.Add(Me.ViewUserGuideButton)
        Me.Controls.Add(Me.ToggleAutoUpdatesButton)
        Me.Controls.Add(Me.SaveAsNewSetButton)
        Me.Controls.Add(Me.CreateAndSetCurrentButton)
        Me.Controls.Add(Me.ExpandAllButton)
        Me.Controls.Add(Me.CollapseAllButton)
        Me.Controls.Add(Me.ExpandSelectedButton)
        Me.Controls.Add(Me.ExpandDiscrepanciesButton)
        Me.Controls.Add(Me.UnregisteredLabel)
        Me.Controls.Add(Me.EmptySetLabel)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.UpdateAllElementMapsButton)
        Me.Controls.Add(Me.ShowLinkedElementsButton)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.ProjectPathLabel)
        Me.Controls.Add(Me.SwapSourceAndDestinationButton)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.UpdateSelectedElementsButton)
        Me.Controls.Add(Me.CurrentParamSetComboBox)
        Me.Controls.Add(Me.ParametersInSetDataGridView)
        Me.Controls.Add(Me.RemoveSelectedLinksButton)
        Me.Controls.Add(Me.ElementMapsDataGrid)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.ProgressTextBox)
        Me.Controls.Add(Me.FormSkin1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(1381, 727)
        Me.Name = "PLink"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Parameter Linker"
        Me.TransparencyKey = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(213, Byte), Integer))
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.ParameterMatchesDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        CType(Me.ParametersInSetDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ElementMapsDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
