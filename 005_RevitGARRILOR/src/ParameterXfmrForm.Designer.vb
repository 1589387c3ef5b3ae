Partial Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ParameterXfmrForm))
        Me.ItemListBox = New System.Windows.Forms.ListBox()
        Me.RadioButton_selecteditemsonly = New System.Windows.Forms.RadioButton()
        Me.RadioButton_sequential = New System.Windows.Forms.RadioButton()
        Me.RadioButton_value = New System.Windows.Forms.RadioButton()
        Me.RadioButton_contains = New System.Windows.Forms.RadioButton()
        Me.RadioButton_byname = New System.Windows.Forms.RadioButton()
        Me.RadioButton_entireproject = New System.Windows.Forms.RadioButton()
        Me.button_runvaluechanger = New System.Windows.Forms.Button()
        Me.ItemTypeGroup = New System.Windows.Forms.GroupBox()
        Me.CheckBoxUseElementTypes = New System.Windows.Forms.CheckBox()
        Me.TextBoxCategoryFilter = New System.Windows.Forms.TextBox()
        Me.PresetsComboBox = New System.Windows.Forms.ComboBox()
        Me.ManagePresetsButton = New System.Windows.Forms.Button()
        Me.SaveAsPresetButton = New System.Windows.Forms.Button()
        Me.ClearCategoriesButton = New System.Windows.Forms.Button()
        Me.RemoveCategoryFromListButton = New System.Windows.Forms.Button()
        Me.AddCategoryToListButton = New System.Windows.Forms.Button()
        Me.CategoriesToUseListBox = New System.Windows.Forms.ListBox()
        Me.PresetsRadioButton = New System.Windows.Forms.RadioButton()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.DisciplineComboBox = New System.Windows.Forms.ComboBox()
        Me.CategoryListBox = New System.Windows.Forms.ListBox()
        Me.OtherRadioButton = New System.Windows.Forms.RadioButton()
        Me.ParameterGroup = New System.Windows.Forms.GroupBox()
        Me.textbox_byname = New System.Windows.Forms.ComboBox()
        Me.ParamStatsButton = New System.Windows.Forms.Button()
        Me.ValueGroup = New System.Windows.Forms.GroupBox()
        Me.ComboBox_CopyFromParameter = New System.Windows.Forms.ComboBox()
        Me.CheckBoxCopyFromParameter = New System.Windows.Forms.CheckBox()
        Me.TextBox_replace = New System.Windows.Forms.ComboBox()
        Me.textbox_value = New System.Windows.Forms.ComboBox()
        Me.ContainsLabel = New System.Windows.Forms.Label()
        Me.CheckBox_FindReplace = New System.Windows.Forms.CheckBox()
        Me.SequenceGroup = New System.Windows.Forms.GroupBox()
        Me.textbox_useparamasprefix = New System.Windows.Forms.ComboBox()
        Me.TextBox_digits = New System.Windows.Forms.ComboBox()
        Me.CheckBox_useparamasprefix = New System.Windows.Forms.CheckBox()
        Me.textbox_prefix = New System.Windows.Forms.ComboBox()
        Me.textbox_startat = New System.Windows.Forms.ComboBox()
        Me.Label_digits = New System.Windows.Forms.Label()
        Me.Label_Maintain = New System.Windows.Forms.Label()
        Me.CheckBox_ForceZeros = New System.Windows.Forms.CheckBox()
        Me.CheckBox_Prefix = New System.Windows.Forms.CheckBox()
        Me.Label_StartAt = New System.Windows.Forms.Label()
        Me.Label_truefalse2 = New System.Windows.Forms.Label()
        Me.Label_truefalse = New System.Windows.Forms.Label()
        Me.SelectionGroup = New System.Windows.Forms.GroupBox()
        Me.CheckBoxExcludeCurrentModel = New System.Windows.Forms.CheckBox()
        Me.CheckedListBoxLinks = New System.Windows.Forms.CheckedListBox()
        Me.RadioButton_CurrentView = New System.Windows.Forms.RadioButton()
        Me.IncludeLinkedFilesCheckBox = New System.Windows.Forms.CheckBox()
        Me.ParameterLocationGroup = New System.Windows.Forms.GroupBox()
        Me.RadioButton_TypeOrInstance = New System.Windows.Forms.RadioButton()
        Me.RadioButton_TypeOnly = New System.Windows.Forms.RadioButton()
        Me.RadioButton_InstanceOnly = New System.Windows.Forms.RadioButton()
        Me.Label_listbox = New System.Windows.Forms.Label()
        Me.FilterSelectionButton = New System.Windows.Forms.Button()
        Me.FormSkin1 = New Skinner.FormSkin()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.RegisterButton = New System.Windows.Forms.Button()
        Me.ItemizeTypesCheckBox = New System.Windows.Forms.CheckBox()
        Me.RegLabel = New System.Windows.Forms.Label()
        Me.FilterByParamComboBox = New System.Windows.Forms.ComboBox()
        Me.FilterByValueTextBox = New System.Windows.Forms.TextBox()
        Me.FilterByParamGroupBox = New System.Windows.Forms.GroupBox()
        Me.FilterByTypeRadioButton = New System.Windows.Forms.RadioButton()
        Me.FilterByEitherRadioButton = New System.Windows.Forms.RadioButton()
        Me.FilterByInstanceRadioButton = New System.Windows.Forms.RadioButton()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.FilterByCompareTypeComboBox = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.FilterWholeSelectionButton = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.ImportHTMLElementsButton = New System.Windows.Forms.Button()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.ButtonMoveClosest = New System.Windows.Forms.Button()
        Me.CheckBoxMoveClosestMoveClosestGUID = New System.Windows.Forms.CheckBox()
        Me.CheckBoxMoveClosestZ = New System.Windows.Forms.CheckBox()
        Me.CheckBoxMoveClosestY = New System.Windows.Forms.CheckBox()
        Me.CheckBoxMoveClosestX = New System.Windows.Forms.CheckBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.ComboBoxMoveClosestUnits = New System.Windows.Forms.ComboBox()
        Me.TextBoxMoveClosestDistance = New System.Windows.Forms.TextBox()
        Me.ComboBoxMoveClosestModel = New System.Windows.Forms.ComboBox()
        Me.ComboBoxMoveClosestCategory = New System.Windows.Forms.ComboBox()
        Me.DeleteElementsButton = New System.Windows.Forms.Button()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.WriteParamFromXLButton = New System.Windows.Forms.Button()
        Me.ImportDataNotInFilterCheckBox = New System.Windows.Forms.CheckBox()
        Me.EnableParamCreateCheckBox = New System.Windows.Forms.CheckBox()
        Me.ImportLabel = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.MultiSchedLabel = New System.Windows.Forms.Label()
        Me.UseTemplateElementsButton = New System.Windows.Forms.Button()
        Me.UseNewCreationParametersRadioButton = New System.Windows.Forms.RadioButton()
        Me.ExportToCSVButton = New System.Windows.Forms.Button()
        Me.ExportToExcelButton = New System.Windows.Forms.Button()
        Me.ParamListSearchTextBox = New System.Windows.Forms.TextBox()
        Me.UseProjectPathCheckBox = New System.Windows.Forms.CheckBox()
        Me.SearchLabel = New System.Windows.Forms.Label()
        Me.ExportOneInstancePerTypeCheckBox = New System.Windows.Forms.CheckBox()
        Me.UseScheduledElementsButton = New System.Windows.Forms.Button()
        Me.TemplateBrowseButton = New System.Windows.Forms.Button()
        Me.TemplatePathTextBox = New System.Windows.Forms.TextBox()
        Me.EnableDataValidationCheckbox = New System.Windows.Forms.CheckBox()
        Me.ClearParamToUseButton = New System.Windows.Forms.Button()
        Me.EditExistingButton = New System.Windows.Forms.Button()
        Me.MoveUpButton = New System.Windows.Forms.Button()
        Me.ExportLabel = New System.Windows.Forms.Label()
        Me.MoveDownButton = New System.Windows.Forms.Button()
        Me.RemoveFromListButton = New System.Windows.Forms.Button()
        Me.AddToListButton = New System.Windows.Forms.Button()
        Me.ListBoxParamsToExport = New System.Windows.Forms.ListBox()
        Me.ListBoxParams = New System.Windows.Forms.ListBox()
        Me.ListBoxSchedules = New System.Windows.Forms.ListBox()
        Me.RadioButtonExistingFile = New System.Windows.Forms.RadioButton()
        Me.RadioButtonExistingTemplate = New System.Windows.Forms.RadioButton()
        Me.RadioButtonScheduledParams = New System.Windows.Forms.RadioButton()
        Me.RadioButtonSelectedParams = New System.Windows.Forms.RadioButton()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.ButtonRecalcLocations = New System.Windows.Forms.Button()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.CreateNewTypesCheckBox = New System.Windows.Forms.CheckBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.ComboBoxTransfer2Parameter = New System.Windows.Forms.ComboBox()
        Me.ComboBoxTransferFromParameter = New System.Windows.Forms.ComboBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.RadioButtonHorizontal = New System.Windows.Forms.RadioButton()
        Me.RadioButtonVertical = New System.Windows.Forms.RadioButton()
        Me.CheckBoxDeleteSourceElements = New System.Windows.Forms.CheckBox()
        Me.ButtonCreateAtLocations = New System.Windows.Forms.Button()
        Me.ButtonSaveAsPresetCreate = New System.Windows.Forms.Button()
        Me.ButtonRemoveFamilyTypes = New System.Windows.Forms.Button()
        Me.ButtonManagePresetCreate = New System.Windows.Forms.Button()
        Me.ListBoxFamilyTypesToCreate = New System.Windows.Forms.ListBox()
        Me.ButtonAddToCreate = New System.Windows.Forms.Button()
        Me.ComboBoxPresetCreate = New System.Windows.Forms.ComboBox()
        Me.LabelFamilyType = New System.Windows.Forms.Label()
        Me.ComboBoxFamilyType = New System.Windows.Forms.ComboBox()
        Me.ComboBoxCategory = New System.Windows.Forms.ComboBox()
        Me.RadioButtonPresetCreate = New System.Windows.Forms.RadioButton()
        Me.RadioButtonCategorySelect = New System.Windows.Forms.RadioButton()
        Me.GroupBoxLocationOffset = New System.Windows.Forms.GroupBox()
        Me.TextBoxAngleOffset = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ComboBoxOffsetUnits = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.TextBoxZOffset = New System.Windows.Forms.TextBox()
        Me.TextBoxYOffset = New System.Windows.Forms.TextBox()
        Me.TextBoxXOffset = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.CheckBoxRelativeOffset = New System.Windows.Forms.CheckBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.ComboBoxGeometryToUse = New System.Windows.Forms.ComboBox()
        Me.LabelGeometryToUse = New System.Windows.Forms.Label()
        Me.GroupBoxPlacementOptions = New System.Windows.Forms.GroupBox()
        Me.Z_DnCheckBox = New System.Windows.Forms.CheckBox()
        Me.RadioButtonClosestWall = New System.Windows.Forms.RadioButton()
        Me.RadioButtonPerimeter = New System.Windows.Forms.RadioButton()
        Me.Z_UpCheckBox = New System.Windows.Forms.CheckBox()
        Me.RadioButtonDirection = New System.Windows.Forms.RadioButton()
        Me.RightCheckBox = New System.Windows.Forms.CheckBox()
        Me.DownCheckBox = New System.Windows.Forms.CheckBox()
        Me.UpCheckBox = New System.Windows.Forms.CheckBox()
        Me.LeftCheckBox = New System.Windows.Forms.CheckBox()
        Me.RadioButtonRayCast = New System.Windows.Forms.RadioButton()
        Me.RadioButtonSamePlace = New System.Windows.Forms.RadioButton()
        Me.GroupBoxPerimeter = New System.Windows.Forms.GroupBox()
        Me.ComboBoxFromCornerUnits = New System.Windows.Forms.ComboBox()
        Me.CheckBoxAlongPath = New System.Windows.Forms.CheckBox()
        Me.CheckBoxAtPatheEnd = New System.Windows.Forms.CheckBox()
        Me.TextBoxDeviceSpacing = New System.Windows.Forms.TextBox()
        Me.CheckBoxAtPathStart = New System.Windows.Forms.CheckBox()
        Me.LabelAlongPath1 = New System.Windows.Forms.Label()
        Me.ComboBoxIntervalUnits = New System.Windows.Forms.ComboBox()
        Me.LabelAlongPath2 = New System.Windows.Forms.Label()
        Me.TextBoxMinDistanceFromCorners = New System.Windows.Forms.TextBox()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.ClashViewButton = New System.Windows.Forms.Button()
        Me.ModelExportButton = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.SelectAllButton = New System.Windows.Forms.Button()
        Me.SelectNoneButton = New System.Windows.Forms.Button()
        Me.PurgeButton = New System.Windows.Forms.Button()
        Me.PurgeItemsListBox = New System.Windows.Forms.CheckedListBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.ParallelProcessesCountTextBox = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.AdditionalProgressLabel = New System.Windows.Forms.Label()
        Me.AdditionalToolsCancelButton = New System.Windows.Forms.Button()
        Me.AdditionalToolsProgressBar = New System.Windows.Forms.ProgressBar()
        Me.ListOfRevisedSheetsButton = New System.Windows.Forms.Button()
        Me.ButtonExportLocations = New System.Windows.Forms.Button()
        Me.ButtonImportLocations = New System.Windows.Forms.Button()
        Me.FinishedLabel = New System.Windows.Forms.Label()
        Me.ExcelCancelButton = New System.Windows.Forms.Button()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.ItemCountLabel = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.LanguageOptionsButton = New System.Windows.Forms.Button()
        Me.ButtonCheckAll = New System.Windows.Forms.Button()
        Me.ButtonCheckNone = New System.Windows.Forms.Button()
        Me.ButtonCoordintateIn3D = New System.Windows.Forms.Button()
        Me.CheckClashesButton = New System.Windows.Forms.Button()
        Me.ViewUserGuideButton = New System.Windows.Forms.Button()
        Me.DataGridViewLocations = New System.Windows.Forms.DataGridView()
        Me.LocationType = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.SourceElement = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StartPoint = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.EndPoint = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Rotation = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CenterPoint = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StartTangent = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.EndTangent = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CurvePointsList = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Radius = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.EllipseRadiusX = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.EllipseRadiusY = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SourceDocument = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LabelLocations = New System.Windows.Forms.Label()
        Me.TreeViewFamilyAndTypes = New System.Windows.Forms.TreeView()
        Me.WatchVideoButton = New System.Windows.Forms.Button()
        Me.ButtonColorTimer = New System.Windows.Forms.Timer(Me.components)
        Me.ItemTypeGroup.SuspendLayout()
        Me.ParameterGroup.SuspendLayout()
        Me.ValueGroup.SuspendLayout()
        Me.SequenceGroup.SuspendLayout()
        Me.SelectionGroup.SuspendLayout()
        Me.ParameterLocationGroup.SuspendLayout()
        Me.FilterByParamGroupBox.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBoxLocationOffset.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBoxPlacementOptions.SuspendLayout()
        Me.GroupBoxPerimeter.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.DataGridViewLocations, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ItemListBox
        '
        Me.ItemListBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ItemListBox.FormattingEnabled = True
        Me.ItemListBox.Location = New System.Drawing.Point(562, 65)
        Me.ItemListBox.Name = "ItemListBox"
        Me.ItemListBox.ScrollAlwaysVisible = True
        Me.ItemListBox.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.ItemListBox.Size = New System.Drawing.Size(375, 537)
        Me.ItemListBox.Sorted = True
        Me.ItemListBox.TabIndex = 2
        Me.ItemListBox.Visible = False
        '
        'RadioButton_selecteditemsonly
        '
        Me.RadioButton_selecteditemsonly.AutoSize = True
        Me.RadioButton_selecteditemsonly.Checked = True
        Me.RadioButton_selecteditemsonly.Location = New System.Drawing.Point(22, 64)
        Me.RadioButton_selecteditemsonly.Name = "RadioButton_selecteditemsonly"
        Me.RadioButton_selecteditemsonly.Size = New System.Drawing.Size(95, 17)
        Me.RadioButton_selecteditemsonly.TabIndex = 0
        Me.RadioButton_selecteditemsonly.TabStop = True
        Me.RadioButton_selecteditemsonly.Text = "Selected Items"
        Me.RadioButton_selecteditemsonly.UseVisualStyleBackColor = True
        '
        'RadioButton_sequential
        '
        Me.RadioButton_sequential.AutoSize = True
        Me.RadioButton_sequential.Location = New System.Drawing.Point(18, 111)
        Me.RadioButton_sequential.Name = "RadioButton_sequential"
        Me.RadioButton_sequential.Size = New System.Drawing.Size(78, 17)
        Me.RadioButton_sequential.TabIndex = 1
        Me.RadioButton_sequential.TabStop = True
        Me.RadioButton_sequential.Text = "Sequential:"
        Me.RadioButton_sequential.UseVisualStyleBackColor = True
        '
        'RadioButton_value
        '
        Me.RadioButton_value.AutoSize = True
        Me.RadioButton_value.Checked = True
        Me.RadioButton_value.Location = New System.Drawing.Point(18, 22)
        Me.RadioButton_value.Name = "RadioButton_value"
        Me.RadioButton_value.Size = New System.Drawing.Size(55, 17)
        Me.RadioButton_value.TabIndex = 0
        Me.RadioButton_value.TabStop = True
        Me.RadioButton_value.Text = "Value:"
        Me.RadioButton_value.UseVisualStyleBackColor = True
        '
        'RadioButton_contains
        '
        Me.RadioButton_contains.AutoSize = True
        Me.RadioButton_contains.Location = New System.Drawing.Point(107, 19)
        Me.RadioButton_contains.Name = "RadioButton_contains"
        Me.RadioButton_contains.Size = New System.Drawing.Size(69, 17)
        Me.RadioButton_contains.TabIndex = 1
        Me.RadioButton_contains.Text = "Contains:"
        Me.RadioButton_contains.UseVisualStyleBackColor = True
        '
        'RadioButton_byname
        '
        Me.RadioButton_byname.AutoSize = True
        Me.RadioButton_byname.Checked = True
        Me.RadioButton_byname.Location = New System.Drawing.Point(20, 19)
        Me.RadioButton_byname.Name = "RadioButton_byname"
        Me.RadioButton_byname.Size = New System.Drawing.Size(71, 17)
        Me.RadioButton_byname.TabIndex = 0
        Me.RadioButton_byname.TabStop = True
        Me.RadioButton_byname.Text = "By Name:"
        Me.RadioButton_byname.UseVisualStyleBackColor = True
        '
        'RadioButton_entireproject
        '
        Me.RadioButton_entireproject.AutoSize = True
        Me.RadioButton_entireproject.Location = New System.Drawing.Point(22, 19)
        Me.RadioButton_entireproject.Name = "RadioButton_entireproject"
        Me.RadioButton_entireproject.Size = New System.Drawing.Size(88, 17)
        Me.RadioButton_entireproject.TabIndex = 1
        Me.RadioButton_entireproject.Text = "Entire Project"
        Me.RadioButton_entireproject.UseVisualStyleBackColor = True
        '
        'button_runvaluechanger
        '
        Me.button_runvaluechanger.BackColor = System.Drawing.Color.White
        Me.button_runvaluechanger.Location = New System.Drawing.Point(307, 354)
        Me.button_runvaluechanger.Name = "button_runvaluechanger"
        Me.button_runvaluechanger.Size = New System.Drawing.Size(150, 23)
        Me.button_runvaluechanger.TabIndex = 7
        Me.button_runvaluechanger.Text = "Modify Parameters"
        Me.ToolTip1.SetToolTip(Me.button_runvaluechanger, "Does not modify elements in linked models.")
        Me.button_runvaluechanger.UseVisualStyleBackColor = True
        '
        'ItemTypeGroup
        '
        Me.ItemTypeGroup.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ItemTypeGroup.Controls.Add(Me.CheckBoxUseElementTypes)
        Me.ItemTypeGroup.Controls.Add(Me.TextBoxCategoryFilter)
        Me.ItemTypeGroup.Controls.Add(Me.PresetsComboBox)
        Me.ItemTypeGroup.Controls.Add(Me.ManagePresetsButton)
        Me.ItemTypeGroup.Controls.Add(Me.SaveAsPresetButton)
        Me.ItemTypeGroup.Controls.Add(Me.ClearCategoriesButton)
        Me.ItemTypeGroup.Controls.Add(Me.RemoveCategoryFromListButton)
        Me.ItemTypeGroup.Controls.Add(Me.AddCategoryToListButton)
        Me.ItemTypeGroup.Controls.Add(Me.CategoriesToUseListBox)
        Me.ItemTypeGroup.Controls.Add(Me.PresetsRadioButton)
        Me.ItemTypeGroup.Controls.Add(Me.Label3)
        Me.ItemTypeGroup.Controls.Add(Me.DisciplineComboBox)
        Me.ItemTypeGroup.Controls.Add(Me.CategoryListBox)
        Me.ItemTypeGroup.Controls.Add(Me.OtherRadioButton)
        Me.ItemTypeGroup.Location = New System.Drawing.Point(6, 101)
        Me.ItemTypeGroup.Name = "ItemTypeGroup"
        Me.ItemTypeGroup.Size = New System.Drawing.Size(480, 358)
        Me.ItemTypeGroup.TabIndex = 1
        Me.ItemTypeGroup.TabStop = False
        Me.ItemTypeGroup.Text = "Filter Categories:"
        '
        'CheckBoxUseElementTypes
        '
        Me.CheckBoxUseElementTypes.AutoSize = True
        Me.CheckBoxUseElementTypes.Location = New System.Drawing.Point(125, 16)
        Me.CheckBoxUseElementTypes.Name = "CheckBoxUseElementTypes"
        Me.CheckBoxUseElementTypes.Size = New System.Drawing.Size(253, 17)
        Me.CheckBoxUseElementTypes.TabIndex = 46
        Me.CheckBoxUseElementTypes.Text = "Filter for Element Types and not Model Elements"
        Me.ToolTip1.SetToolTip(Me.CheckBoxUseElementTypes, "This will give access to element type settings not normally visible.  This is not " &
        "for editing type parameters of elements which can be done without this setting. ")
        Me.CheckBoxUseElementTypes.UseVisualStyleBackColor = True
        '
        'TextBoxCategoryFilter
        '
        Me.TextBoxCategoryFilter.Enabled = False
        Me.TextBoxCategoryFilter.Location = New System.Drawing.Point(232, 68)
        Me.TextBoxCategoryFilter.Name = "TextBoxCategoryFilter"
        Me.TextBoxCategoryFilter.Size = New System.Drawing.Size(132, 20)
        Me.TextBoxCategoryFilter.TabIndex = 23
        Me.TextBoxCategoryFilter.TabStop = False
        '
        'PresetsComboBox
        '
        Me.PresetsComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.PresetsComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.PresetsComboBox.DropDownWidth = 200
        Me.PresetsComboBox.FormattingEnabled = True
        Me.PresetsComboBox.Items.AddRange(New Object() {"All Items", "All Items (Non-system)", "Views", "Sheets", "____________________________________________", "Plumbing Fixtures", "Mechanical Equipment", "Mechanical Equip w/Elec Connectors", "Spaces", "Air Terminals", "____________________________________________", "Electrical Equipment", "Electrical Fixtures", "Lighting Fixtures", "Lighting Devices", "Circuits"})
        Me.PresetsComboBox.Location = New System.Drawing.Point(125, 38)
        Me.PresetsComboBox.Name = "PresetsComboBox"
        Me.PresetsComboBox.Size = New System.Drawing.Size(202, 21)
        Me.PresetsComboBox.TabIndex = 37
        Me.PresetsComboBox.Text = "All Items"
        '
        'ManagePresetsButton
        '
        Me.ManagePresetsButton.Location = New System.Drawing.Point(333, 36)
        Me.ManagePresetsButton.Name = "ManagePresetsButton"
        Me.ManagePresetsButton.Size = New System.Drawing.Size(141, 23)
        Me.ManagePresetsButton.TabIndex = 44
        Me.ManagePresetsButton.Text = "Manage Presets"
        Me.ManagePresetsButton.UseVisualStyleBackColor = True
        '
        'SaveAsPresetButton
        '
        Me.SaveAsPresetButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.SaveAsPresetButton.Enabled = False
        Me.SaveAsPresetButton.Location = New System.Drawing.Point(232, 326)
        Me.SaveAsPresetButton.Name = "SaveAsPresetButton"
        Me.SaveAsPresetButton.Size = New System.Drawing.Size(159, 23)
        Me.SaveAsPresetButton.TabIndex = 43
        Me.SaveAsPresetButton.Text = "Save As Preset"
        Me.SaveAsPresetButton.UseVisualStyleBackColor = True
        '
        'ClearCategoriesButton
        '
        Me.ClearCategoriesButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ClearCategoriesButton.Enabled = False
        Me.ClearCategoriesButton.Location = New System.Drawing.Point(411, 326)
        Me.ClearCategoriesButton.Name = "ClearCategoriesButton"
        Me.ClearCategoriesButton.Size = New System.Drawing.Size(63, 23)
        Me.ClearCategoriesButton.TabIndex = 42
        Me.ClearCategoriesButton.TabStop = False
        Me.ClearCategoriesButton.Text = "Clear"
        Me.ClearCategoriesButton.UseVisualStyleBackColor = True
        '
        'RemoveCategoryFromListButton
        '
        Me.RemoveCategoryFromListButton.Enabled = False
        Me.RemoveCategoryFromListButton.Location = New System.Drawing.Point(231, 190)
        Me.RemoveCategoryFromListButton.Name = "RemoveCategoryFromListButton"
        Me.RemoveCategoryFromListButton.Size = New System.Drawing.Size(33, 23)
        Me.RemoveCategoryFromListButton.TabIndex = 41
        Me.RemoveCategoryFromListButton.TabStop = False
        Me.RemoveCategoryFromListButton.Text = "<<"
        Me.RemoveCategoryFromListButton.UseVisualStyleBackColor = True
        '
        'AddCategoryToListButton
        '
        Me.AddCategoryToListButton.Enabled = False
        Me.AddCategoryToListButton.Location = New System.Drawing.Point(231, 161)
        Me.AddCategoryToListButton.Name = "AddCategoryToListButton"
        Me.AddCategoryToListButton.Size = New System.Drawing.Size(33, 23)
        Me.AddCategoryToListButton.TabIndex = 40
        Me.AddCategoryToListButton.TabStop = False
        Me.AddCategoryToListButton.Text = ">>"
        Me.AddCategoryToListButton.UseVisualStyleBackColor = True
        '
        'CategoriesToUseListBox
        '
        Me.CategoriesToUseListBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CategoriesToUseListBox.Enabled = False
        Me.CategoriesToUseListBox.FormattingEnabled = True
        Me.CategoriesToUseListBox.HorizontalScrollbar = True
        Me.CategoriesToUseListBox.Location = New System.Drawing.Point(274, 93)
        Me.CategoriesToUseListBox.Name = "CategoriesToUseListBox"
        Me.CategoriesToUseListBox.Size = New System.Drawing.Size(200, 212)
        Me.CategoriesToUseListBox.Sorted = True
        Me.CategoriesToUseListBox.TabIndex = 39
        Me.CategoriesToUseListBox.TabStop = False
        '
        'PresetsRadioButton
        '
        Me.PresetsRadioButton.AutoSize = True
        Me.PresetsRadioButton.Checked = True
        Me.PresetsRadioButton.Location = New System.Drawing.Point(22, 39)
        Me.PresetsRadioButton.Name = "PresetsRadioButton"
        Me.PresetsRadioButton.Size = New System.Drawing.Size(60, 17)
        Me.PresetsRadioButton.TabIndex = 38
        Me.PresetsRadioButton.TabStop = True
        Me.PresetsRadioButton.Text = "Presets"
        Me.PresetsRadioButton.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(171, 72)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(44, 13)
        Me.Label3.TabIndex = 25
        Me.Label3.Text = "Search:"
        '
        'DisciplineComboBox
        '
        Me.DisciplineComboBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DisciplineComboBox.Enabled = False
        Me.DisciplineComboBox.FormattingEnabled = True
        Me.DisciplineComboBox.Location = New System.Drawing.Point(84, 328)
        Me.DisciplineComboBox.Name = "DisciplineComboBox"
        Me.DisciplineComboBox.Size = New System.Drawing.Size(123, 21)
        Me.DisciplineComboBox.TabIndex = Yearnum
        Me.DisciplineComboBox.TabStop = False
        Me.DisciplineComboBox.Visible = False
        '
        'CategoryListBox
        '
        Me.CategoryListBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CategoryListBox.Enabled = False
        Me.CategoryListBox.FormattingEnabled = True
        Me.CategoryListBox.HorizontalScrollbar = True
        Me.CategoryListBox.Location = New System.Drawing.Point(41, 93)
        Me.CategoryListBox.Name = "CategoryListBox"
        Me.CategoryListBox.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.CategoryListBox.Size = New System.Drawing.Size(177, 212)
        Me.CategoryListBox.Sorted = True
        Me.CategoryListBox.TabIndex = 16
        Me.CategoryListBox.TabStop = False
        '
        'OtherRadioButton
        '
        Me.OtherRadioButton.AutoSize = True
        Me.OtherRadioButton.Location = New System.Drawing.Point(22, 69)
        Me.OtherRadioButton.Name = "OtherRadioButton"
        Me.OtherRadioButton.Size = New System.Drawing.Size(85, 17)
        Me.OtherRadioButton.TabIndex = 13
        Me.OtherRadioButton.Text = "Custom Filter"
        Me.OtherRadioButton.UseVisualStyleBackColor = True
        '
        'ParameterGroup
        '
        Me.ParameterGroup.Controls.Add(Me.textbox_byname)
        Me.ParameterGroup.Controls.Add(Me.RadioButton_byname)
        Me.ParameterGroup.Controls.Add(Me.RadioButton_contains)
        Me.ParameterGroup.Location = New System.Drawing.Point(6, 6)
        Me.ParameterGroup.Name = "ParameterGroup"
        Me.ParameterGroup.Size = New System.Drawing.Size(451, 45)
        Me.ParameterGroup.TabIndex = 4
        Me.ParameterGroup.TabStop = False
        Me.ParameterGroup.Text = "Parameter to Change:"
        '
        'textbox_byname
        '
        Me.textbox_byname.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.textbox_byname.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.textbox_byname.FormattingEnabled = True
        Me.textbox_byname.Location = New System.Drawing.Point(192, 15)
        Me.textbox_byname.Name = "textbox_byname"
        Me.textbox_byname.Size = New System.Drawing.Size(157, 21)
        Me.textbox_byname.Sorted = True
        Me.textbox_byname.TabIndex = 10
        '
        'ParamStatsButton
        '
        Me.ParamStatsButton.Location = New System.Drawing.Point(301, 16)
        Me.ParamStatsButton.Name = "ParamStatsButton"
        Me.ParamStatsButton.Size = New System.Drawing.Size(144, 20)
        Me.ParamStatsButton.TabIndex = 7
        Me.ParamStatsButton.Text = "Parameter Statistics"
        Me.ParamStatsButton.UseVisualStyleBackColor = True
        '
        'ValueGroup
        '
        Me.ValueGroup.Controls.Add(Me.ComboBox_CopyFromParameter)
        Me.ValueGroup.Controls.Add(Me.CheckBoxCopyFromParameter)
        Me.ValueGroup.Controls.Add(Me.TextBox_replace)
        Me.ValueGroup.Controls.Add(Me.textbox_value)
        Me.ValueGroup.Controls.Add(Me.ContainsLabel)
        Me.ValueGroup.Controls.Add(Me.CheckBox_FindReplace)
        Me.ValueGroup.Controls.Add(Me.RadioButton_value)
        Me.ValueGroup.Controls.Add(Me.SequenceGroup)
        Me.ValueGroup.Controls.Add(Me.RadioButton_sequential)
        Me.ValueGroup.Controls.Add(Me.Label_truefalse2)
        Me.ValueGroup.Controls.Add(Me.Label_truefalse)
        Me.ValueGroup.Location = New System.Drawing.Point(6, 109)
        Me.ValueGroup.Name = "ValueGroup"
        Me.ValueGroup.Size = New System.Drawing.Size(451, 239)
        Me.ValueGroup.TabIndex = 5
        Me.ValueGroup.TabStop = False
        Me.ValueGroup.Text = "Value:"
        '
        'ComboBox_CopyFromParameter
        '
        Me.ComboBox_CopyFromParameter.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.ComboBox_CopyFromParameter.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboBox_CopyFromParameter.FormattingEnabled = True
        Me.ComboBox_CopyFromParameter.Location = New System.Drawing.Point(202, 78)
        Me.ComboBox_CopyFromParameter.Name = "ComboBox_CopyFromParameter"
        Me.ComboBox_CopyFromParameter.Size = New System.Drawing.Size(198, 21)
        Me.ComboBox_CopyFromParameter.Sorted = True
        Me.ComboBox_CopyFromParameter.TabIndex = 38
        Me.ComboBox_CopyFromParameter.Visible = False
        '
        'CheckBoxCopyFromParameter
        '
        Me.CheckBoxCopyFromParameter.AutoSize = True
        Me.CheckBoxCopyFromParameter.Location = New System.Drawing.Point(36, 80)
        Me.CheckBoxCopyFromParameter.Name = "CheckBoxCopyFromParameter"
        Me.CheckBoxCopyFromParameter.Size = New System.Drawing.Size(127, 17)
        Me.CheckBoxCopyFromParameter.TabIndex = 37
        Me.CheckBoxCopyFromParameter.Text = "Copy from Parameter:"
        Me.CheckBoxCopyFromParameter.UseVisualStyleBackColor = True
        '
        'TextBox_replace
        '
        Me.TextBox_replace.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.TextBox_replace.FormattingEnabled = True
        Me.TextBox_replace.Location = New System.Drawing.Point(265, 51)
        Me.TextBox_replace.Name = "TextBox_replace"
        Me.TextBox_replace.Size = New System.Drawing.Size(135, 21)
        Me.TextBox_replace.Sorted = True
        Me.TextBox_replace.TabIndex = 33
        Me.TextBox_replace.Visible = False
        '
        'textbox_value
        '
        Me.textbox_value.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.textbox_value.FormattingEnabled = True
        Me.textbox_value.Location = New System.Drawing.Point(84, 21)
        Me.textbox_value.Name = "textbox_value"
        Me.textbox_value.Size = New System.Drawing.Size(112, 21)
        Me.textbox_value.Sorted = True
        Me.textbox_value.TabIndex = 11
        '
        'ContainsLabel
        '
        Me.ContainsLabel.AutoSize = True
        Me.ContainsLabel.Location = New System.Drawing.Point(33, Yearnum)
        Me.ContainsLabel.Name = "ContainsLabel"
        Me.ContainsLabel.Size = New System.Drawing.Size(51, 13)
        Me.ContainsLabel.TabIndex = 29
        Me.ContainsLabel.Text = "Contains:"
        Me.ContainsLabel.Visible = False
        '
        'CheckBox_FindReplace
        '
        Me.CheckBox_FindReplace.AutoSize = True
        Me.CheckBox_FindReplace.Location = New System.Drawing.Point(36, 53)
        Me.CheckBox_FindReplace.Name = "CheckBox_FindReplace"
        Me.CheckBox_FindReplace.Size = New System.Drawing.Size(203, 17)
        Me.CheckBox_FindReplace.TabIndex = 31
        Me.CheckBox_FindReplace.Text = "Find (value above) and Replace with:"
        Me.CheckBox_FindReplace.UseVisualStyleBackColor = True
        '
        'SequenceGroup
        '
        Me.SequenceGroup.Controls.Add(Me.textbox_useparamasprefix)
        Me.SequenceGroup.Controls.Add(Me.TextBox_digits)
        Me.SequenceGroup.Controls.Add(Me.CheckBox_useparamasprefix)
        Me.SequenceGroup.Controls.Add(Me.textbox_prefix)
        Me.SequenceGroup.Controls.Add(Me.textbox_startat)
        Me.SequenceGroup.Controls.Add(Me.Label_digits)
        Me.SequenceGroup.Controls.Add(Me.Label_Maintain)
        Me.SequenceGroup.Controls.Add(Me.CheckBox_ForceZeros)
        Me.SequenceGroup.Controls.Add(Me.CheckBox_Prefix)
        Me.SequenceGroup.Controls.Add(Me.Label_StartAt)
        Me.SequenceGroup.Location = New System.Drawing.Point(15, 133)
        Me.SequenceGroup.Name = "SequenceGroup"
        Me.SequenceGroup.Size = New System.Drawing.Size(430, 97)
        Me.SequenceGroup.TabIndex = 6
        Me.SequenceGroup.TabStop = False
        Me.SequenceGroup.Text = "Sequence"
        Me.SequenceGroup.Visible = False
        '
        'textbox_useparamasprefix
        '
        Me.textbox_useparamasprefix.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.textbox_useparamasprefix.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.textbox_useparamasprefix.FormattingEnabled = True
        Me.textbox_useparamasprefix.Location = New System.Drawing.Point(215, 66)
        Me.textbox_useparamasprefix.Name = "textbox_useparamasprefix"
        Me.textbox_useparamasprefix.Size = New System.Drawing.Size(158, 21)
        Me.textbox_useparamasprefix.Sorted = True
        Me.textbox_useparamasprefix.TabIndex = 35
        Me.textbox_useparamasprefix.Visible = False
        '
        'TextBox_digits
        '
        Me.TextBox_digits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.TextBox_digits.FormattingEnabled = True
        Me.TextBox_digits.Location = New System.Drawing.Point(333, 16)
        Me.TextBox_digits.Name = "TextBox_digits"
        Me.TextBox_digits.Size = New System.Drawing.Size(21, 21)
        Me.TextBox_digits.Sorted = True
        Me.TextBox_digits.TabIndex = 36
        Me.TextBox_digits.Text = "2"
        Me.TextBox_digits.Visible = False
        '
        'CheckBox_useparamasprefix
        '
        Me.CheckBox_useparamasprefix.AutoSize = True
        Me.CheckBox_useparamasprefix.Location = New System.Drawing.Point(13, 69)
        Me.CheckBox_useparamasprefix.Name = "CheckBox_useparamasprefix"
        Me.CheckBox_useparamasprefix.Size = New System.Drawing.Size(177, 17)
        Me.CheckBox_useparamasprefix.TabIndex = 16
        Me.CheckBox_useparamasprefix.Text = "Include Parameter before Prefix:"
        Me.CheckBox_useparamasprefix.UseVisualStyleBackColor = True
        '
        'textbox_prefix
        '
        Me.textbox_prefix.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.textbox_prefix.FormattingEnabled = True
        Me.textbox_prefix.Location = New System.Drawing.Point(80, 42)
        Me.textbox_prefix.Name = "textbox_prefix"
        Me.textbox_prefix.Size = New System.Drawing.Size(46, 21)
        Me.textbox_prefix.Sorted = True
        Me.textbox_prefix.TabIndex = 34
        Me.textbox_prefix.Visible = False
        '
        'textbox_startat
        '
        Me.textbox_startat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.textbox_startat.FormattingEnabled = True
        Me.textbox_startat.Location = New System.Drawing.Point(80, 16)
        Me.textbox_startat.Name = "textbox_startat"
        Me.textbox_startat.Size = New System.Drawing.Size(46, 21)
        Me.textbox_startat.Sorted = True
        Me.textbox_startat.TabIndex = 33
        Me.textbox_startat.Text = "1"
        '
        'Label_digits
        '
        Me.Label_digits.AutoSize = True
        Me.Label_digits.Location = New System.Drawing.Point(360, 19)
        Me.Label_digits.Name = "Label_digits"
        Me.Label_digits.Size = New System.Drawing.Size(31, 13)
        Me.Label_digits.TabIndex = 20
        Me.Label_digits.Text = "digits"
        Me.Label_digits.Visible = False
        '
        'Label_Maintain
        '
        Me.Label_Maintain.AutoSize = True
        Me.Label_Maintain.Location = New System.Drawing.Point(280, 19)
        Me.Label_Maintain.Name = "Label_Maintain"
        Me.Label_Maintain.Size = New System.Drawing.Size(47, 13)
        Me.Label_Maintain.TabIndex = 18
        Me.Label_Maintain.Text = "Maintain"
        Me.Label_Maintain.Visible = False
        '
        'CheckBox_ForceZeros
        '
        Me.CheckBox_ForceZeros.AutoSize = True
        Me.CheckBox_ForceZeros.Location = New System.Drawing.Point(149, 18)
        Me.CheckBox_ForceZeros.Name = "CheckBox_ForceZeros"
        Me.CheckBox_ForceZeros.Size = New System.Drawing.Size(121, 17)
        Me.CheckBox_ForceZeros.TabIndex = 17
        Me.CheckBox_ForceZeros.Text = "Force leading zeros:"
        Me.CheckBox_ForceZeros.UseVisualStyleBackColor = True
        '
        'CheckBox_Prefix
        '
        Me.CheckBox_Prefix.AutoSize = True
        Me.CheckBox_Prefix.Location = New System.Drawing.Point(13, 44)
        Me.CheckBox_Prefix.Name = "CheckBox_Prefix"
        Me.CheckBox_Prefix.Size = New System.Drawing.Size(55, 17)
        Me.CheckBox_Prefix.TabIndex = 15
        Me.CheckBox_Prefix.Text = "Prefix:"
        Me.CheckBox_Prefix.UseVisualStyleBackColor = True
        '
        'Label_StartAt
        '
        Me.Label_StartAt.AutoSize = True
        Me.Label_StartAt.Location = New System.Drawing.Point(10, 19)
        Me.Label_StartAt.Name = "Label_StartAt"
        Me.Label_StartAt.Size = New System.Drawing.Size(44, 13)
        Me.Label_StartAt.TabIndex = 14
        Me.Label_StartAt.Text = "Start at:"
        '
        'Label_truefalse2
        '
        Me.Label_truefalse2.AutoSize = True
        Me.Label_truefalse2.Location = New System.Drawing.Point(199, 33)
        Me.Label_truefalse2.Name = "Label_truefalse2"
        Me.Label_truefalse2.Size = New System.Drawing.Size(171, 13)
        Me.Label_truefalse2.TabIndex = 30
        Me.Label_truefalse2.Text = "1 for True, 0 for False, -1 for 'None'"
        '
        'Label_truefalse
        '
        Me.Label_truefalse.AutoSize = True
        Me.Label_truefalse.Location = New System.Drawing.Point(199, 20)
        Me.Label_truefalse.Name = "Label_truefalse"
        Me.Label_truefalse.Size = New System.Drawing.Size(126, 13)
        Me.Label_truefalse.TabIndex = 7
        Me.Label_truefalse.Text = "Use decimal for distance,"
        '
        'SelectionGroup
        '
        Me.SelectionGroup.BackColor = System.Drawing.Color.Transparent
        Me.SelectionGroup.Controls.Add(Me.CheckBoxExcludeCurrentModel)
        Me.SelectionGroup.Controls.Add(Me.CheckedListBoxLinks)
        Me.SelectionGroup.Controls.Add(Me.RadioButton_CurrentView)
        Me.SelectionGroup.Controls.Add(Me.IncludeLinkedFilesCheckBox)
        Me.SelectionGroup.Controls.Add(Me.RadioButton_selecteditemsonly)
        Me.SelectionGroup.Controls.Add(Me.RadioButton_entireproject)
        Me.SelectionGroup.Location = New System.Drawing.Point(6, 6)
        Me.SelectionGroup.Name = "SelectionGroup"
        Me.SelectionGroup.Size = New System.Drawing.Size(480, 89)
        Me.SelectionGroup.TabIndex = 0
        Me.SelectionGroup.TabStop = False
        Me.SelectionGroup.Text = "Elements In:"
        '
        'CheckBoxExcludeCurrentModel
        '
        Me.CheckBoxExcludeCurrentModel.AutoSize = True
        Me.CheckBoxExcludeCurrentModel.Location = New System.Drawing.Point(157, 42)
        Me.CheckBoxExcludeCurrentModel.Name = "CheckBoxExcludeCurrentModel"
        Me.CheckBoxExcludeCurrentModel.Size = New System.Drawing.Size(133, 17)
        Me.CheckBoxExcludeCurrentModel.TabIndex = 5
        Me.CheckBoxExcludeCurrentModel.Text = "Exclude Current Model"
        Me.ToolTip1.SetToolTip(Me.CheckBoxExcludeCurrentModel, "Includes elements in all views of the linked model.")
        Me.CheckBoxExcludeCurrentModel.UseVisualStyleBackColor = True
        Me.CheckBoxExcludeCurrentModel.Visible = False
        '
        'CheckedListBoxLinks
        '
        Me.CheckedListBoxLinks.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckedListBoxLinks.CheckOnClick = True
        Me.CheckedListBoxLinks.FormattingEnabled = True
        Me.CheckedListBoxLinks.HorizontalExtent = 400
        Me.CheckedListBoxLinks.HorizontalScrollbar = True
        Me.CheckedListBoxLinks.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.CheckedListBoxLinks.Location = New System.Drawing.Point(308, 14)
        Me.CheckedListBoxLinks.Name = "CheckedListBoxLinks"
        Me.CheckedListBoxLinks.Size = New System.Drawing.Size(154, 64)
        Me.CheckedListBoxLinks.TabIndex = 4
        Me.CheckedListBoxLinks.Visible = False
        '
        'RadioButton_CurrentView
        '
        Me.RadioButton_CurrentView.AutoSize = True
        Me.RadioButton_CurrentView.Location = New System.Drawing.Point(22, 41)
        Me.RadioButton_CurrentView.Name = "RadioButton_CurrentView"
        Me.RadioButton_CurrentView.Size = New System.Drawing.Size(85, 17)
        Me.RadioButton_CurrentView.TabIndex = 3
        Me.RadioButton_CurrentView.Text = "Current View"
        Me.RadioButton_CurrentView.UseVisualStyleBackColor = True
        '
        'IncludeLinkedFilesCheckBox
        '
        Me.IncludeLinkedFilesCheckBox.AutoSize = True
        Me.IncludeLinkedFilesCheckBox.Location = New System.Drawing.Point(157, 19)
        Me.IncludeLinkedFilesCheckBox.Name = "IncludeLinkedFilesCheckBox"
        Me.IncludeLinkedFilesCheckBox.Size = New System.Drawing.Size(128, 17)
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
        Me.ParameterLocationGroup.Location = New System.Drawing.Point(6, 57)
        Me.ParameterLocationGroup.Name = "ParameterLocationGroup"
        Me.ParameterLocationGroup.Size = New System.Drawing.Size(451, 46)
        Me.ParameterLocationGroup.TabIndex = 26
        Me.ParameterLocationGroup.TabStop = False
        Me.ParameterLocationGroup.Text = "Parameter Location"
        '
        'RadioButton_TypeOrInstance
        '
        Me.RadioButton_TypeOrInstance.AutoSize = True
        Me.RadioButton_TypeOrInstance.Checked = True
        Me.RadioButton_TypeOrInstance.Location = New System.Drawing.Point(220, 19)
        Me.RadioButton_TypeOrInstance.Name = "RadioButton_TypeOrInstance"
        Me.RadioButton_TypeOrInstance.Size = New System.Drawing.Size(52, 17)
        Me.RadioButton_TypeOrInstance.TabIndex = 2
        Me.RadioButton_TypeOrInstance.TabStop = True
        Me.RadioButton_TypeOrInstance.Text = "Either"
        Me.RadioButton_TypeOrInstance.UseVisualStyleBackColor = True
        '
        'RadioButton_TypeOnly
        '
        Me.RadioButton_TypeOnly.AutoSize = True
        Me.RadioButton_TypeOnly.Location = New System.Drawing.Point(123, 19)
        Me.RadioButton_TypeOnly.Name = "RadioButton_TypeOnly"
        Me.RadioButton_TypeOnly.Size = New System.Drawing.Size(73, 17)
        Me.RadioButton_TypeOnly.TabIndex = 1
        Me.RadioButton_TypeOnly.Text = "Type Only"
        Me.RadioButton_TypeOnly.UseVisualStyleBackColor = True
        '
        'RadioButton_InstanceOnly
        '
        Me.RadioButton_InstanceOnly.AutoSize = True
        Me.RadioButton_InstanceOnly.Location = New System.Drawing.Point(15, 19)
        Me.RadioButton_InstanceOnly.Name = "RadioButton_InstanceOnly"
        Me.RadioButton_InstanceOnly.Size = New System.Drawing.Size(90, 17)
        Me.RadioButton_InstanceOnly.TabIndex = 0
        Me.RadioButton_InstanceOnly.Text = "Instance Only"
        Me.RadioButton_InstanceOnly.UseVisualStyleBackColor = True
        '
        'Label_listbox
        '
        Me.Label_listbox.AutoSize = True
        Me.Label_listbox.Location = New System.Drawing.Point(559, 46)
        Me.Label_listbox.Name = "Label_listbox"
        Me.Label_listbox.Size = New System.Drawing.Size(151, 13)
        Me.Label_listbox.TabIndex = 27
        Me.Label_listbox.Text = "Selected Families [and Types]:"
        '
        'FilterSelectionButton
        '
        Me.FilterSelectionButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.FilterSelectionButton.Location = New System.Drawing.Point(285, 554)
        Me.FilterSelectionButton.Name = "FilterSelectionButton"
        Me.FilterSelectionButton.Size = New System.Drawing.Size(201, 23)
        Me.FilterSelectionButton.TabIndex = 27
        Me.FilterSelectionButton.Text = "Filter Selection by Parameter"
        Me.FilterSelectionButton.UseVisualStyleBackColor = True
        '
        'FormSkin1
        '
        Me.FormSkin1.BackColor = System.Drawing.Color.FromArgb(CType(CType(1, Byte), Integer), CType(CType(1, Byte), Integer), CType(CType(1, Byte), Integer))
        Me.FormSkin1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FormSkin1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(232, Byte), Integer), CType(CType(171, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.FormSkin1.Location = New System.Drawing.Point(0, 0)
        Me.FormSkin1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.FormSkin1.Name = "FormSkin1"
        Me.FormSkin1.Size = New System.Drawing.Size(961, 699)
        Me.FormSkin1.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(399, 654)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(150, 13)
        Me.Label2.TabIndex = 31
        Me.Label2.Text = "© 2010-2023 Jordan Example"
        '
        'RegisterButton
        '
        Me.RegisterButton.BackColor = System.Drawing.Color.Transparent
        Me.RegisterButton.ForeColor = System.Drawing.Color.Red
        Me.RegisterButton.Location = New System.Drawing.Point(237, 6)
        Me.RegisterButton.Name = "RegisterButton"
        Me.RegisterButton.Size = New System.Drawing.Size(264, 23)
        Me.RegisterButton.TabIndex = 32
        Me.RegisterButton.Text = "Click Here to Register This Computer"
        Me.RegisterButton.UseVisualStyleBackColor = False
        Me.RegisterButton.Visible = False
        '
        'ItemizeTypesCheckBox
        '
        Me.ItemizeTypesCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ItemizeTypesCheckBox.AutoSize = True
        Me.ItemizeTypesCheckBox.Checked = True
        Me.ItemizeTypesCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ItemizeTypesCheckBox.Location = New System.Drawing.Point(846, 45)
        Me.ItemizeTypesCheckBox.Name = "ItemizeTypesCheckBox"
        Me.ItemizeTypesCheckBox.Size = New System.Drawing.Size(91, 17)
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
        Me.RegLabel.Location = New System.Drawing.Point(76, 10)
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
        Me.FilterByParamComboBox.Location = New System.Drawing.Point(81, Yearnum)
        Me.FilterByParamComboBox.Name = "FilterByParamComboBox"
        Me.FilterByParamComboBox.Size = New System.Drawing.Size(253, 21)
        Me.FilterByParamComboBox.Sorted = True
        Me.FilterByParamComboBox.TabIndex = Yearnum
        '
        'FilterByValueTextBox
        '
        Me.FilterByValueTextBox.Location = New System.Drawing.Point(213, 51)
        Me.FilterByValueTextBox.Name = "FilterByValueTextBox"
        Me.FilterByValueTextBox.Size = New System.Drawing.Size(121, 20)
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
        Me.FilterByParamGroupBox.Location = New System.Drawing.Point(6, 465)
        Me.FilterByParamGroupBox.Name = "FilterByParamGroupBox"
        Me.FilterByParamGroupBox.Size = New System.Drawing.Size(480, 83)
        Me.FilterByParamGroupBox.TabIndex = 36
        Me.FilterByParamGroupBox.TabStop = False
        Me.FilterByParamGroupBox.Text = "Filter by Parameter (Optional)"
        '
        'FilterByTypeRadioButton
        '
        Me.FilterByTypeRadioButton.AutoSize = True
        Me.FilterByTypeRadioButton.Location = New System.Drawing.Point(355, 37)
        Me.FilterByTypeRadioButton.Name = "FilterByTypeRadioButton"
        Me.FilterByTypeRadioButton.Size = New System.Drawing.Size(73, 17)
        Me.FilterByTypeRadioButton.TabIndex = 1
        Me.FilterByTypeRadioButton.Text = "Type Only"
        Me.FilterByTypeRadioButton.UseVisualStyleBackColor = True
        '
        'FilterByEitherRadioButton
        '
        Me.FilterByEitherRadioButton.AutoSize = True
        Me.FilterByEitherRadioButton.Checked = True
        Me.FilterByEitherRadioButton.Location = New System.Drawing.Point(355, 14)
        Me.FilterByEitherRadioButton.Name = "FilterByEitherRadioButton"
        Me.FilterByEitherRadioButton.Size = New System.Drawing.Size(52, 17)
        Me.FilterByEitherRadioButton.TabIndex = 2
        Me.FilterByEitherRadioButton.TabStop = True
        Me.FilterByEitherRadioButton.Text = "Either"
        Me.FilterByEitherRadioButton.UseVisualStyleBackColor = True
        '
        'FilterByInstanceRadioButton
        '
        Me.FilterByInstanceRadioButton.AutoSize = True
        Me.FilterByInstanceRadioButton.Location = New System.Drawing.Point(355, 60)
        Me.FilterByInstanceRadioButton.Name = "FilterByInstanceRadioButton"
        Me.FilterByInstanceRadioButton.Size = New System.Drawing.Size(90, 17)
        Me.FilterByInstanceRadioButton.TabIndex = 0
        Me.FilterByInstanceRadioButton.Text = "Instance Only"
        Me.FilterByInstanceRadioButton.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(19, 26)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(58, 13)
        Me.Label5.TabIndex = 38
        Me.Label5.Text = "Parameter:"
        '
        'FilterByCompareTypeComboBox
        '
        Me.FilterByCompareTypeComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.FilterByCompareTypeComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.FilterByCompareTypeComboBox.FormattingEnabled = True
        Me.FilterByCompareTypeComboBox.Items.AddRange(New Object() {"equals", "does not equal", "is greater than", "is greater than or equal to", "is less than", "is less than or equal to", "contains", "does not contain", "begins with", "does not begin with", "ends with", "does not end with"})
        Me.FilterByCompareTypeComboBox.Location = New System.Drawing.Point(81, 51)
        Me.FilterByCompareTypeComboBox.Name = "FilterByCompareTypeComboBox"
        Me.FilterByCompareTypeComboBox.Size = New System.Drawing.Size(126, 21)
        Me.FilterByCompareTypeComboBox.TabIndex = 25
        Me.FilterByCompareTypeComboBox.Text = "equals"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(19, 54)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(37, 13)
        Me.Label4.TabIndex = 36
        Me.Label4.Text = "Value:"
        '
        'FilterWholeSelectionButton
        '
        Me.FilterWholeSelectionButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FilterWholeSelectionButton.Location = New System.Drawing.Point(832, 630)
        Me.FilterWholeSelectionButton.Name = "FilterWholeSelectionButton"
        Me.FilterWholeSelectionButton.Size = New System.Drawing.Size(105, 23)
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
        Me.TabControl1.Location = New System.Drawing.Point(53, 43)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(500, 610)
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
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(492, 584)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "FILTER"
        '
        'ImportHTMLElementsButton
        '
        Me.ImportHTMLElementsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ImportHTMLElementsButton.Location = New System.Drawing.Point(6, 554)
        Me.ImportHTMLElementsButton.Name = "ImportHTMLElementsButton"
        Me.ImportHTMLElementsButton.Size = New System.Drawing.Size(207, 23)
        Me.ImportHTMLElementsButton.TabIndex = 77
        Me.ImportHTMLElementsButton.Text = "Get Elements from HTML Report"
        Me.ToolTip1.SetToolTip(Me.ImportHTMLElementsButton, "Read and Isolate elements from Revit Warnings or Interference (Clash) Reports" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Also read" &
        "s Navisworks reports that contain GUID or Element ID")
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
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(492, 584)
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
        Me.GroupBox9.Location = New System.Drawing.Point(6, 401)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(451, 177)
        Me.GroupBox9.TabIndex = 29
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "Move Filtered Elements to Closest Other Element Location:"
        '
        'ButtonMoveClosest
        '
        Me.ButtonMoveClosest.Location = New System.Drawing.Point(143, 145)
        Me.ButtonMoveClosest.Name = "ButtonMoveClosest"
        Me.ButtonMoveClosest.Size = New System.Drawing.Size(159, 23)
        Me.ButtonMoveClosest.TabIndex = 12
        Me.ButtonMoveClosest.Text = "Move to Closest Element"
        Me.ButtonMoveClosest.UseVisualStyleBackColor = True
        '
        'CheckBoxMoveClosestMoveClosestGUID
        '
        Me.CheckBoxMoveClosestMoveClosestGUID.AutoSize = True
        Me.CheckBoxMoveClosestMoveClosestGUID.Location = New System.Drawing.Point(107, 122)
        Me.CheckBoxMoveClosestMoveClosestGUID.Name = "CheckBoxMoveClosestMoveClosestGUID"
        Me.CheckBoxMoveClosestMoveClosestGUID.Size = New System.Drawing.Size(274, 17)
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
        Me.CheckBoxMoveClosestZ.Location = New System.Drawing.Point(209, 99)
        Me.CheckBoxMoveClosestZ.Name = "CheckBoxMoveClosestZ"
        Me.CheckBoxMoveClosestZ.Size = New System.Drawing.Size(33, 17)
        Me.CheckBoxMoveClosestZ.TabIndex = 10
        Me.CheckBoxMoveClosestZ.Text = "Z"
        Me.CheckBoxMoveClosestZ.UseVisualStyleBackColor = True
        '
        'CheckBoxMoveClosestY
        '
        Me.CheckBoxMoveClosestY.AutoSize = True
        Me.CheckBoxMoveClosestY.Checked = True
        Me.CheckBoxMoveClosestY.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxMoveClosestY.Location = New System.Drawing.Point(158, 99)
        Me.CheckBoxMoveClosestY.Name = "CheckBoxMoveClosestY"
        Me.CheckBoxMoveClosestY.Size = New System.Drawing.Size(33, 17)
        Me.CheckBoxMoveClosestY.TabIndex = 9
        Me.CheckBoxMoveClosestY.Text = "Y"
        Me.CheckBoxMoveClosestY.UseVisualStyleBackColor = True
        '
        'CheckBoxMoveClosestX
        '
        Me.CheckBoxMoveClosestX.AutoSize = True
        Me.CheckBoxMoveClosestX.Checked = True
        Me.CheckBoxMoveClosestX.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxMoveClosestX.Location = New System.Drawing.Point(107, 99)
        Me.CheckBoxMoveClosestX.Name = "CheckBoxMoveClosestX"
        Me.CheckBoxMoveClosestX.Size = New System.Drawing.Size(33, 17)
        Me.CheckBoxMoveClosestX.TabIndex = 8
        Me.CheckBoxMoveClosestX.Text = "X"
        Me.CheckBoxMoveClosestX.UseVisualStyleBackColor = True
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(25, 101)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(40, 13)
        Me.Label16.TabIndex = 7
        Me.Label16.Text = "Match:"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(25, 75)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(40, 13)
        Me.Label15.TabIndex = 6
        Me.Label15.Text = "Within:"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(25, 49)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(51, 13)
        Me.Label14.TabIndex = 5
        Me.Label14.Text = "In Model:"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(25, 22)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(52, 13)
        Me.Label13.TabIndex = 4
        Me.Label13.Text = "Category:"
        '
        'ComboBoxMoveClosestUnits
        '
        Me.ComboBoxMoveClosestUnits.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.ComboBoxMoveClosestUnits.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboBoxMoveClosestUnits.FormattingEnabled = True
        Me.ComboBoxMoveClosestUnits.Items.AddRange(New Object() {"ft", "in", "m", "mm"})
        Me.ComboBoxMoveClosestUnits.Location = New System.Drawing.Point(213, 72)
        Me.ComboBoxMoveClosestUnits.Name = "ComboBoxMoveClosestUnits"
        Me.ComboBoxMoveClosestUnits.Size = New System.Drawing.Size(121, 21)
        Me.ComboBoxMoveClosestUnits.TabIndex = 3
        Me.ComboBoxMoveClosestUnits.Text = "ft"
        '
        'TextBoxMoveClosestDistance
        '
        Me.TextBoxMoveClosestDistance.Location = New System.Drawing.Point(107, 73)
        Me.TextBoxMoveClosestDistance.Name = "TextBoxMoveClosestDistance"
        Me.TextBoxMoveClosestDistance.Size = New System.Drawing.Size(100, 20)
        Me.TextBoxMoveClosestDistance.TabIndex = 2
        Me.TextBoxMoveClosestDistance.Text = "3"
        '
        'ComboBoxMoveClosestModel
        '
        Me.ComboBoxMoveClosestModel.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.ComboBoxMoveClosestModel.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboBoxMoveClosestModel.FormattingEnabled = True
        Me.ComboBoxMoveClosestModel.Location = New System.Drawing.Point(107, 46)
        Me.ComboBoxMoveClosestModel.Name = "ComboBoxMoveClosestModel"
        Me.ComboBoxMoveClosestModel.Size = New System.Drawing.Size(307, 21)
        Me.ComboBoxMoveClosestModel.Sorted = True
        Me.ComboBoxMoveClosestModel.TabIndex = 1
        '
        'ComboBoxMoveClosestCategory
        '
        Me.ComboBoxMoveClosestCategory.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.ComboBoxMoveClosestCategory.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboBoxMoveClosestCategory.FormattingEnabled = True
        Me.ComboBoxMoveClosestCategory.Location = New System.Drawing.Point(107, 19)
        Me.ComboBoxMoveClosestCategory.Name = "ComboBoxMoveClosestCategory"
        Me.ComboBoxMoveClosestCategory.Size = New System.Drawing.Size(307, 21)
        Me.ComboBoxMoveClosestCategory.Sorted = True
        Me.ComboBoxMoveClosestCategory.TabIndex = 0
        '
        'DeleteElementsButton
        '
        Me.DeleteElementsButton.Location = New System.Drawing.Point(6, 354)
        Me.DeleteElementsButton.Name = "DeleteElementsButton"
        Me.DeleteElementsButton.Size = New System.Drawing.Size(218, 23)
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
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(492, 584)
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
        Me.GroupBox2.Location = New System.Drawing.Point(4, 499)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(482, 69)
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
        Me.WriteParamFromXLButton.Location = New System.Drawing.Point(343, 10)
        Me.WriteParamFromXLButton.Name = "WriteParamFromXLButton"
        Me.WriteParamFromXLButton.Size = New System.Drawing.Size(133, 53)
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
        Me.ImportDataNotInFilterCheckBox.Location = New System.Drawing.Point(6, 46)
        Me.ImportDataNotInFilterCheckBox.Name = "ImportDataNotInFilterCheckBox"
        Me.ImportDataNotInFilterCheckBox.Size = New System.Drawing.Size(218, 17)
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
        Me.EnableParamCreateCheckBox.Location = New System.Drawing.Point(6, 23)
        Me.EnableParamCreateCheckBox.Name = "EnableParamCreateCheckBox"
        Me.EnableParamCreateCheckBox.Size = New System.Drawing.Size(177, 17)
        Me.EnableParamCreateCheckBox.TabIndex = 44
        Me.EnableParamCreateCheckBox.Text = "Enable New Parameter Creation"
        Me.EnableParamCreateCheckBox.UseVisualStyleBackColor = True
        '
        'ImportLabel
        '
        Me.ImportLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ImportLabel.AutoSize = True
        Me.ImportLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ImportLabel.Location = New System.Drawing.Point(248, 10)
        Me.ImportLabel.Name = "ImportLabel"
        Me.ImportLabel.Size = New System.Drawing.Size(77, 25)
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
        Me.GroupBox1.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(480, 487)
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
        Me.MultiSchedLabel.Location = New System.Drawing.Point(307, 89)
        Me.MultiSchedLabel.Name = "MultiSchedLabel"
        Me.MultiSchedLabel.Size = New System.Drawing.Size(149, 52)
        Me.MultiSchedLabel.TabIndex = 63
        Me.MultiSchedLabel.Text = "Each selected schedule will " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "be exported as a separate file " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "containing only the element" &
    "s " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "visible in the schedule."
        Me.MultiSchedLabel.Visible = False
        '
        'UseTemplateElementsButton
        '
        Me.UseTemplateElementsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.UseTemplateElementsButton.Location = New System.Drawing.Point(10, 90)
        Me.UseTemplateElementsButton.Name = "UseTemplateElementsButton"
        Me.UseTemplateElementsButton.Size = New System.Drawing.Size(230, 36)
        Me.UseTemplateElementsButton.TabIndex = 62
        Me.UseTemplateElementsButton.Text = "Use Template Elements as Selection Set"
        Me.ToolTip1.SetToolTip(Me.UseTemplateElementsButton, "Read elements from Excel file and set as the current selection.")
        Me.UseTemplateElementsButton.UseVisualStyleBackColor = True
        Me.UseTemplateElementsButton.Visible = False
        '
        'UseNewCreationParametersRadioButton
        '
        Me.UseNewCreationParametersRadioButton.AutoSize = True
        Me.UseNewCreationParametersRadioButton.Location = New System.Drawing.Point(10, 40)
        Me.UseNewCreationParametersRadioButton.Name = "UseNewCreationParametersRadioButton"
        Me.UseNewCreationParametersRadioButton.Size = New System.Drawing.Size(198, 17)
        Me.UseNewCreationParametersRadioButton.TabIndex = 61
        Me.UseNewCreationParametersRadioButton.TabStop = True
        Me.UseNewCreationParametersRadioButton.Text = "<New> Element Creation Parameters"
        Me.ToolTip1.SetToolTip(Me.UseNewCreationParametersRadioButton, resources.GetString("UseNewCreationParametersRadioButton.ToolTip"))
        Me.UseNewCreationParametersRadioButton.UseVisualStyleBackColor = True
        '
        'ExportToCSVButton
        '
        Me.ExportToCSVButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ExportToCSVButton.Location = New System.Drawing.Point(376, 457)
        Me.ExportToCSVButton.Name = "ExportToCSVButton"
        Me.ExportToCSVButton.Size = New System.Drawing.Size(98, 23)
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
        Me.ExportToExcelButton.Location = New System.Drawing.Point(341, 398)
        Me.ExportToExcelButton.Name = "ExportToExcelButton"
        Me.ExportToExcelButton.Size = New System.Drawing.Size(133, 53)
        Me.ExportToExcelButton.TabIndex = 34
        Me.ExportToExcelButton.UseVisualStyleBackColor = True
        '
        'ParamListSearchTextBox
        '
        Me.ParamListSearchTextBox.Location = New System.Drawing.Point(106, 63)
        Me.ParamListSearchTextBox.Name = "ParamListSearchTextBox"
        Me.ParamListSearchTextBox.Size = New System.Drawing.Size(134, 20)
        Me.ParamListSearchTextBox.TabIndex = 56
        '
        'UseProjectPathCheckBox
        '
        Me.UseProjectPathCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.UseProjectPathCheckBox.AutoSize = True
        Me.UseProjectPathCheckBox.Location = New System.Drawing.Point(4, 416)
        Me.UseProjectPathCheckBox.Name = "UseProjectPathCheckBox"
        Me.UseProjectPathCheckBox.Size = New System.Drawing.Size(193, 17)
        Me.UseProjectPathCheckBox.TabIndex = 58
        Me.UseProjectPathCheckBox.Text = "Default Save Path to Central Folder"
        Me.ToolTip1.SetToolTip(Me.UseProjectPathCheckBox, "Default save path to start in central path.")
        Me.UseProjectPathCheckBox.UseVisualStyleBackColor = True
        '
        'SearchLabel
        '
        Me.SearchLabel.AutoSize = True
        Me.SearchLabel.Location = New System.Drawing.Point(35, 66)
        Me.SearchLabel.Name = "SearchLabel"
        Me.SearchLabel.Size = New System.Drawing.Size(44, 13)
        Me.SearchLabel.TabIndex = 57
        Me.SearchLabel.Text = "Search:"
        '
        'ExportOneInstancePerTypeCheckBox
        '
        Me.ExportOneInstancePerTypeCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ExportOneInstancePerTypeCheckBox.AutoSize = True
        Me.ExportOneInstancePerTypeCheckBox.Location = New System.Drawing.Point(4, 432)
        Me.ExportOneInstancePerTypeCheckBox.Name = "ExportOneInstancePerTypeCheckBox"
        Me.ExportOneInstancePerTypeCheckBox.Size = New System.Drawing.Size(193, 17)
        Me.ExportOneInstancePerTypeCheckBox.TabIndex = 55
        Me.ExportOneInstancePerTypeCheckBox.Text = "Export Only One Instance Per Type"
        Me.ToolTip1.SetToolTip(Me.ExportOneInstancePerTypeCheckBox, "Great for editing type parameters.  Edits to instance parameters will only affect" &
        " the instance exported.")
        Me.ExportOneInstancePerTypeCheckBox.UseVisualStyleBackColor = True
        '
        'UseScheduledElementsButton
        '
        Me.UseScheduledElementsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.UseScheduledElementsButton.Location = New System.Drawing.Point(10, 359)
        Me.UseScheduledElementsButton.Name = "UseScheduledElementsButton"
        Me.UseScheduledElementsButton.Size = New System.Drawing.Size(230, 36)
        Me.UseScheduledElementsButton.TabIndex = 54
        Me.UseScheduledElementsButton.Text = "Use Scheduled Elements as Selection Set"
        Me.ToolTip1.SetToolTip(Me.UseScheduledElementsButton, "Unless set, export will use elements filtered/selected by this tool and not the s" &
        "chedule filters in Revit.")
        Me.UseScheduledElementsButton.UseVisualStyleBackColor = True
        Me.UseScheduledElementsButton.Visible = False
        '
        'TemplateBrowseButton
        '
        Me.TemplateBrowseButton.Location = New System.Drawing.Point(214, 61)
        Me.TemplateBrowseButton.Name = "TemplateBrowseButton"
        Me.TemplateBrowseButton.Size = New System.Drawing.Size(28, 23)
        Me.TemplateBrowseButton.TabIndex = 52
        Me.TemplateBrowseButton.Text = "..."
        Me.TemplateBrowseButton.UseVisualStyleBackColor = True
        '
        'TemplatePathTextBox
        '
        Me.TemplatePathTextBox.Location = New System.Drawing.Point(22, 63)
        Me.TemplatePathTextBox.Name = "TemplatePathTextBox"
        Me.TemplatePathTextBox.Size = New System.Drawing.Size(186, 20)
        Me.TemplatePathTextBox.TabIndex = 51
        Me.TemplatePathTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'EnableDataValidationCheckbox
        '
        Me.EnableDataValidationCheckbox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.EnableDataValidationCheckbox.AutoSize = True
        Me.EnableDataValidationCheckbox.Enabled = False
        Me.EnableDataValidationCheckbox.Location = New System.Drawing.Point(4, 401)
        Me.EnableDataValidationCheckbox.Name = "EnableDataValidationCheckbox"
        Me.EnableDataValidationCheckbox.Size = New System.Drawing.Size(191, 17)
        Me.EnableDataValidationCheckbox.TabIndex = 47
        Me.EnableDataValidationCheckbox.Text = "Enable Excel Drop Downs (Slower)"
        Me.EnableDataValidationCheckbox.UseVisualStyleBackColor = True
        Me.EnableDataValidationCheckbox.Visible = False
        '
        'ClearParamToUseButton
        '
        Me.ClearParamToUseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ClearParamToUseButton.Location = New System.Drawing.Point(228, 359)
        Me.ClearParamToUseButton.Name = "ClearParamToUseButton"
        Me.ClearParamToUseButton.Size = New System.Drawing.Size(73, 23)
        Me.ClearParamToUseButton.TabIndex = 43
        Me.ClearParamToUseButton.TabStop = False
        Me.ClearParamToUseButton.Text = "Reset"
        Me.ClearParamToUseButton.UseVisualStyleBackColor = True
        '
        'EditExistingButton
        '
        Me.EditExistingButton.Location = New System.Drawing.Point(317, 50)
        Me.EditExistingButton.Name = "EditExistingButton"
        Me.EditExistingButton.Size = New System.Drawing.Size(86, 23)
        Me.EditExistingButton.TabIndex = 11
        Me.EditExistingButton.TabStop = False
        Me.EditExistingButton.Text = "Edit"
        Me.EditExistingButton.UseVisualStyleBackColor = True
        Me.EditExistingButton.Visible = False
        '
        'MoveUpButton
        '
        Me.MoveUpButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.MoveUpButton.Location = New System.Drawing.Point(318, 359)
        Me.MoveUpButton.Name = "MoveUpButton"
        Me.MoveUpButton.Size = New System.Drawing.Size(75, 23)
        Me.MoveUpButton.TabIndex = 10
        Me.MoveUpButton.TabStop = False
        Me.MoveUpButton.Text = "Move Up"
        Me.MoveUpButton.UseVisualStyleBackColor = True
        '
        'ExportLabel
        '
        Me.ExportLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ExportLabel.AutoSize = True
        Me.ExportLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ExportLabel.Location = New System.Drawing.Point(246, 398)
        Me.ExportLabel.Name = "ExportLabel"
        Me.ExportLabel.Size = New System.Drawing.Size(80, 25)
        Me.ExportLabel.TabIndex = 36
        Me.ExportLabel.Text = "Export:"
        '
        'MoveDownButton
        '
        Me.MoveDownButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.MoveDownButton.Location = New System.Drawing.Point(399, 359)
        Me.MoveDownButton.Name = "MoveDownButton"
        Me.MoveDownButton.Size = New System.Drawing.Size(75, 23)
        Me.MoveDownButton.TabIndex = 9
        Me.MoveDownButton.TabStop = False
        Me.MoveDownButton.Text = "Move Down"
        Me.MoveDownButton.UseVisualStyleBackColor = True
        '
        'RemoveFromListButton
        '
        Me.RemoveFromListButton.Location = New System.Drawing.Point(246, 157)
        Me.RemoveFromListButton.Name = "RemoveFromListButton"
        Me.RemoveFromListButton.Size = New System.Drawing.Size(33, 23)
        Me.RemoveFromListButton.TabIndex = 8
        Me.RemoveFromListButton.TabStop = False
        Me.RemoveFromListButton.Text = "<<"
        Me.RemoveFromListButton.UseVisualStyleBackColor = True
        '
        'AddToListButton
        '
        Me.AddToListButton.Location = New System.Drawing.Point(246, 128)
        Me.AddToListButton.Name = "AddToListButton"
        Me.AddToListButton.Size = New System.Drawing.Size(33, 23)
        Me.AddToListButton.TabIndex = 7
        Me.AddToListButton.TabStop = False
        Me.AddToListButton.Text = ">>"
        Me.AddToListButton.UseVisualStyleBackColor = True
        '
        'ListBoxParamsToExport
        '
        Me.ListBoxParamsToExport.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ListBoxParamsToExport.FormattingEnabled = True
        Me.ListBoxParamsToExport.Location = New System.Drawing.Point(288, 63)
        Me.ListBoxParamsToExport.Name = "ListBoxParamsToExport"
        Me.ListBoxParamsToExport.Size = New System.Drawing.Size(186, 290)
        Me.ListBoxParamsToExport.TabIndex = 6
        Me.ListBoxParamsToExport.TabStop = False
        Me.ListBoxParamsToExport.Visible = False
        '
        'ListBoxParams
        '
        Me.ListBoxParams.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ListBoxParams.FormattingEnabled = True
        Me.ListBoxParams.HorizontalScrollbar = True
        Me.ListBoxParams.Location = New System.Drawing.Point(10, 89)
        Me.ListBoxParams.Name = "ListBoxParams"
        Me.ListBoxParams.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.ListBoxParams.Size = New System.Drawing.Size(230, 264)
        Me.ListBoxParams.Sorted = True
        Me.ListBoxParams.TabIndex = 5
        Me.ListBoxParams.TabStop = False
        '
        'ListBoxSchedules
        '
        Me.ListBoxSchedules.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ListBoxSchedules.FormattingEnabled = True
        Me.ListBoxSchedules.HorizontalScrollbar = True
        Me.ListBoxSchedules.Location = New System.Drawing.Point(10, 63)
        Me.ListBoxSchedules.Name = "ListBoxSchedules"
        Me.ListBoxSchedules.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.ListBoxSchedules.Size = New System.Drawing.Size(230, 290)
        Me.ListBoxSchedules.Sorted = True
        Me.ListBoxSchedules.TabIndex = 4
        Me.ListBoxSchedules.TabStop = False
        Me.ListBoxSchedules.Visible = False
        '
        'RadioButtonExistingFile
        '
        Me.RadioButtonExistingFile.AutoSize = True
        Me.RadioButtonExistingFile.Location = New System.Drawing.Point(376, 17)
        Me.RadioButtonExistingFile.Name = "RadioButtonExistingFile"
        Me.RadioButtonExistingFile.Size = New System.Drawing.Size(80, 17)
        Me.RadioButtonExistingFile.TabIndex = 53
        Me.RadioButtonExistingFile.Text = "Existing File"
        Me.ToolTip1.SetToolTip(Me.RadioButtonExistingFile, resources.GetString("RadioButtonExistingFile.ToolTip"))
        Me.RadioButtonExistingFile.UseVisualStyleBackColor = True
        '
        'RadioButtonExistingTemplate
        '
        Me.RadioButtonExistingTemplate.AutoSize = True
        Me.RadioButtonExistingTemplate.Location = New System.Drawing.Point(258, 17)
        Me.RadioButtonExistingTemplate.Name = "RadioButtonExistingTemplate"
        Me.RadioButtonExistingTemplate.Size = New System.Drawing.Size(108, 17)
        Me.RadioButtonExistingTemplate.TabIndex = 1
        Me.RadioButtonExistingTemplate.Text = "Existing Template"
        Me.ToolTip1.SetToolTip(Me.RadioButtonExistingTemplate, "Creates new Excel file with columns matching the parameter names from the select" &
        "ed Excel file.  " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Does not preserve formatting, formulas, or macros if overwriting" &
        " a file." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        Me.RadioButtonExistingTemplate.UseVisualStyleBackColor = True
        '
        'RadioButtonScheduledParams
        '
        Me.RadioButtonScheduledParams.AutoSize = True
        Me.RadioButtonScheduledParams.Location = New System.Drawing.Point(149, 17)
        Me.RadioButtonScheduledParams.Name = "RadioButtonScheduledParams"
        Me.RadioButtonScheduledParams.Size = New System.Drawing.Size(98, 17)
        Me.RadioButtonScheduledParams.TabIndex = 2
        Me.RadioButtonScheduledParams.Text = "Revit Schedule"
        Me.ToolTip1.SetToolTip(Me.RadioButtonScheduledParams, resources.GetString("RadioButtonScheduledParams.ToolTip"))
        Me.RadioButtonScheduledParams.UseVisualStyleBackColor = True
        '
        'RadioButtonSelectedParams
        '
        Me.RadioButtonSelectedParams.AutoSize = True
        Me.RadioButtonSelectedParams.Checked = True
        Me.RadioButtonSelectedParams.Location = New System.Drawing.Point(10, 17)
        Me.RadioButtonSelectedParams.Name = "RadioButtonSelectedParams"
        Me.RadioButtonSelectedParams.Size = New System.Drawing.Size(123, 17)
        Me.RadioButtonSelectedParams.TabIndex = 3
        Me.RadioButtonSelectedParams.TabStop = True
        Me.RadioButtonSelectedParams.Text = "Selected Parameters"
        Me.ToolTip1.SetToolTip(Me.RadioButtonSelectedParams, "Creates new Excel file with columns matching the parameter names selected.  " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Does not preserve forma" &
        "tting, formulas, or macros if overwriting a file.")
        Me.RadioButtonSelectedParams.UseVisualStyleBackColor = True
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.ButtonRecalcLocations)
        Me.TabPage5.Controls.Add(Me.GroupBox8)
        Me.TabPage5.Controls.Add(Me.GroupBoxLocationOffset)
        Me.TabPage5.Controls.Add(Me.GroupBox5)
        Me.TabPage5.Controls.Add(Me.GroupBoxPerimeter)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage5.Size = New System.Drawing.Size(492, 584)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "TRANSFORM"
        Me.TabPage5.ToolTipText = "Use location information from selected elements to create new elements."
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'ButtonRecalcLocations
        '
        Me.ButtonRecalcLocations.Location = New System.Drawing.Point(324, 257)
        Me.ButtonRecalcLocations.Name = "ButtonRecalcLocations"
        Me.ButtonRecalcLocations.Size = New System.Drawing.Size(162, 23)
        Me.ButtonRecalcLocations.TabIndex = 71
        Me.ButtonRecalcLocations.Text = "Recalculate Locations -->"
        Me.ButtonRecalcLocations.UseVisualStyleBackColor = True
        '
        'GroupBox8
        '
        Me.GroupBox8.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox8.Controls.Add(Me.CreateNewTypesCheckBox)
        Me.GroupBox8.Controls.Add(Me.GroupBox7)
        Me.GroupBox8.Controls.Add(Me.GroupBox6)
        Me.GroupBox8.Controls.Add(Me.CheckBoxDeleteSourceElements)
        Me.GroupBox8.Controls.Add(Me.ButtonCreateAtLocations)
        Me.GroupBox8.Controls.Add(Me.ButtonSaveAsPresetCreate)
        Me.GroupBox8.Controls.Add(Me.ButtonRemoveFamilyTypes)
        Me.GroupBox8.Controls.Add(Me.ButtonManagePresetCreate)
        Me.GroupBox8.Controls.Add(Me.ListBoxFamilyTypesToCreate)
        Me.GroupBox8.Controls.Add(Me.ButtonAddToCreate)
        Me.GroupBox8.Controls.Add(Me.ComboBoxPresetCreate)
        Me.GroupBox8.Controls.Add(Me.LabelFamilyType)
        Me.GroupBox8.Controls.Add(Me.ComboBoxFamilyType)
        Me.GroupBox8.Controls.Add(Me.ComboBoxCategory)
        Me.GroupBox8.Controls.Add(Me.RadioButtonPresetCreate)
        Me.GroupBox8.Controls.Add(Me.RadioButtonCategorySelect)
        Me.GroupBox8.Location = New System.Drawing.Point(6, 286)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(480, 292)
        Me.GroupBox8.TabIndex = 20
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Elements to Create"
        '
        'CreateNewTypesCheckBox
        '
        Me.CreateNewTypesCheckBox.AutoSize = True
        Me.CreateNewTypesCheckBox.Location = New System.Drawing.Point(8, 141)
        Me.CreateNewTypesCheckBox.Name = "CreateNewTypesCheckBox"
        Me.CreateNewTypesCheckBox.Size = New System.Drawing.Size(230, 17)
        Me.CreateNewTypesCheckBox.TabIndex = 17
        Me.CreateNewTypesCheckBox.Text = "Assign/create types based on source types"
        Me.ToolTip1.SetToolTip(Me.CreateNewTypesCheckBox, resources.GetString("CreateNewTypesCheckBox.ToolTip"))
        Me.CreateNewTypesCheckBox.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox7.Controls.Add(Me.Label12)
        Me.GroupBox7.Controls.Add(Me.Label9)
        Me.GroupBox7.Controls.Add(Me.ComboBoxTransfer2Parameter)
        Me.GroupBox7.Controls.Add(Me.ComboBoxTransferFromParameter)
        Me.GroupBox7.Location = New System.Drawing.Point(6, 213)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(354, 45)
        Me.GroupBox7.TabIndex = 16
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Transfer Parameter Values (Optional)"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(200, 19)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(23, 13)
        Me.Label12.TabIndex = 3
        Me.Label12.Text = "To:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(19, 19)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(33, 13)
        Me.Label9.TabIndex = 2
        Me.Label9.Text = "From:"
        '
        'ComboBoxTransfer2Parameter
        '
        Me.ComboBoxTransfer2Parameter.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.ComboBoxTransfer2Parameter.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboBoxTransfer2Parameter.FormattingEnabled = True
        Me.ComboBoxTransfer2Parameter.Location = New System.Drawing.Point(238, 16)
        Me.ComboBoxTransfer2Parameter.Name = "ComboBoxTransfer2Parameter"
        Me.ComboBoxTransfer2Parameter.Size = New System.Drawing.Size(109, 21)
        Me.ComboBoxTransfer2Parameter.Sorted = True
        Me.ComboBoxTransfer2Parameter.TabIndex = 1
        '
        'ComboBoxTransferFromParameter
        '
        Me.ComboBoxTransferFromParameter.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.ComboBoxTransferFromParameter.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboBoxTransferFromParameter.FormattingEnabled = True
        Me.ComboBoxTransferFromParameter.Location = New System.Drawing.Point(58, 16)
        Me.ComboBoxTransferFromParameter.Name = "ComboBoxTransferFromParameter"
        Me.ComboBoxTransferFromParameter.Size = New System.Drawing.Size(109, 21)
        Me.ComboBoxTransferFromParameter.Sorted = True
        Me.ComboBoxTransferFromParameter.TabIndex = 0
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.RadioButtonHorizontal)
        Me.GroupBox6.Controls.Add(Me.RadioButtonVertical)
        Me.GroupBox6.Location = New System.Drawing.Point(6, 164)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(320, 43)
        Me.GroupBox6.TabIndex = 14
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Default Orientation for face based:"
        '
        'RadioButtonHorizontal
        '
        Me.RadioButtonHorizontal.AutoSize = True
        Me.RadioButtonHorizontal.Location = New System.Drawing.Point(122, 19)
        Me.RadioButtonHorizontal.Name = "RadioButtonHorizontal"
        Me.RadioButtonHorizontal.Size = New System.Drawing.Size(72, 17)
        Me.RadioButtonHorizontal.TabIndex = 1
        Me.RadioButtonHorizontal.Text = "Horizontal"
        Me.RadioButtonHorizontal.UseVisualStyleBackColor = True
        '
        'RadioButtonVertical
        '
        Me.RadioButtonVertical.AutoSize = True
        Me.RadioButtonVertical.Checked = True
        Me.RadioButtonVertical.Location = New System.Drawing.Point(22, 19)
        Me.RadioButtonVertical.Name = "RadioButtonVertical"
        Me.RadioButtonVertical.Size = New System.Drawing.Size(60, 17)
        Me.RadioButtonVertical.TabIndex = 0
        Me.RadioButtonVertical.TabStop = True
        Me.RadioButtonVertical.Text = "Vertical"
        Me.RadioButtonVertical.UseVisualStyleBackColor = True
        '
        'CheckBoxDeleteSourceElements
        '
        Me.CheckBoxDeleteSourceElements.AutoSize = True
        Me.CheckBoxDeleteSourceElements.Location = New System.Drawing.Point(8, 118)
        Me.CheckBoxDeleteSourceElements.Name = "CheckBoxDeleteSourceElements"
        Me.CheckBoxDeleteSourceElements.Size = New System.Drawing.Size(140, 17)
        Me.CheckBoxDeleteSourceElements.TabIndex = 12
        Me.CheckBoxDeleteSourceElements.Text = "Delete Source Elements"
        Me.CheckBoxDeleteSourceElements.UseVisualStyleBackColor = True
        '
        'ButtonCreateAtLocations
        '
        Me.ButtonCreateAtLocations.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCreateAtLocations.Location = New System.Drawing.Point(93, 263)
        Me.ButtonCreateAtLocations.Name = "ButtonCreateAtLocations"
        Me.ButtonCreateAtLocations.Size = New System.Drawing.Size(275, 23)
        Me.ButtonCreateAtLocations.TabIndex = 11
        Me.ButtonCreateAtLocations.Text = "CREATE ELEMENTS AT LOCATIONS"
        Me.ButtonCreateAtLocations.UseVisualStyleBackColor = True
        '
        'ButtonSaveAsPresetCreate
        '
        Me.ButtonSaveAsPresetCreate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonSaveAsPresetCreate.Location = New System.Drawing.Point(366, 232)
        Me.ButtonSaveAsPresetCreate.Name = "ButtonSaveAsPresetCreate"
        Me.ButtonSaveAsPresetCreate.Size = New System.Drawing.Size(108, 23)
        Me.ButtonSaveAsPresetCreate.TabIndex = 10
        Me.ButtonSaveAsPresetCreate.Text = "Save As Preset"
        Me.ButtonSaveAsPresetCreate.UseVisualStyleBackColor = True
        Me.ButtonSaveAsPresetCreate.Visible = False
        '
        'ButtonRemoveFamilyTypes
        '
        Me.ButtonRemoveFamilyTypes.Location = New System.Drawing.Point(251, 101)
        Me.ButtonRemoveFamilyTypes.Name = "ButtonRemoveFamilyTypes"
        Me.ButtonRemoveFamilyTypes.Size = New System.Drawing.Size(75, 23)
        Me.ButtonRemoveFamilyTypes.TabIndex = 9
        Me.ButtonRemoveFamilyTypes.Text = "<< Remove"
        Me.ToolTip1.SetToolTip(Me.ButtonRemoveFamilyTypes, "Remove Selected")
        Me.ButtonRemoveFamilyTypes.UseVisualStyleBackColor = True
        '
        'ButtonManagePresetCreate
        '
        Me.ButtonManagePresetCreate.Location = New System.Drawing.Point(72, 78)
        Me.ButtonManagePresetCreate.Name = "ButtonManagePresetCreate"
        Me.ButtonManagePresetCreate.Size = New System.Drawing.Size(75, 23)
        Me.ButtonManagePresetCreate.TabIndex = 8
        Me.ButtonManagePresetCreate.Text = "Manage"
        Me.ButtonManagePresetCreate.UseVisualStyleBackColor = True
        Me.ButtonManagePresetCreate.Visible = False
        '
        'ListBoxFamilyTypesToCreate
        '
        Me.ListBoxFamilyTypesToCreate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ListBoxFamilyTypesToCreate.FormattingEnabled = True
        Me.ListBoxFamilyTypesToCreate.HorizontalScrollbar = True
        Me.ListBoxFamilyTypesToCreate.Location = New System.Drawing.Point(332, 18)
        Me.ListBoxFamilyTypesToCreate.Name = "ListBoxFamilyTypesToCreate"
        Me.ListBoxFamilyTypesToCreate.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.ListBoxFamilyTypesToCreate.Size = New System.Drawing.Size(142, 186)
        Me.ListBoxFamilyTypesToCreate.TabIndex = 7
        '
        'ButtonAddToCreate
        '
        Me.ButtonAddToCreate.Location = New System.Drawing.Point(251, 72)
        Me.ButtonAddToCreate.Name = "ButtonAddToCreate"
        Me.ButtonAddToCreate.Size = New System.Drawing.Size(75, 23)
        Me.ButtonAddToCreate.TabIndex = 6
        Me.ButtonAddToCreate.Text = "Add >>"
        Me.ButtonAddToCreate.UseVisualStyleBackColor = True
        '
        'ComboBoxPresetCreate
        '
        Me.ComboBoxPresetCreate.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.ComboBoxPresetCreate.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboBoxPresetCreate.FormattingEnabled = True
        Me.ComboBoxPresetCreate.Location = New System.Drawing.Point(8, 101)
        Me.ComboBoxPresetCreate.Name = "ComboBoxPresetCreate"
        Me.ComboBoxPresetCreate.Size = New System.Drawing.Size(65, 21)
        Me.ComboBoxPresetCreate.Sorted = True
        Me.ComboBoxPresetCreate.TabIndex = 5
        Me.ComboBoxPresetCreate.Visible = False
        '
        'LabelFamilyType
        '
        Me.LabelFamilyType.AutoSize = True
        Me.LabelFamilyType.Location = New System.Drawing.Point(22, 48)
        Me.LabelFamilyType.Name = "LabelFamilyType"
        Me.LabelFamilyType.Size = New System.Drawing.Size(65, 13)
        Me.LabelFamilyType.TabIndex = 4
        Me.LabelFamilyType.Text = "Family/Type"
        '
        'ComboBoxFamilyType
        '
        Me.ComboBoxFamilyType.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.ComboBoxFamilyType.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboBoxFamilyType.DropDownWidth = 350
        Me.ComboBoxFamilyType.FormattingEnabled = True
        Me.ComboBoxFamilyType.Location = New System.Drawing.Point(106, 45)
        Me.ComboBoxFamilyType.MaxDropDownItems = 16
        Me.ComboBoxFamilyType.Name = "ComboBoxFamilyType"
        Me.ComboBoxFamilyType.Size = New System.Drawing.Size(220, 21)
        Me.ComboBoxFamilyType.Sorted = True
        Me.ComboBoxFamilyType.TabIndex = 3
        '
        'ComboBoxCategory
        '
        Me.ComboBoxCategory.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.ComboBoxCategory.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboBoxCategory.FormattingEnabled = True
        Me.ComboBoxCategory.Location = New System.Drawing.Point(106, 18)
        Me.ComboBoxCategory.Name = "ComboBoxCategory"
        Me.ComboBoxCategory.Size = New System.Drawing.Size(220, 21)
        Me.ComboBoxCategory.Sorted = True
        Me.ComboBoxCategory.TabIndex = 2
        '
        'RadioButtonPresetCreate
        '
        Me.RadioButtonPresetCreate.AutoSize = True
        Me.RadioButtonPresetCreate.Location = New System.Drawing.Point(7, 78)
        Me.RadioButtonPresetCreate.Name = "RadioButtonPresetCreate"
        Me.RadioButtonPresetCreate.Size = New System.Drawing.Size(55, 17)
        Me.RadioButtonPresetCreate.TabIndex = 1
        Me.RadioButtonPresetCreate.Text = "Preset"
        Me.RadioButtonPresetCreate.UseVisualStyleBackColor = True
        Me.RadioButtonPresetCreate.Visible = False
        '
        'RadioButtonCategorySelect
        '
        Me.RadioButtonCategorySelect.AutoSize = True
        Me.RadioButtonCategorySelect.Checked = True
        Me.RadioButtonCategorySelect.Location = New System.Drawing.Point(6, 19)
        Me.RadioButtonCategorySelect.Name = "RadioButtonCategorySelect"
        Me.RadioButtonCategorySelect.Size = New System.Drawing.Size(67, 17)
        Me.RadioButtonCategorySelect.TabIndex = 0
        Me.RadioButtonCategorySelect.TabStop = True
        Me.RadioButtonCategorySelect.Text = "Category"
        Me.RadioButtonCategorySelect.UseVisualStyleBackColor = True
        '
        'GroupBoxLocationOffset
        '
        Me.GroupBoxLocationOffset.Controls.Add(Me.TextBoxAngleOffset)
        Me.GroupBoxLocationOffset.Controls.Add(Me.Label1)
        Me.GroupBoxLocationOffset.Controls.Add(Me.ComboBoxOffsetUnits)
        Me.GroupBoxLocationOffset.Controls.Add(Me.Label11)
        Me.GroupBoxLocationOffset.Controls.Add(Me.TextBoxZOffset)
        Me.GroupBoxLocationOffset.Controls.Add(Me.TextBoxYOffset)
        Me.GroupBoxLocationOffset.Controls.Add(Me.TextBoxXOffset)
        Me.GroupBoxLocationOffset.Controls.Add(Me.Label10)
        Me.GroupBoxLocationOffset.Controls.Add(Me.Label8)
        Me.GroupBoxLocationOffset.Controls.Add(Me.Label7)
        Me.GroupBoxLocationOffset.Controls.Add(Me.CheckBoxRelativeOffset)
        Me.GroupBoxLocationOffset.Location = New System.Drawing.Point(250, 6)
        Me.GroupBoxLocationOffset.Name = "GroupBoxLocationOffset"
        Me.GroupBoxLocationOffset.Size = New System.Drawing.Size(236, 99)
        Me.GroupBoxLocationOffset.TabIndex = 19
        Me.GroupBoxLocationOffset.TabStop = False
        Me.GroupBoxLocationOffset.Text = "Location Offset"
        '
        'TextBoxAngleOffset
        '
        Me.TextBoxAngleOffset.Location = New System.Drawing.Point(194, 68)
        Me.TextBoxAngleOffset.Name = "TextBoxAngleOffset"
        Me.TextBoxAngleOffset.Size = New System.Drawing.Size(36, 20)
        Me.TextBoxAngleOffset.TabIndex = 21
        Me.TextBoxAngleOffset.Text = "0"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(127, 71)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(61, 13)
        Me.Label1.TabIndex = 20
        Me.Label1.Text = "Angle (deg)"
        '
        'ComboBoxOffsetUnits
        '
        Me.ComboBoxOffsetUnits.FormattingEnabled = True
        Me.ComboBoxOffsetUnits.Items.AddRange(New Object() {"ft", "in", "m", "mm"})
        Me.ComboBoxOffsetUnits.Location = New System.Drawing.Point(47, 68)
        Me.ComboBoxOffsetUnits.Name = "ComboBoxOffsetUnits"
        Me.ComboBoxOffsetUnits.Size = New System.Drawing.Size(46, 21)
        Me.ComboBoxOffsetUnits.TabIndex = 19
        Me.ComboBoxOffsetUnits.Text = "in"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(10, 71)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(31, 13)
        Me.Label11.TabIndex = 8
        Me.Label11.Text = "Units"
        '
        'TextBoxZOffset
        '
        Me.TextBoxZOffset.Location = New System.Drawing.Point(194, 39)
        Me.TextBoxZOffset.Name = "TextBoxZOffset"
        Me.TextBoxZOffset.Size = New System.Drawing.Size(36, 20)
        Me.TextBoxZOffset.TabIndex = 7
        Me.TextBoxZOffset.Text = "0"
        '
        'TextBoxYOffset
        '
        Me.TextBoxYOffset.Location = New System.Drawing.Point(122, 39)
        Me.TextBoxYOffset.Name = "TextBoxYOffset"
        Me.TextBoxYOffset.Size = New System.Drawing.Size(35, 20)
        Me.TextBoxYOffset.TabIndex = 6
        Me.TextBoxYOffset.Text = "0"
        '
        'TextBoxXOffset
        '
        Me.TextBoxXOffset.Location = New System.Drawing.Point(47, 39)
        Me.TextBoxXOffset.Name = "TextBoxXOffset"
        Me.TextBoxXOffset.Size = New System.Drawing.Size(35, 20)
        Me.TextBoxXOffset.TabIndex = 5
        Me.TextBoxXOffset.Text = "0"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(175, 42)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(14, 13)
        Me.Label10.TabIndex = 4
        Me.Label10.Text = "Z"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(102, 42)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(14, 13)
        Me.Label8.TabIndex = 3
        Me.Label8.Text = "Y"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(27, 42)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(14, 13)
        Me.Label7.TabIndex = 2
        Me.Label7.Text = "X"
        '
        'CheckBoxRelativeOffset
        '
        Me.CheckBoxRelativeOffset.AutoSize = True
        Me.CheckBoxRelativeOffset.Checked = True
        Me.CheckBoxRelativeOffset.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxRelativeOffset.Location = New System.Drawing.Point(10, 19)
        Me.CheckBoxRelativeOffset.Name = "CheckBoxRelativeOffset"
        Me.CheckBoxRelativeOffset.Size = New System.Drawing.Size(155, 17)
        Me.CheckBoxRelativeOffset.TabIndex = 0
        Me.CheckBoxRelativeOffset.Text = "Relative to element rotation"
        Me.ToolTip1.SetToolTip(Me.CheckBoxRelativeOffset, "If the element is rotated or hosted on a wall, the offset will be based on the el" &
        "ements rotation in plan view.")
        Me.CheckBoxRelativeOffset.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.ComboBoxGeometryToUse)
        Me.GroupBox5.Controls.Add(Me.LabelGeometryToUse)
        Me.GroupBox5.Controls.Add(Me.GroupBoxPlacementOptions)
        Me.GroupBox5.Controls.Add(Me.RadioButtonRayCast)
        Me.GroupBox5.Controls.Add(Me.RadioButtonSamePlace)
        Me.GroupBox5.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(238, 245)
        Me.GroupBox5.TabIndex = 0
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Get Locations"
        '
        'ComboBoxGeometryToUse
        '
        Me.ComboBoxGeometryToUse.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.ComboBoxGeometryToUse.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboBoxGeometryToUse.FormattingEnabled = True
        Me.ComboBoxGeometryToUse.Location = New System.Drawing.Point(36, 56)
        Me.ComboBoxGeometryToUse.Name = "ComboBoxGeometryToUse"
        Me.ComboBoxGeometryToUse.Size = New System.Drawing.Size(191, 21)
        Me.ComboBoxGeometryToUse.Sorted = True
        Me.ComboBoxGeometryToUse.TabIndex = 32
        Me.ComboBoxGeometryToUse.Visible = False
        '
        'LabelGeometryToUse
        '
        Me.LabelGeometryToUse.AutoSize = True
        Me.LabelGeometryToUse.Location = New System.Drawing.Point(16, 40)
        Me.LabelGeometryToUse.Name = "LabelGeometryToUse"
        Me.LabelGeometryToUse.Size = New System.Drawing.Size(93, 13)
        Me.LabelGeometryToUse.TabIndex = 31
        Me.LabelGeometryToUse.Text = "Geometry To Use:"
        Me.LabelGeometryToUse.Visible = False
        '
        'GroupBoxPlacementOptions
        '
        Me.GroupBoxPlacementOptions.Controls.Add(Me.Z_DnCheckBox)
        Me.GroupBoxPlacementOptions.Controls.Add(Me.RadioButtonClosestWall)
        Me.GroupBoxPlacementOptions.Controls.Add(Me.RadioButtonPerimeter)
        Me.GroupBoxPlacementOptions.Controls.Add(Me.Z_UpCheckBox)
        Me.GroupBoxPlacementOptions.Controls.Add(Me.RadioButtonDirection)
        Me.GroupBoxPlacementOptions.Controls.Add(Me.RightCheckBox)
        Me.GroupBoxPlacementOptions.Controls.Add(Me.DownCheckBox)
        Me.GroupBoxPlacementOptions.Controls.Add(Me.UpCheckBox)
        Me.GroupBoxPlacementOptions.Controls.Add(Me.LeftCheckBox)
        Me.GroupBoxPlacementOptions.Location = New System.Drawing.Point(19, 83)
        Me.GroupBoxPlacementOptions.Name = "GroupBoxPlacementOptions"
        Me.GroupBoxPlacementOptions.Size = New System.Drawing.Size(208, 156)
        Me.GroupBoxPlacementOptions.TabIndex = 30
        Me.GroupBoxPlacementOptions.TabStop = False
        Me.GroupBoxPlacementOptions.Text = "Placement Options"
        Me.GroupBoxPlacementOptions.Visible = False
        '
        'Z_DnCheckBox
        '
        Me.Z_DnCheckBox.AutoSize = True
        Me.Z_DnCheckBox.Enabled = False
        Me.Z_DnCheckBox.Location = New System.Drawing.Point(137, 95)
        Me.Z_DnCheckBox.Name = "Z_DnCheckBox"
        Me.Z_DnCheckBox.Size = New System.Drawing.Size(54, 17)
        Me.Z_DnCheckBox.TabIndex = 5
        Me.Z_DnCheckBox.Text = "Down"
        Me.ToolTip1.SetToolTip(Me.Z_DnCheckBox, "Looks for Ceilings and Floors only.")
        Me.Z_DnCheckBox.UseVisualStyleBackColor = True
        '
        'RadioButtonClosestWall
        '
        Me.RadioButtonClosestWall.AutoSize = True
        Me.RadioButtonClosestWall.Location = New System.Drawing.Point(6, 131)
        Me.RadioButtonClosestWall.Name = "RadioButtonClosestWall"
        Me.RadioButtonClosestWall.Size = New System.Drawing.Size(83, 17)
        Me.RadioButtonClosestWall.TabIndex = 20
        Me.RadioButtonClosestWall.Text = "Closest Wall"
        Me.RadioButtonClosestWall.UseVisualStyleBackColor = True
        Me.RadioButtonClosestWall.Visible = False
        '
        'RadioButtonPerimeter
        '
        Me.RadioButtonPerimeter.AutoSize = True
        Me.RadioButtonPerimeter.Checked = True
        Me.RadioButtonPerimeter.Location = New System.Drawing.Point(6, 18)
        Me.RadioButtonPerimeter.Name = "RadioButtonPerimeter"
        Me.RadioButtonPerimeter.Size = New System.Drawing.Size(122, 17)
        Me.RadioButtonPerimeter.TabIndex = 19
        Me.RadioButtonPerimeter.TabStop = True
        Me.RadioButtonPerimeter.Text = "Perimeter Placement"
        Me.RadioButtonPerimeter.UseVisualStyleBackColor = True
        '
        'Z_UpCheckBox
        '
        Me.Z_UpCheckBox.AutoSize = True
        Me.Z_UpCheckBox.Enabled = False
        Me.Z_UpCheckBox.Location = New System.Drawing.Point(137, 72)
        Me.Z_UpCheckBox.Name = "Z_UpCheckBox"
        Me.Z_UpCheckBox.Size = New System.Drawing.Size(40, 17)
        Me.Z_UpCheckBox.TabIndex = 4
        Me.Z_UpCheckBox.Text = "Up"
        Me.ToolTip1.SetToolTip(Me.Z_UpCheckBox, "Looks for Ceilings and Floors only.")
        Me.Z_UpCheckBox.UseVisualStyleBackColor = True
        '
        'RadioButtonDirection
        '
        Me.RadioButtonDirection.AutoSize = True
        Me.RadioButtonDirection.Location = New System.Drawing.Point(6, 41)
        Me.RadioButtonDirection.Name = "RadioButtonDirection"
        Me.RadioButtonDirection.Size = New System.Drawing.Size(128, 17)
        Me.RadioButtonDirection.TabIndex = 18
        Me.RadioButtonDirection.Text = "Directional Placement"
        Me.RadioButtonDirection.UseVisualStyleBackColor = True
        '
        'RightCheckBox
        '
        Me.RightCheckBox.AutoSize = True
        Me.RightCheckBox.Checked = True
        Me.RightCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.RightCheckBox.Enabled = False
        Me.RightCheckBox.Location = New System.Drawing.Point(74, 85)
        Me.RightCheckBox.Name = "RightCheckBox"
        Me.RightCheckBox.Size = New System.Drawing.Size(47, 17)
        Me.RightCheckBox.TabIndex = 3
        Me.RightCheckBox.Text = "East"
        Me.ToolTip1.SetToolTip(Me.RightCheckBox, "Looks for Walls and Curtain Panels only.")
        Me.RightCheckBox.UseVisualStyleBackColor = True
        '
        'DownCheckBox
        '
        Me.DownCheckBox.AutoSize = True
        Me.DownCheckBox.Checked = True
        Me.DownCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.DownCheckBox.Enabled = False
        Me.DownCheckBox.Location = New System.Drawing.Point(58, 108)
        Me.DownCheckBox.Name = "DownCheckBox"
        Me.DownCheckBox.Size = New System.Drawing.Size(54, 17)
        Me.DownCheckBox.TabIndex = 1
        Me.DownCheckBox.Text = "South"
        Me.ToolTip1.SetToolTip(Me.DownCheckBox, "Looks for Walls and Curtain Panels only.")
        Me.DownCheckBox.UseVisualStyleBackColor = True
        '
        'UpCheckBox
        '
        Me.UpCheckBox.AutoSize = True
        Me.UpCheckBox.Checked = True
        Me.UpCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.UpCheckBox.Enabled = False
        Me.UpCheckBox.Location = New System.Drawing.Point(58, 62)
        Me.UpCheckBox.Name = "UpCheckBox"
        Me.UpCheckBox.Size = New System.Drawing.Size(52, 17)
        Me.UpCheckBox.TabIndex = 0
        Me.UpCheckBox.Text = "North"
        Me.ToolTip1.SetToolTip(Me.UpCheckBox, "Looks for Walls and Curtain Panels only.")
        Me.UpCheckBox.UseVisualStyleBackColor = True
        '
        'LeftCheckBox
        '
        Me.LeftCheckBox.AutoSize = True
        Me.LeftCheckBox.Checked = True
        Me.LeftCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.LeftCheckBox.Enabled = False
        Me.LeftCheckBox.Location = New System.Drawing.Point(Yearnum, 85)
        Me.LeftCheckBox.Name = "LeftCheckBox"
        Me.LeftCheckBox.Size = New System.Drawing.Size(51, 17)
        Me.LeftCheckBox.TabIndex = 2
        Me.LeftCheckBox.Text = "West"
        Me.ToolTip1.SetToolTip(Me.LeftCheckBox, "Looks for Walls and Curtain Panels only.")
        Me.LeftCheckBox.UseVisualStyleBackColor = True
        '
        'RadioButtonRayCast
        '
        Me.RadioButtonRayCast.AutoSize = True
        Me.RadioButtonRayCast.Location = New System.Drawing.Point(128, 19)
        Me.RadioButtonRayCast.Name = "RadioButtonRayCast"
        Me.RadioButtonRayCast.Size = New System.Drawing.Size(68, 17)
        Me.RadioButtonRayCast.TabIndex = 1
        Me.RadioButtonRayCast.Text = "Ray Cast"
        Me.RadioButtonRayCast.UseVisualStyleBackColor = True
        '
        'RadioButtonSamePlace
        '
        Me.RadioButtonSamePlace.AutoSize = True
        Me.RadioButtonSamePlace.Checked = True
        Me.RadioButtonSamePlace.Location = New System.Drawing.Point(6, 19)
        Me.RadioButtonSamePlace.Name = "RadioButtonSamePlace"
        Me.RadioButtonSamePlace.Size = New System.Drawing.Size(82, 17)
        Me.RadioButtonSamePlace.TabIndex = 0
        Me.RadioButtonSamePlace.TabStop = True
        Me.RadioButtonSamePlace.Text = "Same Place"
        Me.RadioButtonSamePlace.UseVisualStyleBackColor = True
        '
        'GroupBoxPerimeter
        '
        Me.GroupBoxPerimeter.Controls.Add(Me.ComboBoxFromCornerUnits)
        Me.GroupBoxPerimeter.Controls.Add(Me.CheckBoxAlongPath)
        Me.GroupBoxPerimeter.Controls.Add(Me.CheckBoxAtPatheEnd)
        Me.GroupBoxPerimeter.Controls.Add(Me.TextBoxDeviceSpacing)
        Me.GroupBoxPerimeter.Controls.Add(Me.CheckBoxAtPathStart)
        Me.GroupBoxPerimeter.Controls.Add(Me.LabelAlongPath1)
        Me.GroupBoxPerimeter.Controls.Add(Me.ComboBoxIntervalUnits)
        Me.GroupBoxPerimeter.Controls.Add(Me.LabelAlongPath2)
        Me.GroupBoxPerimeter.Controls.Add(Me.TextBoxMinDistanceFromCorners)
        Me.GroupBoxPerimeter.Location = New System.Drawing.Point(250, 111)
        Me.GroupBoxPerimeter.Name = "GroupBoxPerimeter"
        Me.GroupBoxPerimeter.Size = New System.Drawing.Size(236, 140)
        Me.GroupBoxPerimeter.TabIndex = 17
        Me.GroupBoxPerimeter.TabStop = False
        Me.GroupBoxPerimeter.Text = "Generate Locations for Paths/Perimeter"
        '
        'ComboBoxFromCornerUnits
        '
        Me.ComboBoxFromCornerUnits.FormattingEnabled = True
        Me.ComboBoxFromCornerUnits.Items.AddRange(New Object() {"ft", "in", "m", "mm"})
        Me.ComboBoxFromCornerUnits.Location = New System.Drawing.Point(63, 71)
        Me.ComboBoxFromCornerUnits.Name = "ComboBoxFromCornerUnits"
        Me.ComboBoxFromCornerUnits.Size = New System.Drawing.Size(46, 21)
        Me.ComboBoxFromCornerUnits.TabIndex = 21
        Me.ComboBoxFromCornerUnits.Text = "ft"
        '
        'CheckBoxAlongPath
        '
        Me.CheckBoxAlongPath.AutoSize = True
        Me.CheckBoxAlongPath.Checked = True
        Me.CheckBoxAlongPath.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxAlongPath.Location = New System.Drawing.Point(10, 23)
        Me.CheckBoxAlongPath.Name = "CheckBoxAlongPath"
        Me.CheckBoxAlongPath.Size = New System.Drawing.Size(113, 17)
        Me.CheckBoxAlongPath.TabIndex = 0
        Me.CheckBoxAlongPath.Text = "Along Lines/Paths"
        Me.CheckBoxAlongPath.UseVisualStyleBackColor = True
        '
        'CheckBoxAtPatheEnd
        '
        Me.CheckBoxAtPatheEnd.AutoSize = True
        Me.CheckBoxAtPatheEnd.Location = New System.Drawing.Point(115, 98)
        Me.CheckBoxAtPatheEnd.Name = "CheckBoxAtPatheEnd"
        Me.CheckBoxAtPatheEnd.Size = New System.Drawing.Size(83, 17)
        Me.CheckBoxAtPatheEnd.TabIndex = 2
        Me.CheckBoxAtPatheEnd.Text = "At Path End"
        Me.CheckBoxAtPatheEnd.UseVisualStyleBackColor = True
        '
        'TextBoxDeviceSpacing
        '
        Me.TextBoxDeviceSpacing.Location = New System.Drawing.Point(67, 45)
        Me.TextBoxDeviceSpacing.Name = "TextBoxDeviceSpacing"
        Me.TextBoxDeviceSpacing.Size = New System.Drawing.Size(36, 20)
        Me.TextBoxDeviceSpacing.TabIndex = 9
        Me.TextBoxDeviceSpacing.Text = "6"
        '
        'CheckBoxAtPathStart
        '
        Me.CheckBoxAtPathStart.AutoSize = True
        Me.CheckBoxAtPathStart.Location = New System.Drawing.Point(10, 98)
        Me.CheckBoxAtPathStart.Name = "CheckBoxAtPathStart"
        Me.CheckBoxAtPathStart.Size = New System.Drawing.Size(86, 17)
        Me.CheckBoxAtPathStart.TabIndex = 1
        Me.CheckBoxAtPathStart.Text = "At Path Start"
        Me.CheckBoxAtPathStart.UseVisualStyleBackColor = True
        '
        'LabelAlongPath1
        '
        Me.LabelAlongPath1.AutoSize = True
        Me.LabelAlongPath1.Location = New System.Drawing.Point(23, 48)
        Me.LabelAlongPath1.Name = "LabelAlongPath1"
        Me.LabelAlongPath1.Size = New System.Drawing.Size(34, 13)
        Me.LabelAlongPath1.TabIndex = 2
        Me.LabelAlongPath1.Text = "Every"
        '
        'ComboBoxIntervalUnits
        '
        Me.ComboBoxIntervalUnits.FormattingEnabled = True
        Me.ComboBoxIntervalUnits.Items.AddRange(New Object() {"ft", "in", "m", "mm"})
        Me.ComboBoxIntervalUnits.Location = New System.Drawing.Point(109, 45)
        Me.ComboBoxIntervalUnits.Name = "ComboBoxIntervalUnits"
        Me.ComboBoxIntervalUnits.Size = New System.Drawing.Size(46, 21)
        Me.ComboBoxIntervalUnits.TabIndex = 20
        Me.ComboBoxIntervalUnits.Text = "ft"
        '
        'LabelAlongPath2
        '
        Me.LabelAlongPath2.AutoSize = True
        Me.LabelAlongPath2.Location = New System.Drawing.Point(115, 74)
        Me.LabelAlongPath2.Name = "LabelAlongPath2"
        Me.LabelAlongPath2.Size = New System.Drawing.Size(65, 13)
        Me.LabelAlongPath2.TabIndex = 15
        Me.LabelAlongPath2.Text = "from corners"
        '
        'TextBoxMinDistanceFromCorners
        '
        Me.TextBoxMinDistanceFromCorners.Location = New System.Drawing.Point(26, 71)
        Me.TextBoxMinDistanceFromCorners.Name = "TextBoxMinDistanceFromCorners"
        Me.TextBoxMinDistanceFromCorners.Size = New System.Drawing.Size(31, 20)
        Me.TextBoxMinDistanceFromCorners.TabIndex = 16
        Me.TextBoxMinDistanceFromCorners.Text = "0"
        '
        'TabPage4
        '
        Me.TabPage4.BackColor = System.Drawing.Color.White
        Me.TabPage4.Controls.Add(Me.ClashViewButton)
        Me.TabPage4.Controls.Add(Me.ModelExportButton)
        Me.TabPage4.Controls.Add(Me.GroupBox4)
        Me.TabPage4.Controls.Add(Me.GroupBox3)
        Me.TabPage4.Controls.Add(Me.AdditionalProgressLabel)
        Me.TabPage4.Controls.Add(Me.AdditionalToolsCancelButton)
        Me.TabPage4.Controls.Add(Me.AdditionalToolsProgressBar)
        Me.TabPage4.Controls.Add(Me.ListOfRevisedSheetsButton)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(492, 584)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "PURGE TOOLS"
        '
        'ClashViewButton
        '
        Me.ClashViewButton.Location = New System.Drawing.Point(61, 335)
        Me.ClashViewButton.Name = "ClashViewButton"
        Me.ClashViewButton.Size = New System.Drawing.Size(206, 23)
        Me.ClashViewButton.TabIndex = 56
        Me.ClashViewButton.Text = "Clash Current View"
        Me.ClashViewButton.UseVisualStyleBackColor = True
        Me.ClashViewButton.Visible = False
        '
        'ModelExportButton
        '
        Me.ModelExportButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ModelExportButton.Location = New System.Drawing.Point(345, 14)
        Me.ModelExportButton.Name = "ModelExportButton"
        Me.ModelExportButton.Size = New System.Drawing.Size(129, 23)
        Me.ModelExportButton.TabIndex = 55
        Me.ModelExportButton.Text = "Model Export Tool"
        Me.ModelExportButton.UseVisualStyleBackColor = True
        Me.ModelExportButton.Visible = False
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.SelectAllButton)
        Me.GroupBox4.Controls.Add(Me.SelectNoneButton)
        Me.GroupBox4.Controls.Add(Me.PurgeButton)
        Me.GroupBox4.Controls.Add(Me.PurgeItemsListBox)
        Me.GroupBox4.Location = New System.Drawing.Point(19, 14)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(266, 311)
        Me.GroupBox4.TabIndex = 53
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Model Clean/Purge"
        '
        'SelectAllButton
        '
        Me.SelectAllButton.Location = New System.Drawing.Point(9, 19)
        Me.SelectAllButton.Name = "SelectAllButton"
        Me.SelectAllButton.Size = New System.Drawing.Size(105, 23)
        Me.SelectAllButton.TabIndex = 55
        Me.SelectAllButton.Text = "Check All"
        Me.SelectAllButton.UseVisualStyleBackColor = True
        '
        'SelectNoneButton
        '
        Me.SelectNoneButton.Location = New System.Drawing.Point(140, 19)
        Me.SelectNoneButton.Name = "SelectNoneButton"
        Me.SelectNoneButton.Size = New System.Drawing.Size(108, 23)
        Me.SelectNoneButton.TabIndex = 54
        Me.SelectNoneButton.Text = "Check None"
        Me.SelectNoneButton.UseVisualStyleBackColor = True
        '
        'PurgeButton
        '
        Me.PurgeButton.Location = New System.Drawing.Point(42, 282)
        Me.PurgeButton.Name = "PurgeButton"
        Me.PurgeButton.Size = New System.Drawing.Size(206, 23)
        Me.PurgeButton.TabIndex = 53
        Me.PurgeButton.Text = "Purge Selected Categories"
        Me.ToolTip1.SetToolTip(Me.PurgeButton, "This tool is not the same as the built in Purge command in Revit.  This tool does" &
        " not remove system, annotation, or embedded families.")
        Me.PurgeButton.UseVisualStyleBackColor = True
        '
        'PurgeItemsListBox
        '
        Me.PurgeItemsListBox.CheckOnClick = True
        Me.PurgeItemsListBox.FormattingEnabled = True
        Me.PurgeItemsListBox.Items.AddRange(New Object() {"3D Views (except default)", "All Section Views", "CAD Links", "Drafting Views", "DWF Links", "Elevation Views", "Legends", "Revit Links", "Schedules", "Sheets", "Unreferenced Section Views", "Unused Families", "Unused Groups"})
        Me.PurgeItemsListBox.Location = New System.Drawing.Point(9, 47)
        Me.PurgeItemsListBox.Name = "PurgeItemsListBox"
        Me.PurgeItemsListBox.Size = New System.Drawing.Size(239, 184)
        Me.PurgeItemsListBox.Sorted = True
        Me.PurgeItemsListBox.TabIndex = 52
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.ParallelProcessesCountTextBox)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Location = New System.Drawing.Point(19, 364)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(425, 57)
        Me.GroupBox3.TabIndex = 51
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Options"
        Me.GroupBox3.Visible = False
        '
        'ParallelProcessesCountTextBox
        '
        Me.ParallelProcessesCountTextBox.Location = New System.Drawing.Point(257, 26)
        Me.ParallelProcessesCountTextBox.Name = "ParallelProcessesCountTextBox"
        Me.ParallelProcessesCountTextBox.Size = New System.Drawing.Size(49, 20)
        Me.ParallelProcessesCountTextBox.TabIndex = 49
        Me.ParallelProcessesCountTextBox.Text = "4"
        Me.ParallelProcessesCountTextBox.Visible = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 29)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(242, 13)
        Me.Label6.TabIndex = 50
        Me.Label6.Text = "Max hyper-threading parallel processes for exports"
        Me.Label6.Visible = False
        '
        'AdditionalProgressLabel
        '
        Me.AdditionalProgressLabel.AutoSize = True
        Me.AdditionalProgressLabel.Location = New System.Drawing.Point(7, 435)
        Me.AdditionalProgressLabel.Name = "AdditionalProgressLabel"
        Me.AdditionalProgressLabel.Size = New System.Drawing.Size(108, 13)
        Me.AdditionalProgressLabel.TabIndex = 48
        Me.AdditionalProgressLabel.Text = "Processing Revisions"
        Me.AdditionalProgressLabel.Visible = False
        '
        'AdditionalToolsCancelButton
        '
        Me.AdditionalToolsCancelButton.Location = New System.Drawing.Point(405, 450)
        Me.AdditionalToolsCancelButton.Name = "AdditionalToolsCancelButton"
        Me.AdditionalToolsCancelButton.Size = New System.Drawing.Size(51, 23)
        Me.AdditionalToolsCancelButton.TabIndex = 47
        Me.AdditionalToolsCancelButton.Text = "Cancel"
        Me.AdditionalToolsCancelButton.UseVisualStyleBackColor = True
        Me.AdditionalToolsCancelButton.Visible = False
        '
        'AdditionalToolsProgressBar
        '
        Me.AdditionalToolsProgressBar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.AdditionalToolsProgressBar.Location = New System.Drawing.Point(6, 454)
        Me.AdditionalToolsProgressBar.Name = "AdditionalToolsProgressBar"
        Me.AdditionalToolsProgressBar.Size = New System.Drawing.Size(393, 14)
        Me.AdditionalToolsProgressBar.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.AdditionalToolsProgressBar.TabIndex = 46
        Me.AdditionalToolsProgressBar.Visible = False
        '
        'ListOfRevisedSheetsButton
        '
        Me.ListOfRevisedSheetsButton.Location = New System.Drawing.Point(431, 109)
        Me.ListOfRevisedSheetsButton.Name = "ListOfRevisedSheetsButton"
        Me.ListOfRevisedSheetsButton.Size = New System.Drawing.Size(29, 23)
        Me.ListOfRevisedSheetsButton.TabIndex = 0
        Me.ListOfRevisedSheetsButton.Text = "List of Sheets with Revisions"
        Me.ToolTip1.SetToolTip(Me.ListOfRevisedSheetsButton, "Create a list in Excel of all revised sheets including revision information (REVI" &
        "SION CLOUDS ONLY, NOT MANUALLY APPLIED REVISION LISTS).")
        Me.ListOfRevisedSheetsButton.UseVisualStyleBackColor = True
        Me.ListOfRevisedSheetsButton.Visible = False
        '
        'ButtonExportLocations
        '
        Me.ButtonExportLocations.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonExportLocations.Location = New System.Drawing.Point(686, 630)
        Me.ButtonExportLocations.Name = "ButtonExportLocations"
        Me.ButtonExportLocations.Size = New System.Drawing.Size(118, 23)
        Me.ButtonExportLocations.TabIndex = 21
        Me.ButtonExportLocations.Text = "Export Locations"
        Me.ButtonExportLocations.UseVisualStyleBackColor = True
        Me.ButtonExportLocations.Visible = False
        '
        'ButtonImportLocations
        '
        Me.ButtonImportLocations.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonImportLocations.Location = New System.Drawing.Point(562, 630)
        Me.ButtonImportLocations.Name = "ButtonImportLocations"
        Me.ButtonImportLocations.Size = New System.Drawing.Size(118, 23)
        Me.ButtonImportLocations.TabIndex = 20
        Me.ButtonImportLocations.Text = "Import Locations"
        Me.ButtonImportLocations.UseVisualStyleBackColor = True
        Me.ButtonImportLocations.Visible = False
        '
        'FinishedLabel
        '
        Me.FinishedLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.FinishedLabel.AutoSize = True
        Me.FinishedLabel.BackColor = System.Drawing.Color.Transparent
        Me.FinishedLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FinishedLabel.ForeColor = System.Drawing.Color.Red
        Me.FinishedLabel.Location = New System.Drawing.Point(56, 658)
        Me.FinishedLabel.Name = "FinishedLabel"
        Me.FinishedLabel.Size = New System.Drawing.Size(58, 13)
        Me.FinishedLabel.TabIndex = 46
        Me.FinishedLabel.Text = "Finished!"
        Me.FinishedLabel.Visible = False
        '
        'ExcelCancelButton
        '
        Me.ExcelCancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ExcelCancelButton.Location = New System.Drawing.Point(473, 669)
        Me.ExcelCancelButton.Name = "ExcelCancelButton"
        Me.ExcelCancelButton.Size = New System.Drawing.Size(76, 23)
        Me.ExcelCancelButton.TabIndex = 45
        Me.ExcelCancelButton.Text = "Cancel"
        Me.ExcelCancelButton.UseVisualStyleBackColor = True
        Me.ExcelCancelButton.Visible = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar1.Location = New System.Drawing.Point(53, 676)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(415, 14)
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar1.TabIndex = 13
        Me.ProgressBar1.Visible = False
        '
        'ItemCountLabel
        '
        Me.ItemCountLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ItemCountLabel.AutoSize = True
        Me.ItemCountLabel.Location = New System.Drawing.Point(559, 628)
        Me.ItemCountLabel.Name = "ItemCountLabel"
        Me.ItemCountLabel.Size = New System.Drawing.Size(154, 13)
        Me.ItemCountLabel.TabIndex = 40
        Me.ItemCountLabel.Text = "0 Elements in Filtered Selection"
        '
        'ToolTip1
        '
        Me.ToolTip1.AutoPopDelay = 7000
        Me.ToolTip1.InitialDelay = 500
        Me.ToolTip1.ReshowDelay = 100
        Me.ToolTip1.Tag = ""
        '
        'LanguageOptionsButton
        '
        Me.LanguageOptionsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LanguageOptionsButton.BackgroundImage = My.Resources.Resources.FlagsSmall
        Me.LanguageOptionsButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.LanguageOptionsButton.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LanguageOptionsButton.ForeColor = System.Drawing.Color.Black
        Me.LanguageOptionsButton.Location = New System.Drawing.Point(772, 5)
        Me.LanguageOptionsButton.Name = "LanguageOptionsButton"
        Me.LanguageOptionsButton.Size = New System.Drawing.Size(110, 27)
        Me.LanguageOptionsButton.TabIndex = 70
        Me.ToolTip1.SetToolTip(Me.LanguageOptionsButton, "Language Options")
        Me.LanguageOptionsButton.UseVisualStyleBackColor = True
        '
        'ButtonCheckAll
        '
        Me.ButtonCheckAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCheckAll.Location = New System.Drawing.Point(749, 38)
        Me.ButtonCheckAll.Name = "ButtonCheckAll"
        Me.ButtonCheckAll.Size = New System.Drawing.Size(91, 23)
        Me.ButtonCheckAll.TabIndex = 74
        Me.ButtonCheckAll.Text = "Check All"
        Me.ToolTip1.SetToolTip(Me.ButtonCheckAll, "Creates selection that only includes the families and types selected in the list " &
        "above.  A quick way to isolate desired families or types.")
        Me.ButtonCheckAll.UseVisualStyleBackColor = True
        '
        'ButtonCheckNone
        '
        Me.ButtonCheckNone.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCheckNone.Location = New System.Drawing.Point(846, 38)
        Me.ButtonCheckNone.Name = "ButtonCheckNone"
        Me.ButtonCheckNone.Size = New System.Drawing.Size(91, 23)
        Me.ButtonCheckNone.TabIndex = 75
        Me.ButtonCheckNone.Text = "Check None"
        Me.ToolTip1.SetToolTip(Me.ButtonCheckNone, "Creates selection that only includes the families and types selected in the list " &
        "above.  A quick way to isolate desired families or types.")
        Me.ButtonCheckNone.UseVisualStyleBackColor = True
        '
        'ButtonCoordintateIn3D
        '
        Me.ButtonCoordintateIn3D.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCoordintateIn3D.Location = New System.Drawing.Point(782, 659)
        Me.ButtonCoordintateIn3D.Name = "ButtonCoordintateIn3D"
        Me.ButtonCoordintateIn3D.Size = New System.Drawing.Size(155, 23)
        Me.ButtonCoordintateIn3D.TabIndex = 78
        Me.ButtonCoordintateIn3D.Text = "Coordinate in 3D View"
        Me.ToolTip1.SetToolTip(Me.ButtonCoordintateIn3D, "Create a new 3D view with the currently filtered elements bold and red in the view" &
        " with other categories transparent.")
        Me.ButtonCoordintateIn3D.UseVisualStyleBackColor = True
        '
        'CheckClashesButton
        '
        Me.CheckClashesButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckClashesButton.Location = New System.Drawing.Point(562, 659)
        Me.CheckClashesButton.Name = "CheckClashesButton"
        Me.CheckClashesButton.Size = New System.Drawing.Size(155, 23)
        Me.CheckClashesButton.TabIndex = 79
        Me.CheckClashesButton.Text = "Find Clashing Elements ..."
        Me.ToolTip1.SetToolTip(Me.CheckClashesButton, "Find all clashing elements in current model that cross through the currently filt" &
        "ered elements and display in a 3D view.")
        Me.CheckClashesButton.UseVisualStyleBackColor = True
        '
        'ViewUserGuideButton
        '
        Me.ViewUserGuideButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ViewUserGuideButton.FlatAppearance.BorderSize = 3
        Me.ViewUserGuideButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ViewUserGuideButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ViewUserGuideButton.ForeColor = System.Drawing.Color.Blue
        Me.ViewUserGuideButton.Location = New System.Drawing.Point(525, 5)
        Me.ViewUserGuideButton.Name = "ViewUserGuideButton"
        Me.ViewUserGuideButton.Size = New System.Drawing.Size(105, 27)
        Me.ViewUserGuideButton.TabIndex = 41
        Me.ViewUserGuideButton.Text = "USER GUIDE"
        Me.ViewUserGuideButton.UseVisualStyleBackColor = True
        Me.ViewUserGuideButton.Visible = False
        '
        'DataGridViewLocations
        '
        Me.DataGridViewLocations.AllowUserToAddRows = False
        Me.DataGridViewLocations.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridViewLocations.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.DataGridViewLocations.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.DataGridViewLocations.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewLocations.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.LocationType, Me.SourceElement, Me.StartPoint, Me.EndPoint, Me.Rotation, Me.CenterPoint, Me.StartTangent, Me.EndTangent, Me.CurvePointsList, Me.Radius, Me.EllipseRadiusX, Me.EllipseRadiusY, Me.SourceDocument})
        Me.DataGridViewLocations.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.DataGridViewLocations.Location = New System.Drawing.Point(562, 65)
        Me.DataGridViewLocations.Name = "DataGridViewLocations"
        Me.DataGridViewLocations.RowHeadersWidth = 25
        Me.DataGridViewLocations.Size = New System.Drawing.Size(375, 559)
        Me.DataGridViewLocations.TabIndex = 71
        Me.DataGridViewLocations.Visible = False
        '
        'LocationType
        '
        Me.LocationType.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.LocationType.HeaderText = "Location Type"
        Me.LocationType.Items.AddRange(New Object() {"POINT", "LINE", "ARC", "ELLIPTICAL ARC", "CIRCLE", "ELLIPSE", "NURB SPLINE", "HERMITE SPLINE", "UNKNOWN"})
        Me.LocationType.Name = "LocationType"
        Me.LocationType.ReadOnly = True
        Me.LocationType.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.LocationType.Width = 92
        '
        'SourceElement
        '
        Me.SourceElement.HeaderText = "Source Element"
        Me.SourceElement.Name = "SourceElement"
        Me.SourceElement.ReadOnly = True
        Me.SourceElement.Width = 98
        '
        'StartPoint
        '
        Me.StartPoint.HeaderText = "Start Point"
        Me.StartPoint.Name = "StartPoint"
        Me.StartPoint.ReadOnly = True
        Me.StartPoint.Width = 75
        '
        'EndPoint
        '
        Me.EndPoint.HeaderText = "End Point"
        Me.EndPoint.Name = "EndPoint"
        Me.EndPoint.ReadOnly = True
        Me.EndPoint.Width = 72
        '
        'Rotation
        '
        Me.Rotation.HeaderText = "Rotation"
        Me.Rotation.Name = "Rotation"
        Me.Rotation.ReadOnly = True
        Me.Rotation.Width = 72
        '
        'CenterPoint
        '
        Me.CenterPoint.HeaderText = "Center Point"
        Me.CenterPoint.Name = "CenterPoint"
        Me.CenterPoint.ReadOnly = True
        Me.CenterPoint.Width = 83
        '
        'StartTangent
        '
        Me.StartTangent.HeaderText = "Start Tangent"
        Me.StartTangent.Name = "StartTangent"
        Me.StartTangent.ReadOnly = True
        Me.StartTangent.Width = 89
        '
        'EndTangent
        '
        Me.EndTangent.HeaderText = "End Tangent"
        Me.EndTangent.Name = "EndTangent"
        Me.EndTangent.ReadOnly = True
        Me.EndTangent.Width = 87
        '
        'CurvePointsList
        '
        Me.CurvePointsList.HeaderText = "Curve Points List"
        Me.CurvePointsList.Name = "CurvePointsList"
        Me.CurvePointsList.ReadOnly = True
        Me.CurvePointsList.Width = 88
        '
        'Radius
        '
        Me.Radius.HeaderText = "Radius"
        Me.Radius.Name = "Radius"
        Me.Radius.ReadOnly = True
        Me.Radius.Width = 65
        '
        'EllipseRadiusX
        '
        Me.EllipseRadiusX.HeaderText = "Ellipse RadiusX"
        Me.EllipseRadiusX.Name = "EllipseRadiusX"
        Me.EllipseRadiusX.ReadOnly = True
        Me.EllipseRadiusX.Width = 97
        '
        'EllipseRadiusY
        '
        Me.EllipseRadiusY.HeaderText = "Ellipse RadiusY"
        Me.EllipseRadiusY.Name = "EllipseRadiusY"
        Me.EllipseRadiusY.ReadOnly = True
        Me.EllipseRadiusY.Width = 97
        '
        'SourceDocument
        '
        Me.SourceDocument.HeaderText = "Source Document"
        Me.SourceDocument.Name = "SourceDocument"
        Me.SourceDocument.ReadOnly = True
        Me.SourceDocument.Width = 108
        '
        'LabelLocations
        '
        Me.LabelLocations.AutoSize = True
        Me.LabelLocations.Location = New System.Drawing.Point(559, 46)
        Me.LabelLocations.Name = "LabelLocations"
        Me.LabelLocations.Size = New System.Drawing.Size(145, 13)
        Me.LabelLocations.TabIndex = 72
        Me.LabelLocations.Text = "Locations to Create Elements"
        Me.LabelLocations.Visible = False
        '
        'TreeViewFamilyAndTypes
        '
        Me.TreeViewFamilyAndTypes.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TreeViewFamilyAndTypes.CheckBoxes = True
        Me.TreeViewFamilyAndTypes.Location = New System.Drawing.Point(562, 65)
        Me.TreeViewFamilyAndTypes.Margin = New System.Windows.Forms.Padding(2)
        Me.TreeViewFamilyAndTypes.Name = "TreeViewFamilyAndTypes"
        Me.TreeViewFamilyAndTypes.Size = New System.Drawing.Size(375, 559)
        Me.TreeViewFamilyAndTypes.TabIndex = 73
        '
        'WatchVideoButton
        '
        Me.WatchVideoButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WatchVideoButton.FlatAppearance.BorderSize = 3
        Me.WatchVideoButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.WatchVideoButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WatchVideoButton.ForeColor = System.Drawing.Color.Blue
        Me.WatchVideoButton.Location = New System.Drawing.Point(636, 5)
        Me.WatchVideoButton.Name = "WatchVideoButton"
        Me.WatchVideoButton.Size = New System.Drawing.Size(130, 27)
        Me.WatchVideoButton.TabIndex = 77
        Me.WatchVideoButton.Text = "TRAINING VIDEO"
        Me.WatchVideoButton.UseVisualStyleBackColor = True
        '
        'ButtonColorTimer
        '
        Me.ButtonColorTimer.Interval = 7000
        '
        'ParameterXfmrForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(961, 699)
        Me.Controls.Add(Me.CheckClashesButton)
        Me.Controls.Add(Me.ButtonCoordintateIn3D)
        Me.Controls.Add(Me.WatchVideoButton)
        Me.Controls.Add(Me.ButtonCheckNone)
        Me.Controls.Add(Me.ButtonCheckAll)
        Me.Controls.Add(Me.LabelLocations)
        Me.Controls.Add(Me.ButtonImportLocations)
        Me.Controls.Add(Me.ButtonExportLocations)
        Me.Controls.Add(Me.LanguageOptionsButton)
        Me.Controls.Add(Me.ViewUserGuideButton)
        Me.Controls.Add(Me.FinishedLabel)
        Me.Controls.Add(Me.ExcelCancelButton)
        Me.Controls.Add(Me.ItemCountLabel)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.FilterWholeSelectionButton)
        Me.Controls.Add(Me.RegLabel)
        Me.Controls.Add(Me.ItemizeTypesCheckBox)
        Me.Controls.Add(Me.RegisterButton)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label_listbox)
        Me.Controls.Add(Me.DataGridViewLocations)
        Me.Controls.Add(Me.TreeViewFamilyAndTypes)
        Me.Controls.Add(Me.ItemListBox)
        Me.Controls.Add(Me.FormSkin1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(961, 699)
        Me.Name = "ParameterXfmrForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Model Manager / Parameter Transformer"
        Me.TransparencyKey = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(1, Byte), Integer), CType(CType(1, Byte), Integer), CType(CType(1, Byte), Integer))
        Me.ItemTypeGroup.ResumeLayout(False)
        Me.ItemTypeGroup.PerformLayout()
        Me.ParameterGroup.ResumeLayout(False)
        Me.ParameterGroup.PerformLayout()
        Me.ValueGroup.ResumeLayout(False)
        Me.ValueGroup.PerformLayout()
        Me.SequenceGroup.ResumeLayout(False)
        Me.SequenceGroup.PerformLayout()
        Me.SelectionGroup.ResumeLayout(False)
        Me.SelectionGroup.PerformLayout()
        Me.ParameterLocationGroup.ResumeLayout(False)
        Me.ParameterLocationGroup.PerformLayout()
        Me.FilterByParamGroupBox.ResumeLayout(False)
        Me.FilterByParamGroupBox.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabPage5.ResumeLayout(False)
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBoxLocationOffset.ResumeLayout(False)
        Me.GroupBoxLocationOffset.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBoxPlacementOptions.ResumeLayout(False)
        Me.GroupBoxPlacementOptions.PerformLayout()
        Me.GroupBoxPerimeter.ResumeLayout(False)
        Me.GroupBoxPerimeter.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.DataGridViewLocations, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
