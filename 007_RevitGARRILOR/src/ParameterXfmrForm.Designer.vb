Partial Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        ItemListBox = New ListBox()
        RadioButton_selecteditemsonly = New RadioButton()
        RadioButton_sequential = New RadioButton()
        RadioButton_value = New RadioButton()
        RadioButton_contains = New RadioButton()
        RadioButton_byname = New RadioButton()
        RadioButton_entireproject = New RadioButton()
        button_runvaluechanger = New Button()
        ItemTypeGroup = New GroupBox()
        CheckBoxUseElementTypes = New CheckBox()
        TextBoxCategoryFilter = New TextBox()
        PresetsComboBox = New ComboBox()
        ManagePresetsButton = New Button()
        SaveAsPresetButton = New Button()
        ClearCategoriesButton = New Button()
        RemoveCategoryFromListButton = New Button()
        AddCategoryToListButton = New Button()
        CategoriesToUseListBox = New ListBox()
        PresetsRadioButton = New RadioButton()
        Label3 = New Label()
        DisciplineComboBox = New ComboBox()
        CategoryListBox = New ListBox()
        OtherRadioButton = New RadioButton()
        ParameterGroup = New GroupBox()
        textbox_byname = New ComboBox()
        ParamStatsButton = New Button()
        ValueGroup = New GroupBox()
        ComboBox_CopyFromParameter = New ComboBox()
        CheckBoxCopyFromParameter = New CheckBox()
        TextBox_replace = New ComboBox()
        textbox_value = New ComboBox()
        ContainsLabel = New Label()
        CheckBox_FindReplace = New CheckBox()
        SequenceGroup = New GroupBox()
        textbox_useparamasprefix = New ComboBox()
        TextBox_digits = New ComboBox()
        CheckBox_useparamasprefix = New CheckBox()
        textbox_prefix = New ComboBox()
        textbox_startat = New ComboBox()
        Label_digits = New Label()
        Label_Maintain = New Label()
        CheckBox_ForceZeros = New CheckBox()
        CheckBox_Prefix = New CheckBox()
        Label_StartAt = New Label()
        Label_truefalse2 = New Label()
        Label_truefalse = New Label()
        SelectionGroup = New GroupBox()
        CheckBoxExcludeCurrentModel = New CheckBox()
        CheckedListBoxLinks = New CheckedListBox()
        RadioButton_CurrentView = New RadioButton()
        IncludeLinkedFilesCheckBox = New CheckBox()
        ParameterLocationGroup = New GroupBox()
        RadioButton_TypeOrInstance = New RadioButton()
        RadioButton_TypeOnly = New RadioButton()
        RadioButton_InstanceOnly = New RadioButton()
        Label_listbox = New Label()
        FilterSelectionButton = New Button()
        Label2 = New Label()
        ItemizeTypesCheckBox = New CheckBox()
        RegLabel = New Label()
        FilterByParamComboBox = New ComboBox()
        FilterByValueTextBox = New TextBox()
        FilterByParamGroupBox = New GroupBox()
        FilterByTypeRadioButton = New RadioButton()
        FilterByEitherRadioButton = New RadioButton()
        FilterByInstanceRadioButton = New RadioButton()
        Label5 = New Label()
        FilterByCompareTypeComboBox = New ComboBox()
        Label4 = New Label()
        FilterWholeSelectionButton = New Button()
        TabControl1 = New TabControl()
        TabPage1 = New TabPage()
        ImportHTMLElementsButton = New Button()
        TabPage2 = New TabPage()
        GroupBox9 = New GroupBox()
        ButtonMoveClosest = New Button()
        CheckBoxMoveClosestMoveClosestGUID = New CheckBox()
        CheckBoxMoveClosestZ = New CheckBox()
        CheckBoxMoveClosestY = New CheckBox()
        CheckBoxMoveClosestX = New CheckBox()
        Label16 = New Label()
        Label15 = New Label()
        Label14 = New Label()
        Label13 = New Label()
        ComboBoxMoveClosestUnits = New ComboBox()
        TextBoxMoveClosestDistance = New TextBox()
        ComboBoxMoveClosestModel = New ComboBox()
        ComboBoxMoveClosestCategory = New ComboBox()
        DeleteElementsButton = New Button()
        TabPage3 = New TabPage()
        GroupBox2 = New GroupBox()
        WriteParamFromXLButton = New Button()
        ImportDataNotInFilterCheckBox = New CheckBox()
        EnableParamCreateCheckBox = New CheckBox()
        ImportLabel = New Label()
        GroupBox1 = New GroupBox()
        MultiSchedLabel = New Label()
        UseTemplateElementsButton = New Button()
        UseNewCreationParametersRadioButton = New RadioButton()
        ExportToCSVButton = New Button()
        ExportToExcelButton = New Button()
        ParamListSearchTextBox = New TextBox()
        UseProjectPathCheckBox = New CheckBox()
        SearchLabel = New Label()
        ExportOneInstancePerTypeCheckBox = New CheckBox()
        UseScheduledElementsButton = New Button()
        TemplateBrowseButton = New Button()
        TemplatePathTextBox = New TextBox()
        EnableDataValidationCheckbox = New CheckBox()
        ClearParamToUseButton = New Button()
        EditExistingButton = New Button()
        MoveUpButton = New Button()
        ExportLabel = New Label()
        MoveDownButton = New Button()
        RemoveFromListButton = New Button()
        AddToListButton = New Button()
        ListBoxParamsToExport = New ListBox()
        ListBoxParams = New ListBox()
        ListBoxSchedules = New ListBox()
        RadioButtonExistingFile = New RadioButton()
        RadioButtonExistingTemplate = New RadioButton()
        RadioButtonScheduledParams = New RadioButton()
        RadioButtonSelectedParams = New RadioButton()
        TabPage5 = New TabPage()
        ButtonRecalcLocations = New Button()
        GroupBox8 = New GroupBox()
        CreateNewTypesCheckBox = New CheckBox()
        GroupBox7 = New GroupBox()
        Label12 = New Label()
        Label9 = New Label()
        ComboBoxTransfer2Parameter = New ComboBox()
        ComboBoxTransferFromParameter = New ComboBox()
        GroupBox6 = New GroupBox()
        RadioButtonHorizontal = New RadioButton()
        RadioButtonVertical = New RadioButton()
        CheckBoxDeleteSourceElements = New CheckBox()
        ButtonCreateAtLocations = New Button()
        ButtonSaveAsPresetCreate = New Button()
        ButtonRemoveFamilyTypes = New Button()
        ButtonManagePresetCreate = New Button()
        ListBoxFamilyTypesToCreate = New ListBox()
        ButtonAddToCreate = New Button()
        ComboBoxPresetCreate = New ComboBox()
        LabelFamilyType = New Label()
        ComboBoxFamilyType = New ComboBox()
        ComboBoxCategory = New ComboBox()
        RadioButtonPresetCreate = New RadioButton()
        RadioButtonCategorySelect = New RadioButton()
        GroupBoxLocationOffset = New GroupBox()
        TextBoxAngleOffset = New TextBox()
        Label1 = New Label()
        ComboBoxOffsetUnits = New ComboBox()
        Label11 = New Label()
        TextBoxZOffset = New TextBox()
        TextBoxYOffset = New TextBox()
        TextBoxXOffset = New TextBox()
        Label10 = New Label()
        Label8 = New Label()
        Label7 = New Label()
        CheckBoxRelativeOffset = New CheckBox()
        GroupBox5 = New GroupBox()
        ComboBoxGeometryToUse = New ComboBox()
        LabelGeometryToUse = New Label()
        GroupBoxPlacementOptions = New GroupBox()
        Z_DnCheckBox = New CheckBox()
        RadioButtonClosestWall = New RadioButton()
        RadioButtonPerimeter = New RadioButton()
        Z_UpCheckBox = New CheckBox()
        RadioButtonDirection = New RadioButton()
        RightCheckBox = New CheckBox()
        DownCheckBox = New CheckBox()
        UpCheckBox = New CheckBox()
        LeftCheckBox = New CheckBox()
        RadioButtonRayCast = New RadioButton()
        RadioButtonSamePlace = New RadioButton()
        GroupBoxPerimeter = New GroupBox()
        ComboBoxFromCornerUnits = New ComboBox()
        CheckBoxAlongPath = New CheckBox()
        CheckBoxAtPatheEnd = New CheckBox()
        TextBoxDeviceSpacing = New TextBox()
        CheckBoxAtPathStart = New CheckBox()
        LabelAlongPath1 = New Label()
        ComboBoxIntervalUnits = New ComboBox()
        LabelAlongPath2 = New Label()
        TextBoxMinDistanceFromCorners = New TextBox()
        TabPage4 = New TabPage()
        ClashViewButton = New Button()
        ModelExportButton = New Button()
        GroupBox4 = New GroupBox()
        SelectAllButton = New Button()
        SelectNoneButton = New Button()
        PurgeButton = New Button()
        PurgeItemsListBox = New CheckedListBox()
        GroupBox3 = New GroupBox()
        ParallelProcessesCountTextBox = New TextBox()
        Label6 = New Label()
        AdditionalProgressLabel = New Label()
        AdditionalToolsCancelButton = New Button()
        AdditionalToolsProgressBar = New ProgressBar()
        ListOfRevisedSheetsButton = New Button()
        ButtonExportLocations = New Button()
        ButtonImportLocations = New Button()
        FinishedLabel = New Label()
        ExcelCancelButton = New Button()
        ProgressBar1 = New ProgressBar()
        ItemCountLabel = New Label()
        ToolTip1 = New ToolTip(components)
        LanguageOptionsButton = New Button()
        ButtonCheckAll = New Button()
        ButtonCheckNone = New Button()
        ButtonCoordintateIn3D = New Button()
        CheckClashesButton = New Button()
        ViewUserGuideButton = New Button()
        DataGridViewLocations = New DataGridView()
        LocationType = New DataGridViewComboBoxColumn()
        SourceElement = New DataGridViewTextBoxColumn()
        StartPoint = New DataGridViewTextBoxColumn()
        EndPoint = New DataGridViewTextBoxColumn()
        Rotation = New DataGridViewTextBoxColumn()
        CenterPoint = New DataGridViewTextBoxColumn()
        StartTangent = New DataGridViewTextBoxColumn()
        EndTangent = New DataGridViewTextBoxColumn()
        CurvePointsList = New DataGridViewTextBoxColumn()
        Radius = New DataGridViewTextBoxColumn()
        EllipseRadiusX = New DataGridViewTextBoxColumn()
        EllipseRadiusY = New DataGridViewTextBoxColumn()
        SourceDocument = New DataGridViewTextBoxColumn()
        LabelLocations = New Label()
        TreeViewFamilyAndTypes = New TreeView()
        WatchVideoButton = New Button()
        ButtonColorTimer = New Timer(components)
        ItemTypeGroup.SuspendLayout()
        ParameterGroup.SuspendLayout()
        ValueGroup.SuspendLayout()
        SequenceGroup.SuspendLayout()
        SelectionGroup.SuspendLayout()
        ParameterLocationGroup.SuspendLayout()
        FilterByParamGroupBox.SuspendLayout()
        TabControl1.SuspendLayout()
        TabPage1.SuspendLayout()
        TabPage2.SuspendLayout()
        GroupBox9.SuspendLayout()
        TabPage3.SuspendLayout()
        GroupBox2.SuspendLayout()
        GroupBox1.SuspendLayout()
        TabPage5.SuspendLayout()
        GroupBox8.SuspendLayout()
        GroupBox7.SuspendLayout()
        GroupBox6.SuspendLayout()
        GroupBoxLocationOffset.SuspendLayout()
        GroupBox5.SuspendLayout()
        GroupBoxPlacementOptions.SuspendLayout()
        GroupBoxPerimeter.SuspendLayout()
        TabPage4.SuspendLayout()
        GroupBox4.SuspendLayout()
        GroupBox3.SuspendLayout()
        CType(DataGridViewLocations, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' ItemListBox
        ' 
        ItemListBox.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        ItemListBox.FormattingEnabled = True
        ItemListBox.ItemHeight = 15
        ItemListBox.Location = New Point(622, 75)
        ItemListBox.Margin = New Padding(4, 3, 4, 3)
        ItemListBox.Name = "ItemListBox"
        ItemListBox.ScrollAlwaysVisible = True
        ItemListBox.SelectionMode = SelectionMode.MultiExtended
        ItemListBox.Size = New Size(471, 619)
        ItemListBox.Sorted = True
        ItemListBox.TabIndex = 2
        ItemListBox.Visible = False
        ' 
        ' RadioButton_selecteditemsonly
        ' 
        RadioButton_selecteditemsonly.AutoSize = True
        RadioButton_selecteditemsonly.Checked = True
        RadioButton_selecteditemsonly.Location = New Point(26, 74)
        RadioButton_selecteditemsonly.Margin = New Padding(4, 3, 4, 3)
        RadioButton_selecteditemsonly.Name = "RadioButton_selecteditemsonly"
        RadioButton_selecteditemsonly.Size = New Size(101, 19)
        RadioButton_selecteditemsonly.TabIndex = 0
        RadioButton_selecteditemsonly.TabStop = True
        RadioButton_selecteditemsonly.Text = "Selected Items"
        RadioButton_selecteditemsonly.UseVisualStyleBackColor = True
        ' 
        ' RadioButton_sequential
        ' 
        RadioButton_sequential.AutoSize = True
        RadioButton_sequential.Location = New Point(21, 128)
        RadioButton_sequential.Margin = New Padding(4, 3, 4, 3)
        RadioButton_sequential.Name = "RadioButton_sequential"
        RadioButton_sequential.Size = New Size(83, 19)
        RadioButton_sequential.TabIndex = 1
        RadioButton_sequential.TabStop = True
        RadioButton_sequential.Text = "Sequential:"
        RadioButton_sequential.UseVisualStyleBackColor = True
        ' 
        ' RadioButton_value
        ' 
        RadioButton_value.AutoSize = True
        RadioButton_value.Checked = True
        RadioButton_value.Location = New Point(21, Yearnum)
        RadioButton_value.Margin = New Padding(4, 3, 4, 3)
        RadioButton_value.Name = "RadioButton_value"
        RadioButton_value.Size = New Size(56, 19)
        RadioButton_value.TabIndex = 0
        RadioButton_value.TabStop = True
        RadioButton_value.Text = "Value:"
        RadioButton_value.UseVisualStyleBackColor = True
        ' 
        ' RadioButton_contains
        ' 
        RadioButton_contains.AutoSize = True
        RadioButton_contains.Location = New Point(125, 22)
        RadioButton_contains.Margin = New Padding(4, 3, 4, 3)
        RadioButton_contains.Name = "RadioButton_contains"
        RadioButton_contains.Size = New Size(75, 19)
        RadioButton_contains.TabIndex = 1
        RadioButton_contains.Text = "Contains:"
        RadioButton_contains.UseVisualStyleBackColor = True
        ' 
        ' RadioButton_byname
        ' 
        RadioButton_byname.AutoSize = True
        RadioButton_byname.Checked = True
        RadioButton_byname.Location = New Point(23, 22)
        RadioButton_byname.Margin = New Padding(4, 3, 4, 3)
        RadioButton_byname.Name = "RadioButton_byname"
        RadioButton_byname.Size = New Size(76, 19)
        RadioButton_byname.TabIndex = 0
        RadioButton_byname.TabStop = True
        RadioButton_byname.Text = "By Name:"
        RadioButton_byname.UseVisualStyleBackColor = True
        ' 
        ' RadioButton_entireproject
        ' 
        RadioButton_entireproject.AutoSize = True
        RadioButton_entireproject.Location = New Point(26, 22)
        RadioButton_entireproject.Margin = New Padding(4, 3, 4, 3)
        RadioButton_entireproject.Name = "RadioButton_entireproject"
        RadioButton_entireproject.Size = New Size(95, 19)
        RadioButton_entireproject.TabIndex = 1
        RadioButton_entireproject.Text = "Entire Project"
        RadioButton_entireproject.UseVisualStyleBackColor = True
        ' 
        ' button_runvaluechanger
        ' 
        button_runvaluechanger.BackColor = Color.White
        button_runvaluechanger.Location = New Point(358, 408)
        button_runvaluechanger.Margin = New Padding(4, 3, 4, 3)
        button_runvaluechanger.Name = "button_runvaluechanger"
        button_runvaluechanger.Size = New Size(175, 27)
        button_runvaluechanger.TabIndex = 7
        button_runvaluechanger.Text = "Modify Parameters"
        ToolTip1.SetToolTip(button_runvaluechanger, "Does not modify elements in linked models.")
        button_runvaluechanger.UseVisualStyleBackColor = True
        ' 
        ' ItemTypeGroup
        ' 
        ItemTypeGroup.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left
        ItemTypeGroup.Controls.Add(CheckBoxUseElementTypes)
        ItemTypeGroup.Controls.Add(TextBoxCategoryFilter)
        ItemTypeGroup.Controls.Add(PresetsComboBox)
        ItemTypeGroup.Controls.Add(ManagePresetsButton)
        ItemTypeGroup.Controls.Add(SaveAsPresetButton)
        ItemTypeGroup.Controls.Add(ClearCategoriesButton)
        ItemTypeGroup.Controls.Add(RemoveCategoryFromListButton)
        ItemTypeGroup.Controls.Add(AddCategoryToListButton)
        ItemTypeGroup.Controls.Add(CategoriesToUseListBox)
        ItemTypeGroup.Controls.Add(PresetsRadioButton)
        ItemTypeGroup.Controls.Add(Label3)
        ItemTypeGroup.Controls.Add(DisciplineComboBox)
        ItemTypeGroup.Controls.Add(CategoryListBox)
        ItemTypeGroup.Controls.Add(OtherRadioButton)
        ItemTypeGroup.Location = New Point(7, 117)
        ItemTypeGroup.Margin = New Padding(4, 3, 4, 3)
        ItemTypeGroup.Name = "ItemTypeGroup"
        ItemTypeGroup.Padding = New Padding(4, 3, 4, 3)
        ItemTypeGroup.Size = New Size(560, 413)
        ItemTypeGroup.TabIndex = 1
        ItemTypeGroup.TabStop = False
        ItemTypeGroup.Text = "Filter Categories:"
        ' 
        ' CheckBoxUseElementTypes
        ' 
        CheckBoxUseElementTypes.AutoSize = True
        CheckBoxUseElementTypes.Location = New Point(146, 18)
        CheckBoxUseElementTypes.Margin = New Padding(4, 3, 4, 3)
        CheckBoxUseElementTypes.Name = "CheckBoxUseElementTypes"
        CheckBoxUseElementTypes.Size = New Size(280, 19)
        CheckBoxUseElementTypes.TabIndex = 46
        CheckBoxUseElementTypes.Text = "Filter for Element Types and not Model Elements"
        ToolTip1.SetToolTip(CheckBoxUseElementTypes, "This will give access to element type settings not normally visible.  This is not for editing type parameters of elements which can be done without this setting. ")
        CheckBoxUseElementTypes.UseVisualStyleBackColor = True
        ' 
        ' TextBoxCategoryFilter
        ' 
        TextBoxCategoryFilter.Enabled = False
        TextBoxCategoryFilter.Location = New Point(271, 78)
        TextBoxCategoryFilter.Margin = New Padding(4, 3, 4, 3)
        TextBoxCategoryFilter.Name = "TextBoxCategoryFilter"
        TextBoxCategoryFilter.Size = New Size(153, 23)
        TextBoxCategoryFilter.TabIndex = 23
        TextBoxCategoryFilter.TabStop = False
        ' 
        ' PresetsComboBox
        ' 
        PresetsComboBox.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        PresetsComboBox.AutoCompleteSource = AutoCompleteSource.ListItems
        PresetsComboBox.DropDownWidth = 200
        PresetsComboBox.FormattingEnabled = True
        PresetsComboBox.Items.AddRange(New Object() {"All Items", "All Items (Non-system)", "Views", "Sheets", "____________________________________________", "Plumbing Fixtures", "Mechanical Equipment", "Mechanical Equip w/Elec Connectors", "Spaces", "Air Terminals", "____________________________________________", "Electrical Equipment", "Electrical Fixtures", "Lighting Fixtures", "Lighting Devices", "Circuits"})
        PresetsComboBox.Location = New Point(146, 44)
        PresetsComboBox.Margin = New Padding(4, 3, 4, 3)
        PresetsComboBox.Name = "PresetsComboBox"
        PresetsComboBox.Size = New Size(235, 23)
        PresetsComboBox.TabIndex = 37
        PresetsComboBox.Text = "All Items"
        ' 
        ' ManagePresetsButton
        ' 
        ManagePresetsButton.Location = New Point(388, 42)
        ManagePresetsButton.Margin = New Padding(4, 3, 4, 3)
        ManagePresetsButton.Name = "ManagePresetsButton"
        ManagePresetsButton.Size = New Size(164, 27)
        ManagePresetsButton.TabIndex = 44
        ManagePresetsButton.Text = "Manage Presets"
        ManagePresetsButton.UseVisualStyleBackColor = True
        ' 
        ' SaveAsPresetButton
        ' 
        SaveAsPresetButton.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        SaveAsPresetButton.Enabled = False
        SaveAsPresetButton.Location = New Point(271, 376)
        SaveAsPresetButton.Margin = New Padding(4, 3, 4, 3)
        SaveAsPresetButton.Name = "SaveAsPresetButton"
        SaveAsPresetButton.Size = New Size(186, 27)
        SaveAsPresetButton.TabIndex = 43
        SaveAsPresetButton.Text = "Save As Preset"
        SaveAsPresetButton.UseVisualStyleBackColor = True
        ' 
        ' ClearCategoriesButton
        ' 
        ClearCategoriesButton.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        ClearCategoriesButton.Enabled = False
        ClearCategoriesButton.Location = New Point(479, 376)
        ClearCategoriesButton.Margin = New Padding(4, 3, 4, 3)
        ClearCategoriesButton.Name = "ClearCategoriesButton"
        ClearCategoriesButton.Size = New Size(74, 27)
        ClearCategoriesButton.TabIndex = 42
        ClearCategoriesButton.TabStop = False
        ClearCategoriesButton.Text = "Clear"
        ClearCategoriesButton.UseVisualStyleBackColor = True
        ' 
        ' RemoveCategoryFromListButton
        ' 
        RemoveCategoryFromListButton.Enabled = False
        RemoveCategoryFromListButton.Location = New Point(270, 219)
        RemoveCategoryFromListButton.Margin = New Padding(4, 3, 4, 3)
        RemoveCategoryFromListButton.Name = "RemoveCategoryFromListButton"
        RemoveCategoryFromListButton.Size = New Size(38, 27)
        RemoveCategoryFromListButton.TabIndex = 41
        RemoveCategoryFromListButton.TabStop = False
        RemoveCategoryFromListButton.Text = "<<"
        RemoveCategoryFromListButton.UseVisualStyleBackColor = True
        ' 
        ' AddCategoryToListButton
        ' 
        AddCategoryToListButton.Enabled = False
        AddCategoryToListButton.Location = New Point(270, 186)
        AddCategoryToListButton.Margin = New Padding(4, 3, 4, 3)
        AddCategoryToListButton.Name = "AddCategoryToListButton"
        AddCategoryToListButton.Size = New Size(38, 27)
        AddCategoryToListButton.TabIndex = 40
        AddCategoryToListButton.TabStop = False
        AddCategoryToListButton.Text = ">>"
        AddCategoryToListButton.UseVisualStyleBackColor = True
        ' 
        ' CategoriesToUseListBox
        ' 
        CategoriesToUseListBox.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left
        CategoriesToUseListBox.Enabled = False
        CategoriesToUseListBox.FormattingEnabled = True
        CategoriesToUseListBox.HorizontalScrollbar = True
        CategoriesToUseListBox.ItemHeight = 15
        CategoriesToUseListBox.Location = New Point(320, 107)
        CategoriesToUseListBox.Margin = New Padding(4, 3, 4, 3)
        CategoriesToUseListBox.Name = "CategoriesToUseListBox"
        CategoriesToUseListBox.Size = New Size(233, 244)
        CategoriesToUseListBox.Sorted = True
        CategoriesToUseListBox.TabIndex = 39
        CategoriesToUseListBox.TabStop = False
        ' 
        ' PresetsRadioButton
        ' 
        PresetsRadioButton.AutoSize = True
        PresetsRadioButton.Checked = True
        PresetsRadioButton.Location = New Point(26, 45)
        PresetsRadioButton.Margin = New Padding(4, 3, 4, 3)
        PresetsRadioButton.Name = "PresetsRadioButton"
        PresetsRadioButton.Size = New Size(62, 19)
        PresetsRadioButton.TabIndex = 38
        PresetsRadioButton.TabStop = True
        PresetsRadioButton.Text = "Presets"
        PresetsRadioButton.UseVisualStyleBackColor = True
        ' 
        ' Label3
        ' 
        Label3.AutoSize = True
        Label3.Location = New Point(200, 83)
        Label3.Margin = New Padding(4, 0, 4, 0)
        Label3.Name = "Label3"
        Label3.Size = New Size(45, 15)
        Label3.TabIndex = Yearnum
        Label3.Text = "Search:"
        ' 
        ' DisciplineComboBox
        ' 
        DisciplineComboBox.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        DisciplineComboBox.Enabled = False
        DisciplineComboBox.FormattingEnabled = True
        DisciplineComboBox.Location = New Point(98, 378)
        DisciplineComboBox.Margin = New Padding(4, 3, 4, 3)
        DisciplineComboBox.Name = "DisciplineComboBox"
        DisciplineComboBox.Size = New Size(143, 23)
        DisciplineComboBox.TabIndex = 24
        DisciplineComboBox.TabStop = False
        DisciplineComboBox.Visible = False
        ' 
        ' CategoryListBox
        ' 
        CategoryListBox.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left
        CategoryListBox.Enabled = False
        CategoryListBox.FormattingEnabled = True
        CategoryListBox.HorizontalScrollbar = True
        CategoryListBox.ItemHeight = 15
        CategoryListBox.Location = New Point(48, 107)
        CategoryListBox.Margin = New Padding(4, 3, 4, 3)
        CategoryListBox.Name = "CategoryListBox"
        CategoryListBox.SelectionMode = SelectionMode.MultiExtended
        CategoryListBox.Size = New Size(206, 244)
        CategoryListBox.Sorted = True
        CategoryListBox.TabIndex = 16
        CategoryListBox.TabStop = False
        ' 
        ' OtherRadioButton
        ' 
        OtherRadioButton.AutoSize = True
        OtherRadioButton.Location = New Point(26, 80)
        OtherRadioButton.Margin = New Padding(4, 3, 4, 3)
        OtherRadioButton.Name = "OtherRadioButton"
        OtherRadioButton.Size = New Size(96, 19)
        OtherRadioButton.TabIndex = 13
        OtherRadioButton.Text = "Custom Filter"
        OtherRadioButton.UseVisualStyleBackColor = True
        ' 
        ' ParameterGroup
        ' 
        ParameterGroup.Controls.Add(textbox_byname)
        ParameterGroup.Controls.Add(RadioButton_byname)
        ParameterGroup.Controls.Add(RadioButton_contains)
        ParameterGroup.Location = New Point(7, 7)
        ParameterGroup.Margin = New Padding(4, 3, 4, 3)
        ParameterGroup.Name = "ParameterGroup"
        ParameterGroup.Padding = New Padding(4, 3, 4, 3)
        ParameterGroup.Size = New Size(526, 52)
        ParameterGroup.TabIndex = 4
        ParameterGroup.TabStop = False
        ParameterGroup.Text = "Parameter to Change:"
        ' 
        ' textbox_byname
        ' 
        textbox_byname.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        textbox_byname.AutoCompleteSource = AutoCompleteSource.ListItems
        textbox_byname.FormattingEnabled = True
        textbox_byname.Location = New Point(224, 17)
        textbox_byname.Margin = New Padding(4, 3, 4, 3)
        textbox_byname.Name = "textbox_byname"
        textbox_byname.Size = New Size(182, 23)
        textbox_byname.Sorted = True
        textbox_byname.TabIndex = 10
        ' 
        ' ParamStatsButton
        ' 
        ParamStatsButton.Location = New Point(351, 18)
        ParamStatsButton.Margin = New Padding(4, 3, 4, 3)
        ParamStatsButton.Name = "ParamStatsButton"
        ParamStatsButton.Size = New Size(168, 23)
        ParamStatsButton.TabIndex = 7
        ParamStatsButton.Text = "Parameter Statistics"
        ParamStatsButton.UseVisualStyleBackColor = True
        ' 
        ' ValueGroup
        ' 
        ValueGroup.Controls.Add(ComboBox_CopyFromParameter)
        ValueGroup.Controls.Add(CheckBoxCopyFromParameter)
        ValueGroup.Controls.Add(TextBox_replace)
        ValueGroup.Controls.Add(textbox_value)
        ValueGroup.Controls.Add(ContainsLabel)
        ValueGroup.Controls.Add(CheckBox_FindReplace)
        ValueGroup.Controls.Add(RadioButton_value)
        ValueGroup.Controls.Add(SequenceGroup)
        ValueGroup.Controls.Add(RadioButton_sequential)
        ValueGroup.Controls.Add(Label_truefalse2)
        ValueGroup.Controls.Add(Label_truefalse)
        ValueGroup.Location = New Point(7, 126)
        ValueGroup.Margin = New Padding(4, 3, 4, 3)
        ValueGroup.Name = "ValueGroup"
        ValueGroup.Padding = New Padding(4, 3, 4, 3)
        ValueGroup.Size = New Size(526, 276)
        ValueGroup.TabIndex = 5
        ValueGroup.TabStop = False
        ValueGroup.Text = "Value:"
        ' 
        ' ComboBox_CopyFromParameter
        ' 
        ComboBox_CopyFromParameter.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        ComboBox_CopyFromParameter.AutoCompleteSource = AutoCompleteSource.ListItems
        ComboBox_CopyFromParameter.FormattingEnabled = True
        ComboBox_CopyFromParameter.Location = New Point(236, 90)
        ComboBox_CopyFromParameter.Margin = New Padding(4, 3, 4, 3)
        ComboBox_CopyFromParameter.Name = "ComboBox_CopyFromParameter"
        ComboBox_CopyFromParameter.Size = New Size(230, 23)
        ComboBox_CopyFromParameter.Sorted = True
        ComboBox_CopyFromParameter.TabIndex = 38
        ComboBox_CopyFromParameter.Visible = False
        ' 
        ' CheckBoxCopyFromParameter
        ' 
        CheckBoxCopyFromParameter.AutoSize = True
        CheckBoxCopyFromParameter.Location = New Point(42, 92)
        CheckBoxCopyFromParameter.Margin = New Padding(4, 3, 4, 3)
        CheckBoxCopyFromParameter.Name = "CheckBoxCopyFromParameter"
        CheckBoxCopyFromParameter.Size = New Size(143, 19)
        CheckBoxCopyFromParameter.TabIndex = 37
        CheckBoxCopyFromParameter.Text = "Copy from Parameter:"
        CheckBoxCopyFromParameter.UseVisualStyleBackColor = True
        ' 
        ' TextBox_replace
        ' 
        TextBox_replace.DropDownStyle = ComboBoxStyle.Simple
        TextBox_replace.FormattingEnabled = True
        TextBox_replace.Location = New Point(309, 59)
        TextBox_replace.Margin = New Padding(4, 3, 4, 3)
        TextBox_replace.Name = "TextBox_replace"
        TextBox_replace.Size = New Size(157, 24)
        TextBox_replace.Sorted = True
        TextBox_replace.TabIndex = 33
        TextBox_replace.Visible = False
        ' 
        ' textbox_value
        ' 
        textbox_value.DropDownStyle = ComboBoxStyle.Simple
        textbox_value.FormattingEnabled = True
        textbox_value.Location = New Point(98, 24)
        textbox_value.Margin = New Padding(4, 3, 4, 3)
        textbox_value.Name = "textbox_value"
        textbox_value.Size = New Size(130, 24)
        textbox_value.Sorted = True
        textbox_value.TabIndex = 11
        ' 
        ' ContainsLabel
        ' 
        ContainsLabel.AutoSize = True
        ContainsLabel.Location = New Point(38, 28)
        ContainsLabel.Margin = New Padding(4, 0, 4, 0)
        ContainsLabel.Name = "ContainsLabel"
        ContainsLabel.Size = New Size(57, 15)
        ContainsLabel.TabIndex = 29
        ContainsLabel.Text = "Contains:"
        ContainsLabel.Visible = False
        ' 
        ' CheckBox_FindReplace
        ' 
        CheckBox_FindReplace.AutoSize = True
        CheckBox_FindReplace.Location = New Point(42, 61)
        CheckBox_FindReplace.Margin = New Padding(4, 3, 4, 3)
        CheckBox_FindReplace.Name = "CheckBox_FindReplace"
        CheckBox_FindReplace.Size = New Size(219, 19)
        CheckBox_FindReplace.TabIndex = 31
        CheckBox_FindReplace.Text = "Find (value above) and Replace with:"
        CheckBox_FindReplace.UseVisualStyleBackColor = True
        ' 
        ' SequenceGroup
        ' 
        SequenceGroup.Controls.Add(textbox_useparamasprefix)
        SequenceGroup.Controls.Add(TextBox_digits)
        SequenceGroup.Controls.Add(CheckBox_useparamasprefix)
        SequenceGroup.Controls.Add(textbox_prefix)
        SequenceGroup.Controls.Add(textbox_startat)
        SequenceGroup.Controls.Add(Label_digits)
        SequenceGroup.Controls.Add(Label_Maintain)
        SequenceGroup.Controls.Add(CheckBox_ForceZeros)
        SequenceGroup.Controls.Add(CheckBox_Prefix)
        SequenceGroup.Controls.Add(Label_StartAt)
        SequenceGroup.Location = New Point(18, 153)
        SequenceGroup.Margin = New Padding(4, 3, 4, 3)
        SequenceGroup.Name = "SequenceGroup"
        SequenceGroup.Padding = New Padding(4, 3, 4, 3)
        SequenceGroup.Size = New Size(502, 112)
        SequenceGroup.TabIndex = 6
        SequenceGroup.TabStop = False
        SequenceGroup.Text = "Sequence"
        SequenceGroup.Visible = False
        ' 
        ' textbox_useparamasprefix
        ' 
        textbox_useparamasprefix.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        textbox_useparamasprefix.AutoCompleteSource = AutoCompleteSource.ListItems
        textbox_useparamasprefix.FormattingEnabled = True
        textbox_useparamasprefix.Location = New Point(251, 76)
        textbox_useparamasprefix.Margin = New Padding(4, 3, 4, 3)
        textbox_useparamasprefix.Name = "textbox_useparamasprefix"
        textbox_useparamasprefix.Size = New Size(184, 23)
        textbox_useparamasprefix.Sorted = True
        textbox_useparamasprefix.TabIndex = 35
        textbox_useparamasprefix.Visible = False
        ' 
        ' TextBox_digits
        ' 
        TextBox_digits.DropDownStyle = ComboBoxStyle.Simple
        TextBox_digits.FormattingEnabled = True
        TextBox_digits.Location = New Point(388, 18)
        TextBox_digits.Margin = New Padding(4, 3, 4, 3)
        TextBox_digits.Name = "TextBox_digits"
        TextBox_digits.Size = New Size(24, 24)
        TextBox_digits.Sorted = True
        TextBox_digits.TabIndex = 36
        TextBox_digits.Text = "2"
        TextBox_digits.Visible = False
        ' 
        ' CheckBox_useparamasprefix
        ' 
        CheckBox_useparamasprefix.AutoSize = True
        CheckBox_useparamasprefix.Location = New Point(15, 80)
        CheckBox_useparamasprefix.Margin = New Padding(4, 3, 4, 3)
        CheckBox_useparamasprefix.Name = "CheckBox_useparamasprefix"
        CheckBox_useparamasprefix.Size = New Size(195, 19)
        CheckBox_useparamasprefix.TabIndex = 16
        CheckBox_useparamasprefix.Text = "Include Parameter before Prefix:"
        CheckBox_useparamasprefix.UseVisualStyleBackColor = True
        ' 
        ' textbox_prefix
        ' 
        textbox_prefix.DropDownStyle = ComboBoxStyle.Simple
        textbox_prefix.FormattingEnabled = True
        textbox_prefix.Location = New Point(93, 48)
        textbox_prefix.Margin = New Padding(4, 3, 4, 3)
        textbox_prefix.Name = "textbox_prefix"
        textbox_prefix.Size = New Size(53, 24)
        textbox_prefix.Sorted = True
        textbox_prefix.TabIndex = 34
        textbox_prefix.Visible = False
        ' 
        ' textbox_startat
        ' 
        textbox_startat.DropDownStyle = ComboBoxStyle.Simple
        textbox_startat.FormattingEnabled = True
        textbox_startat.Location = New Point(93, 18)
        textbox_startat.Margin = New Padding(4, 3, 4, 3)
        textbox_startat.Name = "textbox_startat"
        textbox_startat.Size = New Size(53, 24)
        textbox_startat.Sorted = True
        textbox_startat.TabIndex = 33
        textbox_startat.Text = "1"
        ' 
        ' Label_digits
        ' 
        Label_digits.AutoSize = True
        Label_digits.Location = New Point(420, 22)
        Label_digits.Margin = New Padding(4, 0, 4, 0)
        Label_digits.Name = "Label_digits"
        Label_digits.Size = New Size(36, 15)
        Label_digits.TabIndex = 20
        Label_digits.Text = "digits"
        Label_digits.Visible = False
        ' 
        ' Label_Maintain
        ' 
        Label_Maintain.AutoSize = True
        Label_Maintain.Location = New Point(327, 22)
        Label_Maintain.Margin = New Padding(4, 0, 4, 0)
        Label_Maintain.Name = "Label_Maintain"
        Label_Maintain.Size = New Size(54, 15)
        Label_Maintain.TabIndex = 18
        Label_Maintain.Text = "Maintain"
        Label_Maintain.Visible = False
        ' 
        ' CheckBox_ForceZeros
        ' 
        CheckBox_ForceZeros.AutoSize = True
        CheckBox_ForceZeros.Location = New Point(174, 21)
        CheckBox_ForceZeros.Margin = New Padding(4, 3, 4, 3)
        CheckBox_ForceZeros.Name = "CheckBox_ForceZeros"
        CheckBox_ForceZeros.Size = New Size(130, 19)
        CheckBox_ForceZeros.TabIndex = 17
        CheckBox_ForceZeros.Text = "Force leading zeros:"
        CheckBox_ForceZeros.UseVisualStyleBackColor = True
        ' 
        ' CheckBox_Prefix
        ' 
        CheckBox_Prefix.AutoSize = True
        CheckBox_Prefix.Location = New Point(15, 51)
        CheckBox_Prefix.Margin = New Padding(4, 3, 4, 3)
        CheckBox_Prefix.Name = "CheckBox_Prefix"
        CheckBox_Prefix.Size = New Size(59, 19)
        CheckBox_Prefix.TabIndex = 15
        CheckBox_Prefix.Text = "Prefix:"
        CheckBox_Prefix.UseVisualStyleBackColor = True
        ' 
        ' Label_StartAt
        ' 
        Label_StartAt.AutoSize = True
        Label_StartAt.Location = New Point(12, 22)
        Label_StartAt.Margin = New Padding(4, 0, 4, 0)
        Label_StartAt.Name = "Label_StartAt"
        Label_StartAt.Size = New Size(47, 15)
        Label_StartAt.TabIndex = 14
        Label_StartAt.Text = "Start at:"
        ' 
        ' Label_truefalse2
        ' 
        Label_truefalse2.AutoSize = True
        Label_truefalse2.Location = New Point(232, 38)
        Label_truefalse2.Margin = New Padding(4, 0, 4, 0)
        Label_truefalse2.Name = "Label_truefalse2"
        Label_truefalse2.Size = New Size(188, 15)
        Label_truefalse2.TabIndex = 30
        Label_truefalse2.Text = "1 for True, 0 for False, -1 for 'None'"
        ' 
        ' Label_truefalse
        ' 
        Label_truefalse.AutoSize = True
        Label_truefalse.Location = New Point(232, 23)
        Label_truefalse.Margin = New Padding(4, 0, 4, 0)
        Label_truefalse.Name = "Label_truefalse"
        Label_truefalse.Size = New Size(139, 15)
        Label_truefalse.TabIndex = 7
        Label_truefalse.Text = "Use decimal for distance,"
        ' 
        ' SelectionGroup
        ' 
        SelectionGroup.BackColor = Color.Transparent
        SelectionGroup.Controls.Add(CheckBoxExcludeCurrentModel)
        SelectionGroup.Controls.Add(CheckedListBoxLinks)
        SelectionGroup.Controls.Add(RadioButton_CurrentView)
        SelectionGroup.Controls.Add(IncludeLinkedFilesCheckBox)
        SelectionGroup.Controls.Add(RadioButton_selecteditemsonly)
        SelectionGroup.Controls.Add(RadioButton_entireproject)
        SelectionGroup.Location = New Point(7, 7)
        SelectionGroup.Margin = New Padding(4, 3, 4, 3)
        SelectionGroup.Name = "SelectionGroup"
        SelectionGroup.Padding = New Padding(4, 3, 4, 3)
        InitializeComponentPart2()
        InitializeComponentPart3()
        InitializeComponentPart4()
    End Sub

End Class
