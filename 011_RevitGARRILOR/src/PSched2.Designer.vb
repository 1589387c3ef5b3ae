Partial Class PSched2
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PSched2))
        Me.FormSkin1 = New Skinner.FormSkin()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.CheckBoxCreateIfReplacementDoesntExist = New System.Windows.Forms.CheckBox()
        Me.DeleteFromFamButton = New System.Windows.Forms.Button()
        Me.ProgressCancelButton = New System.Windows.Forms.Button()
        Me.DeleteTemplateButton = New System.Windows.Forms.Button()
        Me.RenameButton = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.DontSetFormulasCheckBox = New System.Windows.Forms.CheckBox()
        Me.ProjectOptionsLabel = New System.Windows.Forms.Label()
        Me.CreateBackupButton = New System.Windows.Forms.Button()
        Me.SelectedParamsDataGrid = New System.Windows.Forms.DataGridView()
        Me.ParamName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ParamInstanceType = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.ParamGroupUnder = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.ParamDataType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ParamSource = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ParamSPGroupName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ParamGUID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ParamVisible = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.ParamParamToReplace = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.ParamMapToElecConnector = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Data = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Formula = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ToolTipColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.UserModifiableColumn = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.AddToSelectedElementsButton = New System.Windows.Forms.Button()
        Me.TemplateBrowseButton = New System.Windows.Forms.Button()
        Me.NoFoundParametersLabel = New System.Windows.Forms.Label()
        Me.CurrentTemplateFileBox = New System.Windows.Forms.ComboBox()
        Me.ProjectGroupBox = New System.Windows.Forms.GroupBox()
        Me.ExtractValuesCheckBox = New System.Windows.Forms.CheckBox()
        Me.ExtractFormulasCheckBox = New System.Windows.Forms.CheckBox()
        Me.SetSelectedFamiliesButton = New System.Windows.Forms.Button()
        Me.SelectedFamiliesListBox = New System.Windows.Forms.ListBox()
        Me.SetScheduledElementsButton = New System.Windows.Forms.Button()
        Me.SelectedElemsRadioButton = New System.Windows.Forms.RadioButton()
        Me.ListBoxSchedules = New System.Windows.Forms.ListBox()
        Me.ProjectParamsRadioButton = New System.Windows.Forms.RadioButton()
        Me.ScheduledParamsRadioButton = New System.Windows.Forms.RadioButton()
        Me.ProcessFolderOfFamiliesButton = New System.Windows.Forms.Button()
        Me.WaitLabel = New System.Windows.Forms.Label()
        Me.ScheduleTypeListBox = New System.Windows.Forms.ListBox()
        Me.IndividualCategorySelectionCheckBox = New System.Windows.Forms.CheckBox()
        Me.DeleteFromSourceButton = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.SaveTemplateButton = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.SPBrowseButton = New System.Windows.Forms.Button()
        Me.SPFilePathBox = New System.Windows.Forms.ComboBox()
        Me.SPFileRadioButton = New System.Windows.Forms.RadioButton()
        Me.CurrentDocumentRadioButton = New System.Windows.Forms.RadioButton()
        Me.ScheduleTemplatesRadioButton = New System.Windows.Forms.RadioButton()
        Me.SPListSearchBox = New System.Windows.Forms.TextBox()
        Me.SPListDataGrid = New System.Windows.Forms.DataGridView()
        Me.SPListName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SPListDataType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SPListGUID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SPListValue = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SPListFormula = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ScheduleTypeLabel = New System.Windows.Forms.Label()
        Me.ApplySelectedParametersButton = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ExportToFileButton = New System.Windows.Forms.Button()
        Me.NewParamButton = New System.Windows.Forms.Button()
        Me.RemoveFromListButton = New System.Windows.Forms.Button()
        Me.ClearSelectedSPListBox = New System.Windows.Forms.Button()
        Me.AddToListButton = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.SelectedParamsShowDetailsCheckBox = New System.Windows.Forms.CheckBox()
        Me.ShowDetailsSPListCheckBox = New System.Windows.Forms.CheckBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.NoMissingLabel = New System.Windows.Forms.Label()
        Me.FoundMissingLabel = New System.Windows.Forms.Label()
        Me.RemoveParamFromMissingListButton = New System.Windows.Forms.Button()
        Me.FixMissingParametersButton = New System.Windows.Forms.Button()
        Me.ProjectReviewParamenterDataGridView = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewComboBoxColumn1 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Family = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewComboBoxColumn2 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewComboBoxColumn3 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.MissingGrid_ParamToReplace = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.DataGridViewComboBoxColumn5 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ProjectReviewScheduledParametersListBox = New System.Windows.Forms.ListBox()
        Me.ProjectReviewFamiliesListBox = New System.Windows.Forms.ListBox()
        Me.ProjectReviewSchedulesListbox = New System.Windows.Forms.ListBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.WatchVideoButton = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.LanguageOptionsButton = New System.Windows.Forms.Button()
        Me.ViewUserGuideButton = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.SelectedParamsDataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ProjectGroupBox.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.SPListDataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        CType(Me.ProjectReviewParamenterDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.FormSkin1.Size = New System.Drawing.Size(1418, 678)
        Me.FormSkin1.TabIndex = 0
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(53, 43)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(1353, 626)
        Me.TabControl1.TabIndex = 1
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.Color.White
        Me.TabPage1.Controls.Add(Me.CheckBoxCreateIfReplacementDoesntExist)
        Me.TabPage1.Controls.Add(Me.DeleteFromFamButton)
        Me.TabPage1.Controls.Add(Me.ProgressCancelButton)
        Me.TabPage1.Controls.Add(Me.DeleteTemplateButton)
        Me.TabPage1.Controls.Add(Me.RenameButton)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.DontSetFormulasCheckBox)
        Me.TabPage1.Controls.Add(Me.ProjectOptionsLabel)
        Me.TabPage1.Controls.Add(Me.CreateBackupButton)
        Me.TabPage1.Controls.Add(Me.SelectedParamsDataGrid)
        Me.TabPage1.Controls.Add(Me.AddToSelectedElementsButton)
        Me.TabPage1.Controls.Add(Me.TemplateBrowseButton)
        Me.TabPage1.Controls.Add(Me.NoFoundParametersLabel)
        Me.TabPage1.Controls.Add(Me.CurrentTemplateFileBox)
        Me.TabPage1.Controls.Add(Me.ProjectGroupBox)
        Me.TabPage1.Controls.Add(Me.ProcessFolderOfFamiliesButton)
        Me.TabPage1.Controls.Add(Me.WaitLabel)
        Me.TabPage1.Controls.Add(Me.ScheduleTypeListBox)
        Me.TabPage1.Controls.Add(Me.IndividualCategorySelectionCheckBox)
        Me.TabPage1.Controls.Add(Me.DeleteFromSourceButton)
        Me.TabPage1.Controls.Add(Me.Label6)
        Me.TabPage1.Controls.Add(Me.SaveTemplateButton)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Controls.Add(Me.SPListSearchBox)
        Me.TabPage1.Controls.Add(Me.SPListDataGrid)
        Me.TabPage1.Controls.Add(Me.ScheduleTypeLabel)
        Me.TabPage1.Controls.Add(Me.ApplySelectedParametersButton)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.ExportToFileButton)
        Me.TabPage1.Controls.Add(Me.NewParamButton)
        Me.TabPage1.Controls.Add(Me.RemoveFromListButton)
        Me.TabPage1.Controls.Add(Me.ClearSelectedSPListBox)
        Me.TabPage1.Controls.Add(Me.AddToListButton)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.SelectedParamsShowDetailsCheckBox)
        Me.TabPage1.Controls.Add(Me.ShowDetailsSPListCheckBox)
        Me.TabPage1.Controls.Add(Me.Label12)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(1345, 600)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Shared Parameter Sources"
        '
        'CheckBoxCreateIfReplacementDoesntExist
        '
        Me.CheckBoxCreateIfReplacementDoesntExist.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxCreateIfReplacementDoesntExist.AutoSize = True
        Me.CheckBoxCreateIfReplacementDoesntExist.Checked = True
        Me.CheckBoxCreateIfReplacementDoesntExist.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxCreateIfReplacementDoesntExist.Location = New System.Drawing.Point(967, 569)
        Me.CheckBoxCreateIfReplacementDoesntExist.Name = "CheckBoxCreateIfReplacementDoesntExist"
        Me.CheckBoxCreateIfReplacementDoesntExist.Size = New System.Drawing.Size(251, 17)
        Me.CheckBoxCreateIfReplacementDoesntExist.TabIndex = 52
        Me.CheckBoxCreateIfReplacementDoesntExist.Text = "Create even if ""Param to Replace"" doesn't exist"
        Me.CheckBoxCreateIfReplacementDoesntExist.UseVisualStyleBackColor = True
        Me.CheckBoxCreateIfReplacementDoesntExist.Visible = False
        '
        'DeleteFromFamButton
        '
        Me.DeleteFromFamButton.Location = New System.Drawing.Point(652, 380)
        Me.DeleteFromFamButton.Name = "DeleteFromFamButton"
        Me.DeleteFromFamButton.Size = New System.Drawing.Size(74, 42)
        Me.DeleteFromFamButton.TabIndex = 50
        Me.DeleteFromFamButton.Text = "Mark as Delete->"
        Me.ToolTip1.SetToolTip(Me.DeleteFromFamButton, "Add to list with the replace field set to *Delete This Parameter* which will remov" & _
        "e this paraemters from all families it is applied to.  You can manually set the " & _
        "replace field to this value as well.")
        Me.DeleteFromFamButton.UseVisualStyleBackColor = True
        '
        'ProgressCancelButton
        '
        Me.ProgressCancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressCancelButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProgressCancelButton.Location = New System.Drawing.Point(1278, 576)
        Me.ProgressCancelButton.Name = "ProgressCancelButton"
        Me.ProgressCancelButton.Size = New System.Drawing.Size(52, 21)
        Me.ProgressCancelButton.TabIndex = 39
        Me.ProgressCancelButton.Text = "Cancel"
        Me.ProgressCancelButton.UseVisualStyleBackColor = True
        Me.ProgressCancelButton.Visible = False
        '
        'DeleteTemplateButton
        '
        Me.DeleteTemplateButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DeleteTemplateButton.Location = New System.Drawing.Point(17, 489)
        Me.DeleteTemplateButton.Name = "DeleteTemplateButton"
        Me.DeleteTemplateButton.Size = New System.Drawing.Size(135, 23)
        Me.DeleteTemplateButton.TabIndex = 49
        Me.DeleteTemplateButton.Text = "Delete Template"
        Me.DeleteTemplateButton.UseVisualStyleBackColor = True
        '
        'RenameButton
        '
        Me.RenameButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.RenameButton.Location = New System.Drawing.Point(17, 518)
        Me.RenameButton.Name = "RenameButton"
        Me.RenameButton.Size = New System.Drawing.Size(135, 23)
        Me.RenameButton.TabIndex = 43
        Me.RenameButton.Text = "Rename Template"
        Me.RenameButton.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(5, 584)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(150, 13)
        Me.Label4.TabIndex = 32
        Me.Label4.Text = "© 2010-2016 Jordan Sample"
        '
        'DontSetFormulasCheckBox
        '
        Me.DontSetFormulasCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DontSetFormulasCheckBox.AutoSize = True
        Me.DontSetFormulasCheckBox.Location = New System.Drawing.Point(967, 550)
        Me.DontSetFormulasCheckBox.Name = "DontSetFormulasCheckBox"
        Me.DontSetFormulasCheckBox.Size = New System.Drawing.Size(273, 17)
        Me.DontSetFormulasCheckBox.TabIndex = 41
        Me.DontSetFormulasCheckBox.Text = "Add Parameters Only (Don't overwrite Data/Formula)"
        Me.DontSetFormulasCheckBox.UseVisualStyleBackColor = True
        Me.DontSetFormulasCheckBox.Visible = False
        '
        'ProjectOptionsLabel
        '
        Me.ProjectOptionsLabel.AutoSize = True
        Me.ProjectOptionsLabel.Location = New System.Drawing.Point(36, 201)
        Me.ProjectOptionsLabel.Name = "ProjectOptionsLabel"
        Me.ProjectOptionsLabel.Size = New System.Drawing.Size(143, 78)
        Me.ProjectOptionsLabel.TabIndex = 42
        Me.ProjectOptionsLabel.Text = "Note: Additional options " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "available in projects such as " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "extracting parameters from " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "elements/schedules and " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "transferring parameters " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "to/between elements."
        Me.ProjectOptionsLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ProjectOptionsLabel.Visible = False
        '
        'CreateBackupButton
        '
        Me.CreateBackupButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CreateBackupButton.Location = New System.Drawing.Point(532, 570)
        Me.CreateBackupButton.Name = "CreateBackupButton"
        Me.CreateBackupButton.Size = New System.Drawing.Size(99, 23)
        Me.CreateBackupButton.TabIndex = 35
        Me.CreateBackupButton.Text = "Create Backup"
        Me.CreateBackupButton.UseVisualStyleBackColor = True
        '
        'SelectedParamsDataGrid
        '
        Me.SelectedParamsDataGrid.AllowUserToAddRows = False
        Me.SelectedParamsDataGrid.AllowUserToDeleteRows = False
        Me.SelectedParamsDataGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SelectedParamsDataGrid.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.SelectedParamsDataGrid.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.SelectedParamsDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.SelectedParamsDataGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ParamName, Me.ParamInstanceType, Me.ParamGroupUnder, Me.ParamDataType, Me.ParamSource, Me.ParamSPGroupName, Me.ParamGUID, Me.ParamVisible, Me.ParamParamToReplace, Me.ParamMapToElecConnector, Me.Data, Me.Formula, Me.ToolTipColumn, Me.UserModifiableColumn})
        Me.SelectedParamsDataGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.SelectedParamsDataGrid.Location = New System.Drawing.Point(746, 23)
        Me.SelectedParamsDataGrid.Name = "SelectedParamsDataGrid"
        Me.SelectedParamsDataGrid.Size = New System.Drawing.Size(586, 491)
        Me.SelectedParamsDataGrid.TabIndex = 3
        '
        'ParamName
        '
        Me.ParamName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.ParamName.HeaderText = "Name"
        Me.ParamName.Name = "ParamName"
        Me.ParamName.ReadOnly = True
        Me.ParamName.Width = 60
        '
        'ParamInstanceType
        '
        Me.ParamInstanceType.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.ParamInstanceType.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.ComboBox
        Me.ParamInstanceType.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ParamInstanceType.HeaderText = "Instance/Type"
        Me.ParamInstanceType.Items.AddRange(New Object() {"Instance", "Type"})
        Me.ParamInstanceType.Name = "ParamInstanceType"
        Me.ParamInstanceType.Width = 83
        '
        'ParamGroupUnder
        '
        Me.ParamGroupUnder.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.ParamGroupUnder.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.ComboBox
        Me.ParamGroupUnder.DropDownWidth = 200
        Me.ParamGroupUnder.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ParamGroupUnder.HeaderText = "Group Under"
        Me.ParamGroupUnder.Items.AddRange(New Object() {"ADSK_MODEL_PROPERTIES", "ANALYSIS_RESULTS", "ANALYTICAL_ALIGNMENT", "ANALYTICAL_MODEL", "CONSTRAINTS", "CONSTRUCTION", "DATA", "DIMENSIONS", "DIVISION_GEOMETRY", "ELECTRICAL", "ELECTRICAL_CIRCUITING", "ELECTRICAL_ENGINEERING", "ELECTRICAL_LIGHTING", "ELECTRICAL_LOADS", "ENERGY_ANALYSIS", "FIRE_PROTECTION", "FORCES", "GENERAL", "GRAPHICS", "GREEN_BUILDING", "IDENTITY_DATA", "IFC", "LIGHT_PHOTOMETRICS", "MATERIALS", "MECHANICAL", "MECHANICAL_AIRFLOW", "MECHANICAL_LOADS", "MOMENTS", "OTHER", "OVERALL_LEGEND", "PHASING", "PLUMBING", "PRIMARY_END", "REBAR_ARRAY", "REBAR_SYSTEM_LAYERS", "RELEASES_MEMBER_FORCES", "SECONDARY_END", "SEGMENTS_FITTINGS", "SET", "SLAB_SHAPE_EDIT", "STRUCTURAL", "STRUCTURAL_ANALYSIS", "TEXT", "TITLE", "VISIBILITY"})
        Me.ParamGroupUnder.Name = "ParamGroupUnder"
        Me.ParamGroupUnder.Sorted = True
        Me.ParamGroupUnder.Width = 67
        '
        'ParamDataType
        '
        Me.ParamDataType.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.ParamDataType.HeaderText = "Data Type"
        Me.ParamDataType.Name = "ParamDataType"
        Me.ParamDataType.ReadOnly = True
        Me.ParamDataType.Visible = False
        '
        'ParamSource
        '
        Me.ParamSource.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.ParamSource.HeaderText = "Source"
        Me.ParamSource.Name = "ParamSource"
        Me.ParamSource.ReadOnly = True
        Me.ParamSource.Visible = False
        '
        'ParamSPGroupName
        '
        Me.ParamSPGroupName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.ParamSPGroupName.HeaderText = "SP Group Name"
        Me.ParamSPGroupName.Name = "ParamSPGroupName"
        Me.ParamSPGroupName.Visible = False
        '
        'ParamGUID
        '
        Me.ParamGUID.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.ParamGUID.HeaderText = "GUID"
        Me.ParamGUID.Name = "ParamGUID"
        Me.ParamGUID.ReadOnly = True
        Me.ParamGUID.Visible = False
        '
        'ParamVisible
        '
        Me.ParamVisible.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.ParamVisible.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.ComboBox
        Me.ParamVisible.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ParamVisible.HeaderText = "Visible"
        Me.ParamVisible.Items.AddRange(New Object() {"1", "0"})
        Me.ParamVisible.Name = "ParamVisible"
        Me.ParamVisible.Visible = False
        '
        'ParamParamToReplace
        '
        Me.ParamParamToReplace.AutoComplete = False
        Me.ParamParamToReplace.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.ParamParamToReplace.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.ComboBox
        Me.ParamParamToReplace.DropDownWidth = 100
        Me.ParamParamToReplace.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ParamParamToReplace.HeaderText = "Param to Replace"
        Me.ParamParamToReplace.MaxDropDownItems = 20
        Me.ParamParamToReplace.Name = "ParamParamToReplace"
        Me.ParamParamToReplace.Sorted = True
        Me.ParamParamToReplace.Width = 88
        '
        'ParamMapToElecConnector
        '
        Me.ParamMapToElecConnector.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.ParamMapToElecConnector.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.ComboBox
        Me.ParamMapToElecConnector.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ParamMapToElecConnector.HeaderText = "Map To Elec Connector"
        Me.ParamMapToElecConnector.Items.AddRange(New Object() {"0", "1"})
        Me.ParamMapToElecConnector.Name = "ParamMapToElecConnector"
        Me.ParamMapToElecConnector.Visible = False
        '
        'Data
        '
        Me.Data.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.Data.HeaderText = "Value"
        Me.Data.Name = "Data"
        Me.Data.Width = 59
        '
        'Formula
        '
        Me.Formula.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Formula.DefaultCellStyle = DataGridViewCellStyle1
        Me.Formula.HeaderText = "Formula"
        Me.Formula.Name = "Formula"
        Me.Formula.Width = 69
        '
        'ToolTipColumn
        '
        Me.ToolTipColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.ToolTipColumn.HeaderText = "ToolTip"
        Me.ToolTipColumn.Name = "ToolTipColumn"
        Me.ToolTipColumn.Width = 68
        '
        'UserModifiableColumn
        '
        Me.UserModifiableColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.UserModifiableColumn.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.ComboBox
        Me.UserModifiableColumn.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.UserModifiableColumn.HeaderText = "User Modifiable"
        Me.UserModifiableColumn.Items.AddRange(New Object() {"1", "0"})
        Me.UserModifiableColumn.Name = "UserModifiableColumn"
        Me.UserModifiableColumn.Visible = False
        '
        'AddToSelectedElementsButton
        '
        Me.AddToSelectedElementsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.AddToSelectedElementsButton.Location = New System.Drawing.Point(943, 547)
        Me.AddToSelectedElementsButton.Name = "AddToSelectedElementsButton"
        Me.AddToSelectedElementsButton.Size = New System.Drawing.Size(182, 23)
        Me.AddToSelectedElementsButton.TabIndex = 40
        Me.AddToSelectedElementsButton.Text = "Apply to Selected Elements"
        Me.AddToSelectedElementsButton.UseVisualStyleBackColor = True
        Me.AddToSelectedElementsButton.Visible = False
        '
        'TemplateBrowseButton
        '
        Me.TemplateBrowseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TemplateBrowseButton.Location = New System.Drawing.Point(599, 544)
        Me.TemplateBrowseButton.Name = "TemplateBrowseButton"
        Me.TemplateBrowseButton.Size = New System.Drawing.Size(32, 23)
        Me.TemplateBrowseButton.TabIndex = 22
        Me.TemplateBrowseButton.Text = "..."
        Me.TemplateBrowseButton.UseVisualStyleBackColor = True
        '
        'NoFoundParametersLabel
        '
        Me.NoFoundParametersLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.NoFoundParametersLabel.AutoSize = True
        Me.NoFoundParametersLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NoFoundParametersLabel.ForeColor = System.Drawing.Color.Red
        Me.NoFoundParametersLabel.Location = New System.Drawing.Point(229, 520)
        Me.NoFoundParametersLabel.Name = "NoFoundParametersLabel"
        Me.NoFoundParametersLabel.Size = New System.Drawing.Size(202, 13)
        Me.NoFoundParametersLabel.TabIndex = 20
        Me.NoFoundParametersLabel.Text = "No valid shared parameters found."
        Me.NoFoundParametersLabel.Visible = False
        '
        'CurrentTemplateFileBox
        '
        Me.CurrentTemplateFileBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CurrentTemplateFileBox.DropDownWidth = 600
        Me.CurrentTemplateFileBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CurrentTemplateFileBox.FormattingEnabled = True
        Me.CurrentTemplateFileBox.Location = New System.Drawing.Point(281, 546)
        Me.CurrentTemplateFileBox.Name = "CurrentTemplateFileBox"
        Me.CurrentTemplateFileBox.Size = New System.Drawing.Size(313, 21)
        Me.CurrentTemplateFileBox.TabIndex = 21
        '
        'ProjectGroupBox
        '
        Me.ProjectGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ProjectGroupBox.Controls.Add(Me.ExtractValuesCheckBox)
        Me.ProjectGroupBox.Controls.Add(Me.ExtractFormulasCheckBox)
        Me.ProjectGroupBox.Controls.Add(Me.SetSelectedFamiliesButton)
        Me.ProjectGroupBox.Controls.Add(Me.SelectedFamiliesListBox)
        Me.ProjectGroupBox.Controls.Add(Me.SetScheduledElementsButton)
        Me.ProjectGroupBox.Controls.Add(Me.SelectedElemsRadioButton)
        Me.ProjectGroupBox.Controls.Add(Me.ListBoxSchedules)
        Me.ProjectGroupBox.Controls.Add(Me.ProjectParamsRadioButton)
        Me.ProjectGroupBox.Controls.Add(Me.ScheduledParamsRadioButton)
        Me.ProjectGroupBox.Location = New System.Drawing.Point(19, 106)
        Me.ProjectGroupBox.Name = "ProjectGroupBox"
        Me.ProjectGroupBox.Size = New System.Drawing.Size(208, 408)
        Me.ProjectGroupBox.TabIndex = 19
        Me.ProjectGroupBox.TabStop = False
        Me.ProjectGroupBox.Visible = False
        '
        'ExtractValuesCheckBox
        '
        Me.ExtractValuesCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ExtractValuesCheckBox.AutoSize = True
        Me.ExtractValuesCheckBox.Location = New System.Drawing.Point(22, 328)
        Me.ExtractValuesCheckBox.Name = "ExtractValuesCheckBox"
        Me.ExtractValuesCheckBox.Size = New System.Drawing.Size(94, 17)
        Me.ExtractValuesCheckBox.TabIndex = 23
        Me.ExtractValuesCheckBox.Text = "Extract Values"
        Me.ExtractValuesCheckBox.UseVisualStyleBackColor = True
        Me.ExtractValuesCheckBox.Visible = False
        '
        'ExtractFormulasCheckBox
        '
        Me.ExtractFormulasCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ExtractFormulasCheckBox.AutoSize = True
        Me.ExtractFormulasCheckBox.Location = New System.Drawing.Point(22, 309)
        Me.ExtractFormulasCheckBox.Name = "ExtractFormulasCheckBox"
        Me.ExtractFormulasCheckBox.Size = New System.Drawing.Size(104, 17)
        Me.ExtractFormulasCheckBox.TabIndex = 21
        Me.ExtractFormulasCheckBox.Text = "Extract Formulas"
        Me.ExtractFormulasCheckBox.UseVisualStyleBackColor = True
        Me.ExtractFormulasCheckBox.Visible = False
        '
        'SetSelectedFamiliesButton
        '
        Me.SetSelectedFamiliesButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.SetSelectedFamiliesButton.Location = New System.Drawing.Point(13, 351)
        Me.SetSelectedFamiliesButton.Name = "SetSelectedFamiliesButton"
        Me.SetSelectedFamiliesButton.Size = New System.Drawing.Size(130, 52)
        Me.SetSelectedFamiliesButton.TabIndex = 22
        Me.SetSelectedFamiliesButton.Text = "Set highlighted as current element selection"
        Me.SetSelectedFamiliesButton.UseVisualStyleBackColor = True
        '
        'SelectedFamiliesListBox
        '
        Me.SelectedFamiliesListBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.SelectedFamiliesListBox.FormattingEnabled = True
        Me.SelectedFamiliesListBox.HorizontalScrollbar = True
        Me.SelectedFamiliesListBox.Location = New System.Drawing.Point(13, 91)
        Me.SelectedFamiliesListBox.Name = "SelectedFamiliesListBox"
        Me.SelectedFamiliesListBox.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.SelectedFamiliesListBox.Size = New System.Drawing.Size(195, 212)
        Me.SelectedFamiliesListBox.Sorted = True
        Me.SelectedFamiliesListBox.TabIndex = 21
        Me.SelectedFamiliesListBox.Visible = False
        '
        'SetScheduledElementsButton
        '
        Me.SetScheduledElementsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.SetScheduledElementsButton.Enabled = False
        Me.SetScheduledElementsButton.Location = New System.Drawing.Point(13, 350)
        Me.SetScheduledElementsButton.Name = "SetScheduledElementsButton"
        Me.SetScheduledElementsButton.Size = New System.Drawing.Size(130, 52)
        Me.SetScheduledElementsButton.TabIndex = 20
        Me.SetScheduledElementsButton.Text = "Set scheduled elements as current element selection"
        Me.SetScheduledElementsButton.UseVisualStyleBackColor = True
        '
        'SelectedElemsRadioButton
        '
        Me.SelectedElemsRadioButton.AutoSize = True
        Me.SelectedElemsRadioButton.Location = New System.Drawing.Point(6, 42)
        Me.SelectedElemsRadioButton.Name = "SelectedElemsRadioButton"
        Me.SelectedElemsRadioButton.Size = New System.Drawing.Size(113, 17)
        Me.SelectedElemsRadioButton.TabIndex = 20
        Me.SelectedElemsRadioButton.Text = "Selected Elements"
        Me.SelectedElemsRadioButton.UseVisualStyleBackColor = True
        '
        'ListBoxSchedules
        '
        Me.ListBoxSchedules.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ListBoxSchedules.Enabled = False
        Me.ListBoxSchedules.FormattingEnabled = True
        Me.ListBoxSchedules.HorizontalScrollbar = True
        Me.ListBoxSchedules.Location = New System.Drawing.Point(13, 91)
        Me.ListBoxSchedules.Name = "ListBoxSchedules"
        Me.ListBoxSchedules.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.ListBoxSchedules.Size = New System.Drawing.Size(195, 251)
        Me.ListBoxSchedules.Sorted = True
        Me.ListBoxSchedules.TabIndex = 19
        '
        'ProjectParamsRadioButton
        '
        Me.ProjectParamsRadioButton.AutoSize = True
        Me.ProjectParamsRadioButton.Checked = True
        Me.ProjectParamsRadioButton.Location = New System.Drawing.Point(6, 19)
        Me.ProjectParamsRadioButton.Name = "ProjectParamsRadioButton"
        Me.ProjectParamsRadioButton.Size = New System.Drawing.Size(114, 17)
        Me.ProjectParamsRadioButton.TabIndex = 17
        Me.ProjectParamsRadioButton.TabStop = True
        Me.ProjectParamsRadioButton.Text = "Project Parameters"
        Me.ProjectParamsRadioButton.UseVisualStyleBackColor = True
        '
        'ScheduledParamsRadioButton
        '
        Me.ScheduledParamsRadioButton.AutoSize = True
        Me.ScheduledParamsRadioButton.Location = New System.Drawing.Point(6, 65)
        Me.ScheduledParamsRadioButton.Name = "ScheduledParamsRadioButton"
        Me.ScheduledParamsRadioButton.Size = New System.Drawing.Size(132, 17)
        Me.ScheduledParamsRadioButton.TabIndex = 18
        Me.ScheduledParamsRadioButton.Text = "Scheduled Parameters"
        Me.ScheduledParamsRadioButton.UseVisualStyleBackColor = True
        '
        'ProcessFolderOfFamiliesButton
        '
        Me.ProcessFolderOfFamiliesButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ProcessFolderOfFamiliesButton.Location = New System.Drawing.Point(943, 520)
        Me.ProcessFolderOfFamiliesButton.Name = "ProcessFolderOfFamiliesButton"
        Me.ProcessFolderOfFamiliesButton.Size = New System.Drawing.Size(182, 23)
        Me.ProcessFolderOfFamiliesButton.TabIndex = 38
        Me.ProcessFolderOfFamiliesButton.Text = "Apply to Folder of Families"
        Me.ProcessFolderOfFamiliesButton.UseVisualStyleBackColor = True
        '
        'WaitLabel
        '
        Me.WaitLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.WaitLabel.AutoSize = True
        Me.WaitLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WaitLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.WaitLabel.Location = New System.Drawing.Point(274, 487)
        Me.WaitLabel.Name = "WaitLabel"
        Me.WaitLabel.Size = New System.Drawing.Size(320, 25)
        Me.WaitLabel.TabIndex = 16
        Me.WaitLabel.Text = "Reading template. Please wait..."
        Me.WaitLabel.Visible = False
        '
        'ScheduleTypeListBox
        '
        Me.ScheduleTypeListBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ScheduleTypeListBox.FormattingEnabled = True
        Me.ScheduleTypeListBox.HorizontalScrollbar = True
        Me.ScheduleTypeListBox.Location = New System.Drawing.Point(17, 110)
        Me.ScheduleTypeListBox.Name = "ScheduleTypeListBox"
        Me.ScheduleTypeListBox.Size = New System.Drawing.Size(210, 355)
        Me.ScheduleTypeListBox.Sorted = True
        Me.ScheduleTypeListBox.TabIndex = 13
        '
        'IndividualCategorySelectionCheckBox
        '
        Me.IndividualCategorySelectionCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.IndividualCategorySelectionCheckBox.Location = New System.Drawing.Point(1131, 551)
        Me.IndividualCategorySelectionCheckBox.Name = "IndividualCategorySelectionCheckBox"
        Me.IndividualCategorySelectionCheckBox.Size = New System.Drawing.Size(214, 17)
        Me.IndividualCategorySelectionCheckBox.TabIndex = 6
        Me.IndividualCategorySelectionCheckBox.Text = "Choose Categ. for Each Parameter"
        Me.IndividualCategorySelectionCheckBox.UseVisualStyleBackColor = True
        Me.IndividualCategorySelectionCheckBox.Visible = False
        '
        'DeleteFromSourceButton
        '
        Me.DeleteFromSourceButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DeleteFromSourceButton.Location = New System.Drawing.Point(501, 520)
        Me.DeleteFromSourceButton.Name = "DeleteFromSourceButton"
        Me.DeleteFromSourceButton.Size = New System.Drawing.Size(130, 23)
        Me.DeleteFromSourceButton.TabIndex = 15
        Me.DeleteFromSourceButton.Text = "Delete From Template"
        Me.DeleteFromSourceButton.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(1032, 7)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(234, 13)
        Me.Label6.TabIndex = 36
        Me.Label6.Text = "(Supports editing multiple selected rows at once)"
        '
        'SaveTemplateButton
        '
        Me.SaveTemplateButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.SaveTemplateButton.Location = New System.Drawing.Point(746, 520)
        Me.SaveTemplateButton.Name = "SaveTemplateButton"
        Me.SaveTemplateButton.Size = New System.Drawing.Size(191, 23)
        Me.SaveTemplateButton.TabIndex = 34
        Me.SaveTemplateButton.Text = "Save As Parameter Template"
        Me.SaveTemplateButton.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.SPBrowseButton)
        Me.GroupBox1.Controls.Add(Me.SPFilePathBox)
        Me.GroupBox1.Controls.Add(Me.SPFileRadioButton)
        Me.GroupBox1.Controls.Add(Me.CurrentDocumentRadioButton)
        Me.GroupBox1.Controls.Add(Me.ScheduleTemplatesRadioButton)
        Me.GroupBox1.Location = New System.Drawing.Point(19, 17)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(554, 62)
        Me.GroupBox1.TabIndex = 12
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Parameter Source"
        '
        'SPBrowseButton
        '
        Me.SPBrowseButton.Location = New System.Drawing.Point(508, 33)
        Me.SPBrowseButton.Name = "SPBrowseButton"
        Me.SPBrowseButton.Size = New System.Drawing.Size(32, 23)
        Me.SPBrowseButton.TabIndex = 20
        Me.SPBrowseButton.Text = "..."
        Me.SPBrowseButton.UseVisualStyleBackColor = True
        Me.SPBrowseButton.Visible = False
        '
        'SPFilePathBox
        '
        Me.SPFilePathBox.DropDownWidth = 600
        Me.SPFilePathBox.FormattingEnabled = True
        Me.SPFilePathBox.Location = New System.Drawing.Point(278, 33)
        Me.SPFilePathBox.Name = "SPFilePathBox"
        Me.SPFilePathBox.Size = New System.Drawing.Size(224, 21)
        Me.SPFilePathBox.TabIndex = 19
        Me.SPFilePathBox.Visible = False
        '
        'SPFileRadioButton
        '
        Me.SPFileRadioButton.AutoSize = True
        Me.SPFileRadioButton.Location = New System.Drawing.Point(258, 13)
        Me.SPFileRadioButton.Name = "SPFileRadioButton"
        Me.SPFileRadioButton.Size = New System.Drawing.Size(129, 17)
        Me.SPFileRadioButton.TabIndex = 2
        Me.SPFileRadioButton.Text = "Shared Parameter File"
        Me.SPFileRadioButton.UseVisualStyleBackColor = True
        '
        'CurrentDocumentRadioButton
        '
        Me.CurrentDocumentRadioButton.AutoSize = True
        Me.CurrentDocumentRadioButton.Location = New System.Drawing.Point(135, 13)
        Me.CurrentDocumentRadioButton.Name = "CurrentDocumentRadioButton"
        Me.CurrentDocumentRadioButton.Size = New System.Drawing.Size(111, 17)
        Me.CurrentDocumentRadioButton.TabIndex = 1
        Me.CurrentDocumentRadioButton.Text = "Current Document"
        Me.CurrentDocumentRadioButton.UseVisualStyleBackColor = True
        '
        'ScheduleTemplatesRadioButton
        '
        Me.ScheduleTemplatesRadioButton.AutoSize = True
        Me.ScheduleTemplatesRadioButton.Checked = True
        Me.ScheduleTemplatesRadioButton.Location = New System.Drawing.Point(13, 13)
        Me.ScheduleTemplatesRadioButton.Name = "ScheduleTemplatesRadioButton"
        Me.ScheduleTemplatesRadioButton.Size = New System.Drawing.Size(108, 17)
        Me.ScheduleTemplatesRadioButton.TabIndex = 0
        Me.ScheduleTemplatesRadioButton.TabStop = True
        Me.ScheduleTemplatesRadioButton.Text = "Saved Templates"
        Me.ScheduleTemplatesRadioButton.UseVisualStyleBackColor = True
        '
        'SPListSearchBox
        '
        Me.SPListSearchBox.Location = New System.Drawing.Point(501, 100)
        Me.SPListSearchBox.Name = "SPListSearchBox"
        Me.SPListSearchBox.Size = New System.Drawing.Size(130, 20)
        Me.SPListSearchBox.TabIndex = 7
        '
        'SPListDataGrid
        '
        Me.SPListDataGrid.AllowUserToAddRows = False
        Me.SPListDataGrid.AllowUserToDeleteRows = False
        Me.SPListDataGrid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.SPListDataGrid.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.SPListDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.SPListDataGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SPListName, Me.SPListDataType, Me.SPListGUID, Me.SPListValue, Me.SPListFormula})
        Me.SPListDataGrid.Location = New System.Drawing.Point(233, 125)
        Me.SPListDataGrid.Name = "SPListDataGrid"
        Me.SPListDataGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.SPListDataGrid.Size = New System.Drawing.Size(398, 389)
        Me.SPListDataGrid.TabIndex = 6
        '
        'SPListName
        '
        Me.SPListName.HeaderText = "Name"
        Me.SPListName.Name = "SPListName"
        Me.SPListName.ReadOnly = True
        Me.SPListName.Width = 200
        '
        'SPListDataType
        '
        Me.SPListDataType.HeaderText = "Data Type"
        Me.SPListDataType.Name = "SPListDataType"
        Me.SPListDataType.ReadOnly = True
        Me.SPListDataType.Visible = False
        '
        'SPListGUID
        '
        Me.SPListGUID.HeaderText = "GUID"
        Me.SPListGUID.Name = "SPListGUID"
        Me.SPListGUID.ReadOnly = True
        Me.SPListGUID.Visible = False
        Me.SPListGUID.Width = 230
        '
        'SPListValue
        '
        Me.SPListValue.HeaderText = "Value"
        Me.SPListValue.Name = "SPListValue"
        Me.SPListValue.ReadOnly = True
        Me.SPListValue.Visible = False
        '
        'SPListFormula
        '
        Me.SPListFormula.HeaderText = "Formula"
        Me.SPListFormula.Name = "SPListFormula"
        Me.SPListFormula.ReadOnly = True
        Me.SPListFormula.Visible = False
        '
        'ScheduleTypeLabel
        '
        Me.ScheduleTypeLabel.AutoSize = True
        Me.ScheduleTypeLabel.Location = New System.Drawing.Point(16, 94)
        Me.ScheduleTypeLabel.Name = "ScheduleTypeLabel"
        Me.ScheduleTypeLabel.Size = New System.Drawing.Size(99, 13)
        Me.ScheduleTypeLabel.TabIndex = 14
        Me.ScheduleTypeLabel.Text = "Schedule Template"
        '
        'ApplySelectedParametersButton
        '
        Me.ApplySelectedParametersButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ApplySelectedParametersButton.Location = New System.Drawing.Point(1131, 520)
        Me.ApplySelectedParametersButton.Name = "ApplySelectedParametersButton"
        Me.ApplySelectedParametersButton.Size = New System.Drawing.Size(201, 23)
        Me.ApplySelectedParametersButton.TabIndex = 0
        Me.ApplySelectedParametersButton.Text = "Apply Parameters to Family"
        Me.ApplySelectedParametersButton.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(230, 86)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(74, 13)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Parameter List"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(445, 103)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(44, 13)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Search:"
        '
        'ExportToFileButton
        '
        Me.ExportToFileButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ExportToFileButton.Location = New System.Drawing.Point(746, 547)
        Me.ExportToFileButton.Name = "ExportToFileButton"
        Me.ExportToFileButton.Size = New System.Drawing.Size(191, 23)
        Me.ExportToFileButton.TabIndex = 0
        Me.ExportToFileButton.Text = "Export to/Merge with SP File"
        Me.ToolTip1.SetToolTip(Me.ExportToFileButton, "Select an existing file to merge any missing parameters from the selected paramet" & _
        "ers into that file OR specify a new filename to create a new shared parameter fi" & _
        "le containing the selected parameters.")
        Me.ExportToFileButton.UseVisualStyleBackColor = True
        '
        'NewParamButton
        '
        Me.NewParamButton.Location = New System.Drawing.Point(652, 306)
        Me.NewParamButton.Name = "NewParamButton"
        Me.NewParamButton.Size = New System.Drawing.Size(74, 42)
        Me.NewParamButton.TabIndex = 4
        Me.NewParamButton.Text = "Create New->"
        Me.NewParamButton.UseVisualStyleBackColor = True
        '
        'RemoveFromListButton
        '
        Me.RemoveFromListButton.Location = New System.Drawing.Point(652, 249)
        Me.RemoveFromListButton.Name = "RemoveFromListButton"
        Me.RemoveFromListButton.Size = New System.Drawing.Size(74, 23)
        Me.RemoveFromListButton.TabIndex = 5
        Me.RemoveFromListButton.Text = "<<"
        Me.RemoveFromListButton.UseVisualStyleBackColor = True
        '
        'ClearSelectedSPListBox
        '
        Me.ClearSelectedSPListBox.Location = New System.Drawing.Point(681, 56)
        Me.ClearSelectedSPListBox.Name = "ClearSelectedSPListBox"
        Me.ClearSelectedSPListBox.Size = New System.Drawing.Size(59, 23)
        Me.ClearSelectedSPListBox.TabIndex = 5
        Me.ClearSelectedSPListBox.Text = "Clear->"
        Me.ClearSelectedSPListBox.UseVisualStyleBackColor = True
        '
        'AddToListButton
        '
        Me.AddToListButton.Location = New System.Drawing.Point(652, 220)
        Me.AddToListButton.Name = "AddToListButton"
        Me.AddToListButton.Size = New System.Drawing.Size(74, 23)
        Me.AddToListButton.TabIndex = 4
        Me.AddToListButton.Text = ">>"
        Me.AddToListButton.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(73, 547)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(196, 20)
        Me.Label3.TabIndex = 23
        Me.Label3.Text = "Current Templates File:"
        '
        'SelectedParamsShowDetailsCheckBox
        '
        Me.SelectedParamsShowDetailsCheckBox.AutoSize = True
        Me.SelectedParamsShowDetailsCheckBox.Location = New System.Drawing.Point(896, 6)
        Me.SelectedParamsShowDetailsCheckBox.Name = "SelectedParamsShowDetailsCheckBox"
        Me.SelectedParamsShowDetailsCheckBox.Size = New System.Drawing.Size(88, 17)
        Me.SelectedParamsShowDetailsCheckBox.TabIndex = 44
        Me.SelectedParamsShowDetailsCheckBox.Text = "Show Details"
        Me.SelectedParamsShowDetailsCheckBox.UseVisualStyleBackColor = True
        '
        'ShowDetailsSPListCheckBox
        '
        Me.ShowDetailsSPListCheckBox.AutoSize = True
        Me.ShowDetailsSPListCheckBox.Location = New System.Drawing.Point(254, 102)
        Me.ShowDetailsSPListCheckBox.Name = "ShowDetailsSPListCheckBox"
        Me.ShowDetailsSPListCheckBox.Size = New System.Drawing.Size(88, 17)
        Me.ShowDetailsSPListCheckBox.TabIndex = 47
        Me.ShowDetailsSPListCheckBox.Text = "Show Details"
        Me.ShowDetailsSPListCheckBox.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(743, 7)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(105, 13)
        Me.Label12.TabIndex = 48
        Me.Label12.Text = "Selected Parameters"
        '
        'Label7
        '
        Me.Label7.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(161, 570)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(253, 13)
        Me.Label7.TabIndex = 39
        Me.Label7.Text = "Note: .rfps is a tab-delimited text file editable in Excel"
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.Color.White
        Me.TabPage2.Controls.Add(Me.NoMissingLabel)
        Me.TabPage2.Controls.Add(Me.FoundMissingLabel)
        Me.TabPage2.Controls.Add(Me.RemoveParamFromMissingListButton)
        Me.TabPage2.Controls.Add(Me.FixMissingParametersButton)
        Me.TabPage2.Controls.Add(Me.ProjectReviewParamenterDataGridView)
        Me.TabPage2.Controls.Add(Me.ProjectReviewScheduledParametersListBox)
        Me.TabPage2.Controls.Add(Me.ProjectReviewFamiliesListBox)
        Me.TabPage2.Controls.Add(Me.ProjectReviewSchedulesListbox)
        Me.TabPage2.Controls.Add(Me.Label8)
        Me.TabPage2.Controls.Add(Me.Label9)
        Me.TabPage2.Controls.Add(Me.Label10)
        Me.TabPage2.Controls.Add(Me.Label11)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(1345, 600)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Project Schedules Review"
        '
        'NoMissingLabel
        '
        Me.NoMissingLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NoMissingLabel.AutoSize = True
        Me.NoMissingLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NoMissingLabel.ForeColor = System.Drawing.Color.Green
        Me.NoMissingLabel.Location = New System.Drawing.Point(512, 504)
        Me.NoMissingLabel.Name = "NoMissingLabel"
        Me.NoMissingLabel.Size = New System.Drawing.Size(375, 16)
        Me.NoMissingLabel.TabIndex = 32
        Me.NoMissingLabel.Text = "No parameters are missing from scheduled elements."
        Me.NoMissingLabel.Visible = False
        '
        'FoundMissingLabel
        '
        Me.FoundMissingLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FoundMissingLabel.AutoSize = True
        Me.FoundMissingLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FoundMissingLabel.ForeColor = System.Drawing.Color.Red
        Me.FoundMissingLabel.Location = New System.Drawing.Point(512, 504)
        Me.FoundMissingLabel.Name = "FoundMissingLabel"
        Me.FoundMissingLabel.Size = New System.Drawing.Size(371, 16)
        Me.FoundMissingLabel.TabIndex = 31
        Me.FoundMissingLabel.Text = "Found parameters missing from scheduled elements!"
        Me.FoundMissingLabel.Visible = False
        '
        'RemoveParamFromMissingListButton
        '
        Me.RemoveParamFromMissingListButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RemoveParamFromMissingListButton.Location = New System.Drawing.Point(813, 525)
        Me.RemoveParamFromMissingListButton.Name = "RemoveParamFromMissingListButton"
        Me.RemoveParamFromMissingListButton.Size = New System.Drawing.Size(133, 42)
        Me.RemoveParamFromMissingListButton.TabIndex = 30
        Me.RemoveParamFromMissingListButton.Text = "Remove Highlighted Parameters from List"
        Me.RemoveParamFromMissingListButton.UseVisualStyleBackColor = True
        '
        'FixMissingParametersButton
        '
        Me.FixMissingParametersButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FixMissingParametersButton.Location = New System.Drawing.Point(952, 525)
        Me.FixMissingParametersButton.Name = "FixMissingParametersButton"
        Me.FixMissingParametersButton.Size = New System.Drawing.Size(133, 42)
        Me.FixMissingParametersButton.TabIndex = 29
        Me.FixMissingParametersButton.Text = "Add Missing Parameters to Families"
        Me.FixMissingParametersButton.UseVisualStyleBackColor = True
        '
        'ProjectReviewParamenterDataGridView
        '
        Me.ProjectReviewParamenterDataGridView.AllowUserToAddRows = False
        Me.ProjectReviewParamenterDataGridView.AllowUserToDeleteRows = False
        Me.ProjectReviewParamenterDataGridView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProjectReviewParamenterDataGridView.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.ProjectReviewParamenterDataGridView.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ProjectReviewParamenterDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ProjectReviewParamenterDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewComboBoxColumn1, Me.Family, Me.DataGridViewComboBoxColumn2, Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn3, Me.DataGridViewTextBoxColumn4, Me.DataGridViewTextBoxColumn5, Me.DataGridViewComboBoxColumn3, Me.MissingGrid_ParamToReplace, Me.DataGridViewComboBoxColumn5, Me.DataGridViewTextBoxColumn6, Me.DataGridViewTextBoxColumn7})
        Me.ProjectReviewParamenterDataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.ProjectReviewParamenterDataGridView.Location = New System.Drawing.Point(510, 39)
        Me.ProjectReviewParamenterDataGridView.Name = "ProjectReviewParamenterDataGridView"
        Me.ProjectReviewParamenterDataGridView.Size = New System.Drawing.Size(576, 460)
        Me.ProjectReviewParamenterDataGridView.TabIndex = 24
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.DataGridViewTextBoxColumn1.HeaderText = "Name"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.Width = 60
        '
        'DataGridViewComboBoxColumn1
        '
        Me.DataGridViewComboBoxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.DataGridViewComboBoxColumn1.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.ComboBox
        Me.DataGridViewComboBoxColumn1.HeaderText = "Instance/Type"
        Me.DataGridViewComboBoxColumn1.Items.AddRange(New Object() {"Instance", "Type"})
        Me.DataGridViewComboBoxColumn1.Name = "DataGridViewComboBoxColumn1"
        Me.DataGridViewComboBoxColumn1.Width = 83
        '
        'Family
        '
        Me.Family.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.Family.HeaderText = "Family"
        Me.Family.Name = "Family"
        Me.Family.ReadOnly = True
        Me.Family.Width = 61
        '
        'DataGridViewComboBoxColumn2
        '
        Me.DataGridViewComboBoxColumn2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.DataGridViewComboBoxColumn2.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.ComboBox
        Me.DataGridViewComboBoxColumn2.DropDownWidth = 200
        Me.DataGridViewComboBoxColumn2.HeaderText = "Group Under"
        Me.DataGridViewComboBoxColumn2.Items.AddRange(New Object() {"ADSK_MODEL_PROPERTIES", "AELECTRICAL", "ANALYSIS_RESULTS", "ANALYTICAL_ALIGNMENT", "ANALYTICAL_MODEL", "CONSTRAINTS", "CONSTRUCTION", "DATA", "DIMENSIONS", "ELECTRICAL", "ELECTRICAL_CIRCUITING", "ELECTRICAL_ENGINEERING", "ELECTRICAL_LIGHTING", "ELECTRICAL_LOADS", "ENERGY_ANALYSIS", "FIRE_PROTECTION", "GENERAL", "GEOMETRY", "GRAPHICS", "GREEN_BUILDING", "IDENTITY_DATA", "IFC", "LIGHT_PHOTOMETRICS", "MATERIALS", "MECHANICAL", "MECHANICAL_AIRFLOW", "MECHANICAL_LOADS", "OTHER", "OVERALL_LEGEND", "PHASING", "PLUMBING", "REBAR_ARRAY", "REBAR_SYSTEM_LAYERS", "SEGMENTS_FITTINGS", "SLAB_SHAPE_EDIT", "STRUCTURAL", "STRUCTURAL_ANALYSIS", "TEXT", "TITLE", "VISIBILITY"})
        Me.DataGridViewComboBoxColumn2.Name = "DataGridViewComboBoxColumn2"
        Me.DataGridViewComboBoxColumn2.Sorted = True
        Me.DataGridViewComboBoxColumn2.Visible = False
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.DataGridViewTextBoxColumn2.HeaderText = "Data Type"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.Width = 82
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.DataGridViewTextBoxColumn3.HeaderText = "Source"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        Me.DataGridViewTextBoxColumn3.Visible = False
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.DataGridViewTextBoxColumn4.HeaderText = "SP Group Name"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.Visible = False
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.DataGridViewTextBoxColumn5.HeaderText = "GUID"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.ReadOnly = True
        Me.DataGridViewTextBoxColumn5.Visible = False
        '
        'DataGridViewComboBoxColumn3
        '
        Me.DataGridViewComboBoxColumn3.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.DataGridViewComboBoxColumn3.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.ComboBox
        Me.DataGridViewComboBoxColumn3.HeaderText = "Visible"
        Me.DataGridViewComboBoxColumn3.Items.AddRange(New Object() {"1", "0"})
        Me.DataGridViewComboBoxColumn3.Name = "DataGridViewComboBoxColumn3"
        Me.DataGridViewComboBoxColumn3.Visible = False
        '
        'MissingGrid_ParamToReplace
        '
        Me.MissingGrid_ParamToReplace.AutoComplete = False
        Me.MissingGrid_ParamToReplace.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.MissingGrid_ParamToReplace.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.ComboBox
        Me.MissingGrid_ParamToReplace.DropDownWidth = 100
        Me.MissingGrid_ParamToReplace.HeaderText = "Param to Replace"
        Me.MissingGrid_ParamToReplace.MaxDropDownItems = 20
        Me.MissingGrid_ParamToReplace.Name = "MissingGrid_ParamToReplace"
        Me.MissingGrid_ParamToReplace.Sorted = True
        Me.MissingGrid_ParamToReplace.Visible = False
        '
        'DataGridViewComboBoxColumn5
        '
        Me.DataGridViewComboBoxColumn5.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.DataGridViewComboBoxColumn5.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.ComboBox
        Me.DataGridViewComboBoxColumn5.HeaderText = "Map To Elec Connector"
        Me.DataGridViewComboBoxColumn5.Items.AddRange(New Object() {"0", "1"})
        Me.DataGridViewComboBoxColumn5.Name = "DataGridViewComboBoxColumn5"
        Me.DataGridViewComboBoxColumn5.Visible = False
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.DataGridViewTextBoxColumn6.HeaderText = "Value"
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.Visible = False
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTextBoxColumn7.DefaultCellStyle = DataGridViewCellStyle2
        Me.DataGridViewTextBoxColumn7.HeaderText = "Formula"
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.Visible = False
        '
        'ProjectReviewScheduledParametersListBox
        '
        Me.ProjectReviewScheduledParametersListBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ProjectReviewScheduledParametersListBox.Enabled = False
        Me.ProjectReviewScheduledParametersListBox.FormattingEnabled = True
        Me.ProjectReviewScheduledParametersListBox.Location = New System.Drawing.Point(167, 39)
        Me.ProjectReviewScheduledParametersListBox.Name = "ProjectReviewScheduledParametersListBox"
        Me.ProjectReviewScheduledParametersListBox.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.ProjectReviewScheduledParametersListBox.Size = New System.Drawing.Size(130, 459)
        Me.ProjectReviewScheduledParametersListBox.Sorted = True
        Me.ProjectReviewScheduledParametersListBox.TabIndex = 23
        '
        'ProjectReviewFamiliesListBox
        '
        Me.ProjectReviewFamiliesListBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ProjectReviewFamiliesListBox.FormattingEnabled = True
        Me.ProjectReviewFamiliesListBox.HorizontalScrollbar = True
        Me.ProjectReviewFamiliesListBox.Location = New System.Drawing.Point(319, 39)
        Me.ProjectReviewFamiliesListBox.Name = "ProjectReviewFamiliesListBox"
        Me.ProjectReviewFamiliesListBox.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.ProjectReviewFamiliesListBox.Size = New System.Drawing.Size(172, 459)
        Me.ProjectReviewFamiliesListBox.Sorted = True
        Me.ProjectReviewFamiliesListBox.TabIndex = 22
        '
        'ProjectReviewSchedulesListbox
        '
        Me.ProjectReviewSchedulesListbox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ProjectReviewSchedulesListbox.FormattingEnabled = True
        Me.ProjectReviewSchedulesListbox.HorizontalScrollbar = True
        Me.ProjectReviewSchedulesListbox.Location = New System.Drawing.Point(17, 39)
        Me.ProjectReviewSchedulesListbox.Name = "ProjectReviewSchedulesListbox"
        Me.ProjectReviewSchedulesListbox.Size = New System.Drawing.Size(130, 459)
        Me.ProjectReviewSchedulesListbox.Sorted = True
        Me.ProjectReviewSchedulesListbox.TabIndex = 20
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(14, 23)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(52, 13)
        Me.Label8.TabIndex = 25
        Me.Label8.Text = "Schedule"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(164, 23)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(123, 13)
        Me.Label9.TabIndex = 26
        Me.Label9.Text = "Parameters on Schedule"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(316, 23)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(107, 13)
        Me.Label10.TabIndex = 27
        Me.Label10.Text = "Families on Schedule"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(507, 23)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(285, 13)
        Me.Label11.TabIndex = 28
        Me.Label11.Text = "Shared Parameters Missing in Selected Scheduled Families"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(742, 47)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(108, 13)
        Me.Label5.TabIndex = 33
        Me.Label5.Text = "Selected Parameters:"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar1.Location = New System.Drawing.Point(803, 651)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(526, 11)
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar1.TabIndex = 38
        Me.ProgressBar1.Visible = False
        '
        'WatchVideoButton
        '
        Me.WatchVideoButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WatchVideoButton.FlatAppearance.BorderSize = 3
        Me.WatchVideoButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.WatchVideoButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WatchVideoButton.ForeColor = System.Drawing.Color.Blue
        Me.WatchVideoButton.Location = New System.Drawing.Point(1066, 5)
        Me.WatchVideoButton.Name = "WatchVideoButton"
        Me.WatchVideoButton.Size = New System.Drawing.Size(162, 27)
        Me.WatchVideoButton.TabIndex = 40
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
        Me.LanguageOptionsButton.Location = New System.Drawing.Point(1234, 5)
        Me.LanguageOptionsButton.Name = "LanguageOptionsButton"
        Me.LanguageOptionsButton.Size = New System.Drawing.Size(110, 27)
        Me.LanguageOptionsButton.TabIndex = 70
        Me.ToolTip1.SetToolTip(Me.LanguageOptionsButton, "Language Options")
        Me.LanguageOptionsButton.UseVisualStyleBackColor = True
        '
        'ViewUserGuideButton
        '
        Me.ViewUserGuideButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ViewUserGuideButton.BackColor = System.Drawing.Color.White
        Me.ViewUserGuideButton.FlatAppearance.BorderSize = 3
        Me.ViewUserGuideButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ViewUserGuideButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ViewUserGuideButton.ForeColor = System.Drawing.Color.Blue
        Me.ViewUserGuideButton.Location = New System.Drawing.Point(914, 5)
        Me.ViewUserGuideButton.Name = "ViewUserGuideButton"
        Me.ViewUserGuideButton.Size = New System.Drawing.Size(146, 27)
        Me.ViewUserGuideButton.TabIndex = 72
        Me.ViewUserGuideButton.Text = "VIEW USER GUIDE"
        Me.ViewUserGuideButton.UseVisualStyleBackColor = False
        Me.ViewUserGuideButton.Visible = False
        '
        'PSched2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1418, 678)
        Me.Controls.Add(Me.ViewUserGuideButton)
        Me.Controls.Add(Me.LanguageOptionsButton)
        Me.Controls.Add(Me.WatchVideoButton)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.FormSkin1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(1350, 678)
        Me.Name = "PSched2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Parameter Scheduler --- Shared Parameter Manager"
        Me.TransparencyKey = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(213, Byte), Integer))
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        CType(Me.SelectedParamsDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ProjectGroupBox.ResumeLayout(False)
        Me.ProjectGroupBox.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.SPListDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        CType(Me.ProjectReviewParamenterDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
