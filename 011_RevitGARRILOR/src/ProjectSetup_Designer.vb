Partial Class ProjectSetup
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.EditRoomsInExcelButton = New System.Windows.Forms.Button()
        Me.ReloadRoomsFromExcelButton = New System.Windows.Forms.Button()
        Me.CreateUnplacedRoomsButton = New System.Windows.Forms.Button()
        Me.UnplacedRoomsDataGrid = New System.Windows.Forms.DataGridView()
        Me.SheetsToCreateNumber = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SheetsToCreateName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.OnlyRoomsOfSamePhaseCheckBox = New System.Windows.Forms.CheckBox()
        Me.CopyCurrentModelRoomsRadioButton = New System.Windows.Forms.RadioButton()
        Me.SpaceProgressBar = New System.Windows.Forms.ProgressBar()
        Me.UpdateSpaceNamesButton = New System.Windows.Forms.Button()
        Me.SpacesAutoCreateRadioButton = New System.Windows.Forms.RadioButton()
        Me.CreateSpacesButton = New System.Windows.Forms.Button()
        Me.CreateSpacesIfDontExistCheckBox = New System.Windows.Forms.CheckBox()
        Me.PurgeExistingSpacesCheckBox = New System.Windows.Forms.CheckBox()
        Me.CopyLinkedSpacesRadio = New System.Windows.Forms.RadioButton()
        Me.CopyLinkedRoomsRadio = New System.Windows.Forms.RadioButton()
        Me.ProgressLabel = New System.Windows.Forms.Label()
        Me.PhasedSpacesLinkLabel = New System.Windows.Forms.LinkLabel()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.RenameScopeBoxesButton = New System.Windows.Forms.Button()
        Me.ScopeBoxDataGrid = New System.Windows.Forms.DataGridView()
        Me.ScopeBoxName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NewName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CreateNewScopeBoxButton = New System.Windows.Forms.Button()
        Me.CopyScopeBoxesButton = New System.Windows.Forms.Button()
        Me.NoneScopeBoxesButton = New System.Windows.Forms.Button()
        Me.AllScopeBoxesButton = New System.Windows.Forms.Button()
        Me.ScopeBoxesInLinkCheckedListBox = New System.Windows.Forms.CheckedListBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.BatchCopyFromLinkedButton = New System.Windows.Forms.Button()
        Me.LinkedItemsCheckedListBox = New System.Windows.Forms.CheckedListBox()
        Me.IsRoomBoundingComboBox = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.LinkedModelComboBox = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.ShowLinkedSheetsCheckBox = New System.Windows.Forms.CheckBox()
        Me.GroupBox14 = New System.Windows.Forms.GroupBox()
        Me.BuildSheetListRadioButton = New System.Windows.Forms.RadioButton()
        Me.InputSheetListRadioButton = New System.Windows.Forms.RadioButton()
        Me.ResetButton = New System.Windows.Forms.Button()
        Me.BaseTemplateLabel = New System.Windows.Forms.Label()
        Me.BrowseButton = New System.Windows.Forms.Button()
        Me.SelectedTemplateTextBox = New System.Windows.Forms.ComboBox()
        Me.LevelMapperGroupBox = New System.Windows.Forms.GroupBox()
        Me.LevelNameToComeAfterCheckBox = New System.Windows.Forms.CheckBox()
        Me.ResetLevelsButton = New System.Windows.Forms.Button()
        Me.LevelDataGrid = New System.Windows.Forms.DataGridView()
        Me.LevelName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LevelID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.LinkedSheetsGroupBox = New System.Windows.Forms.GroupBox()
        Me.AppendLinkedSheetsButton = New System.Windows.Forms.Button()
        Me.LinkedModelSheetsDataGridView = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.PlaceHoldersOnlyCheckBox = New System.Windows.Forms.CheckBox()
        Me.CreateViewsSheetsButton = New System.Windows.Forms.Button()
        Me.TitleBlockComboBox = New System.Windows.Forms.ComboBox()
        Me.TitleblockLabel = New System.Windows.Forms.Label()
        Me.EditListsButton = New System.Windows.Forms.Button()
        Me.ReloadListsButton = New System.Windows.Forms.Button()
        Me.ClearButton = New System.Windows.Forms.Button()
        Me.ManualInputSheetsRadioButton = New System.Windows.Forms.RadioButton()
        Me.SheetsToCreateDataGrid = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LinkSheetListRadioButton = New System.Windows.Forms.RadioButton()
        Me.SheetsPerProjectGroupBox = New System.Windows.Forms.GroupBox()
        Me.ReloadTemplateButton = New System.Windows.Forms.Button()
        Me.SheetsPerLevelDataGrid = New System.Windows.Forms.DataGridView()
        Me.SheetNumber1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SheetName1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.SheetsPerProjectDataGrid = New System.Windows.Forms.DataGridView()
        Me.SheesPerProjectNumber = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SheetsPerProjectName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ModifySheetsExcelTemplateButton = New System.Windows.Forms.Button()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.Panel9 = New System.Windows.Forms.Panel()
        Me.LevelNameToComeAfterCheckBox2 = New System.Windows.Forms.CheckBox()
        Me.GroupBoxLinkedViews = New System.Windows.Forms.GroupBox()
        Me.LinkedViewPlansForCreateTabDataGridView = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.GroupBoxViewsToCreate = New System.Windows.Forms.GroupBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.ManualInputViewsRadioButton = New System.Windows.Forms.RadioButton()
        Me.ClearViewsToBeCreatedButton = New System.Windows.Forms.Button()
        Me.LinkViewsListRadioButton = New System.Windows.Forms.RadioButton()
        Me.EditViewsToCreateInExcelButton = New System.Windows.Forms.Button()
        Me.ReloadViewsToCreateFromExcelButton = New System.Windows.Forms.Button()
        Me.ViewsToCreateDataGrid = New System.Windows.Forms.DataGridView()
        Me.ViewsToCreateName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ViewsToCreateLevel = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ViewsToCreateSubDiscipline = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ViewsToCreateTemplate1 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.ViewsToCreateTemplate2 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.ViewsToCreateTemplate3 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.ViewsToCreateTemplate4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ViewsToCreateViewType = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.ViewsToCreatePlaceOnSheet = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.UnitsComboBox = New System.Windows.Forms.ComboBox()
        Me.YOffsetTextBox = New System.Windows.Forms.TextBox()
        Me.XOffsetTextBox = New System.Windows.Forms.TextBox()
        Me.LockViewTemplateCheckBox = New System.Windows.Forms.CheckBox()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.YLabel = New System.Windows.Forms.Label()
        Me.XLabel = New System.Windows.Forms.Label()
        Me.PlaceViewOnSheetCheckBox = New System.Windows.Forms.CheckBox()
        Me.UseTitleOnSheetCheckBox = New System.Windows.Forms.CheckBox()
        Me.SeeLinkedViewsCheckBox = New System.Windows.Forms.CheckBox()
        Me.Splitter3 = New System.Windows.Forms.Splitter()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.GroupBox16 = New System.Windows.Forms.GroupBox()
        Me.ResetOnViewTabButton = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.BrowseOnViewTabButton = New System.Windows.Forms.Button()
        Me.SelectedTemplateOnViewTabComboBox = New System.Windows.Forms.ComboBox()
        Me.ViewsPerLevelDataGrid = New System.Windows.Forms.DataGridView()
        Me.ViewsPerLevelName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ViewsPerLevelSubDiscipline = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ViewsPerLevelTemplate1 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.ViewsPerLevelTemplate2 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.ViewsPerLevelTemplate3 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.ViewsPerLevelTemplate4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ViewsPerLevelViewType = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.VeiwsPerLevelSheet = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ViewsPerProjectDataGrid = New System.Windows.Forms.DataGridView()
        Me.ViewsPerProjectName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ViewsPerProjectSubDiscipline = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ViewsPerProjectTemplate1 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.ViewsPerProjectTemplate2 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.ViewsPerProjectTemplate3 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.ViewsPerProjectTemplate4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ViewsPerProjectViewType = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.VeiwsPerProjectSheet = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ReloadViewsTemplateFromExcelButton = New System.Windows.Forms.Button()
        Me.ModifyViewsExcelTemplateButton = New System.Windows.Forms.Button()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.DependentViewsSearchTextBox = New System.Windows.Forms.TextBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.LinkedDependentsGroupBox = New System.Windows.Forms.GroupBox()
        Me.CheckBoxUseCurrentModelForLink = New System.Windows.Forms.CheckBox()
        Me.LinkedDependentViewsForReferenceDataGridView = New System.Windows.Forms.DataGridView()
        Me.LinkedDepViewName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LinkedDepViewScopeBox = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LinkedDepViewScale = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LinkedDepViewDependency = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.RemoveDependentsButton = New System.Windows.Forms.Button()
        Me.SelectParentViewsDataGridView = New System.Windows.Forms.DataGridView()
        Me.ParentViewName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ParentViewScale = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ParentViewLevel = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ParentViewHasDependents = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ParentElemIDColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.CreateDependentsFromLinkRadioButton = New System.Windows.Forms.RadioButton()
        Me.DepLinkNamingLabel = New System.Windows.Forms.Label()
        Me.DependentNamesDataGridView = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DependentViewExtentsColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CreateDependentsFromScopeRadioButton = New System.Windows.Forms.RadioButton()
        Me.CreateDependentsFromScopeBoxButton = New System.Windows.Forms.Button()
        Me.DepScopeNamingLabel = New System.Windows.Forms.Label()
        Me.ProjectScopeBoxesCheckedListBox = New System.Windows.Forms.CheckedListBox()
        Me.SelectScopeBoxLabel = New System.Windows.Forms.Label()
        Me.SelectParentLabel = New System.Windows.Forms.Label()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.ManageViewsSearchTextBox = New System.Windows.Forms.TextBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.ViewportMiddleCenterRadioButton = New System.Windows.Forms.RadioButton()
        Me.ViewportBottomRightRadioButton = New System.Windows.Forms.RadioButton()
        Me.ViewportBottomCenterRadioButton = New System.Windows.Forms.RadioButton()
        Me.ViewportBottomLeftRadioButton = New System.Windows.Forms.RadioButton()
        Me.ViewportMiddleRightRadioButton = New System.Windows.Forms.RadioButton()
        Me.ViewportMiddleLeftRadioButton = New System.Windows.Forms.RadioButton()
        Me.ViewportTopRightRadioButton = New System.Windows.Forms.RadioButton()
        Me.ViewportTopCenterRadioButton = New System.Windows.Forms.RadioButton()
        Me.ViewportTopLeftRadioButton = New System.Windows.Forms.RadioButton()
        Me.GroupBox13 = New System.Windows.Forms.GroupBox()
        Me.CheckBoxAnnotationsOff = New System.Windows.Forms.CheckBox()
        Me.LabelNumSelectedViews = New System.Windows.Forms.Label()
        Me.ComputeSelectedButton = New System.Windows.Forms.Button()
        Me.ManageViewportLocationsCheckBox = New System.Windows.Forms.CheckBox()
        Me.ManageViewsPasteXYButton = New System.Windows.Forms.Button()
        Me.LinkedViewportsDataGridView = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn18 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn19 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn20 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn21 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ViewportColumnY = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ManageViewsEditInExcelButton = New System.Windows.Forms.Button()
        Me.GroupBox17 = New System.Windows.Forms.GroupBox()
        Me.ManageViewsReplaceButton = New System.Windows.Forms.Button()
        Me.ManageViewsReplaceTextBox = New System.Windows.Forms.TextBox()
        Me.ManageViewsFindTextBox = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.ManageViewsReloadExcelButton = New System.Windows.Forms.Button()
        Me.ManageViewsApplyChangesButton = New System.Windows.Forms.Button()
        Me.GroupBox18 = New System.Windows.Forms.GroupBox()
        Me.ButtonMinAnnotationCrop = New System.Windows.Forms.Button()
        Me.ResetViewportButton = New System.Windows.Forms.Button()
        Me.ManageViewsDeleteButton = New System.Windows.Forms.Button()
        Me.ManageViewsLockTemplateButton = New System.Windows.Forms.Button()
        Me.ManageViewsApplyTemplateButton = New System.Windows.Forms.Button()
        Me.ManageViewsTagRoomsButton = New System.Windows.Forms.Button()
        Me.ManageViewsDuplicateButton = New System.Windows.Forms.Button()
        Me.ManageViewsDiscardButton = New System.Windows.Forms.Button()
        Me.ManageViewsDataGridView = New System.Windows.Forms.DataGridView()
        Me.LinkedViewportsLabel = New System.Windows.Forms.Label()
        Me.ManageviewspasteLabel = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TabPage6 = New System.Windows.Forms.TabPage()
        Me.GroupBox19 = New System.Windows.Forms.GroupBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.ComboBoxSheetParams = New System.Windows.Forms.ComboBox()
        Me.LabelNumSelectedSheets = New System.Windows.Forms.Label()
        Me.ManageSheetsSearchBox = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.RevisionToManageComboBox = New System.Windows.Forms.ComboBox()
        Me.ManageSheetsEditInExcelButton = New System.Windows.Forms.Button()
        Me.GroupBox20 = New System.Windows.Forms.GroupBox()
        Me.ManageSheetsReplaceButton = New System.Windows.Forms.Button()
        Me.ManageSheetsReplaceTextBox = New System.Windows.Forms.TextBox()
        Me.ManageSheetsFindTextBox = New System.Windows.Forms.TextBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.ManageSheetsReloadExcelButton = New System.Windows.Forms.Button()
        Me.ManageSheetsApplyChangesButton = New System.Windows.Forms.Button()
        Me.GroupBox21 = New System.Windows.Forms.GroupBox()
        Me.ButtonListSheetRevisionClouds = New System.Windows.Forms.Button()
        Me.ButtonSaveAsPrintSheetSet = New System.Windows.Forms.Button()
        Me.ManageSheetsConvertPlaceholderButton = New System.Windows.Forms.Button()
        Me.ManageSheetsDeleteButton = New System.Windows.Forms.Button()
        Me.Button15 = New System.Windows.Forms.Button()
        Me.ManageSheetsDiscardButton = New System.Windows.Forms.Button()
        Me.ManageSheetsDataGridView = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn27 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn29 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn28 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnPlaceholder = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AppearsInSheetList = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.HasRevisionsColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ShownRevisionSchedColumn = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.ColumnCustom = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TabPage7 = New System.Windows.Forms.TabPage()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.WebBrowser2 = New System.Windows.Forms.WebBrowser()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Splitter1 = New System.Windows.Forms.Splitter()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.MissingFileLabel = New System.Windows.Forms.Label()
        Me.DataGridViewInsertViewsSelected = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn15 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SavePresetButton = New System.Windows.Forms.Button()
        Me.CheckBoxShowPreviews = New System.Windows.Forms.CheckBox()
        Me.ApplySelectedParametersButton = New System.Windows.Forms.Button()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Splitter2 = New System.Windows.Forms.Splitter()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.DeletePresetButton = New System.Windows.Forms.Button()
        Me.ListBoxInsertViewsPresets = New System.Windows.Forms.ListBox()
        Me.RenameButton = New System.Windows.Forms.Button()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.ButtonSelectRVTFile = New System.Windows.Forms.Button()
        Me.TextBoxRVTFilePath = New System.Windows.Forms.TextBox()
        Me.RadioButtonRVTFile = New System.Windows.Forms.RadioButton()
        Me.RadioButtonPresets = New System.Windows.Forms.RadioButton()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.DeleteFromSourceButton = New System.Windows.Forms.Button()
        Me.RemoveFromListButton = New System.Windows.Forms.Button()
        Me.DataGridInsertViewList = New System.Windows.Forms.DataGridView()
        Me.DGV1ViewName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV1ViewType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV1RVTFilePath = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ClearSelectedSPListBox = New System.Windows.Forms.Button()
        Me.InsertViewsSearchBox = New System.Windows.Forms.TextBox()
        Me.AddToListButton = New System.Windows.Forms.Button()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.CheckBoxConvertPathAndVersion = New System.Windows.Forms.CheckBox()
        Me.PresetsFileBrowseButton = New System.Windows.Forms.Button()
        Me.CurrentPresetsFileBox = New System.Windows.Forms.ComboBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.TabPage8 = New System.Windows.Forms.TabPage()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.WorksetsAppendLinkButton = New System.Windows.Forms.Button()
        Me.WorksetsLinkDataGridView = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn23 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.WorksetsEditInExcelButton = New System.Windows.Forms.Button()
        Me.WorksetsReloadFromExcelButton = New System.Windows.Forms.Button()
        Me.WorksetsApplyChangesButton = New System.Windows.Forms.Button()
        Me.WorksetsDiscardButton = New System.Windows.Forms.Button()
        Me.WorksetsDataGridView = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn16 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn22 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.WatchVideoButton = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.LanguageOptionsButton = New System.Windows.Forms.Button()
        Me.ProgressBottomLabel = New System.Windows.Forms.Label()
        Me.ProgressBarBottom = New System.Windows.Forms.ProgressBar()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.SearchTimer1 = New System.Windows.Forms.Timer(Me.components)
        Me.ProgressCancelButton = New System.Windows.Forms.Button()
        Me.SheetsSearchTimer = New System.Windows.Forms.Timer(Me.components)
        Me.InsertViewsSearchTimer = New System.Windows.Forms.Timer(Me.components)
        Me.ViewUserGuideButton = New System.Windows.Forms.Button()
        Me.DependentSearchTimer = New System.Windows.Forms.Timer(Me.components)
        Me.MaximizeButton = New System.Windows.Forms.Button()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.ColumnElementID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ManageViewsGridSheetNum = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.ManageViewsGridScopeBox = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.ScaleColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ManageViewsGridPhase = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.ManageViewsGridPhaseFilter = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.ManageViewsGridViewportX = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ManageViewsGridViewportY = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnTitleOnSheet = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ManageViewsGridViewportType = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.ViewTitleLineLengthColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ViewTitleOffsetXColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ViewTitleOffsetYColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.UnplacedRoomsDataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.ScopeBoxDataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox14.SuspendLayout()
        Me.LevelMapperGroupBox.SuspendLayout()
        CType(Me.LevelDataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LinkedSheetsGroupBox.SuspendLayout()
        CType(Me.LinkedModelSheetsDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox8.SuspendLayout()
        CType(Me.SheetsToCreateDataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SheetsPerProjectGroupBox.SuspendLayout()
        CType(Me.SheetsPerLevelDataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SheetsPerProjectDataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        Me.Panel9.SuspendLayout()
        Me.GroupBoxLinkedViews.SuspendLayout()
        CType(Me.LinkedViewPlansForCreateTabDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBoxViewsToCreate.SuspendLayout()
        CType(Me.ViewsToCreateDataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel8.SuspendLayout()
        Me.GroupBox16.SuspendLayout()
        CType(Me.ViewsPerLevelDataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ViewsPerProjectDataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage4.SuspendLayout()
        Me.LinkedDependentsGroupBox.SuspendLayout()
        CType(Me.LinkedDependentViewsForReferenceDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox11.SuspendLayout()
        CType(Me.SelectParentViewsDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox6.SuspendLayout()
        CType(Me.DependentNamesDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage5.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        CType(Me.LinkedViewportsDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox17.SuspendLayout()
        Me.GroupBox18.SuspendLayout()
        CType(Me.ManageViewsDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage6.SuspendLayout()
        Me.GroupBox19.SuspendLayout()
        Me.GroupBox20.SuspendLayout()
        Me.GroupBox21.SuspendLayout()
        CType(Me.ManageSheetsDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage7.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.Panel4.SuspendLayout()
        CType(Me.DataGridViewInsertViewsSelected, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel3.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        CType(Me.DataGridInsertViewList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage8.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        CType(Me.WorksetsLinkDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.WorksetsDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Alignment = System.Windows.Forms.TabAlignment.Left
        Me.TabControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Controls.Add(Me.TabPage6)
        Me.TabControl1.Controls.Add(Me.TabPage7)
        Me.TabControl1.Controls.Add(Me.TabPage8)
        Me.TabControl1.DrawMode = System.Windows.Forms.TabDrawMode.OwnerDrawFixed
        Me.TabControl1.ItemSize = New System.Drawing.Size(50, 200)
        Me.TabControl1.Location = New System.Drawing.Point(12, 36)
        Me.TabControl1.Multiline = True
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(1359, 581)
        Me.TabControl1.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.Color.White
        Me.TabPage1.Controls.Add(Me.Panel1)
        Me.TabPage1.Controls.Add(Me.GroupBox4)
        Me.TabPage1.Controls.Add(Me.GroupBox3)
        Me.TabPage1.Controls.Add(Me.GroupBox2)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Controls.Add(Me.IsRoomBoundingComboBox)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.LinkedModelComboBox)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Location = New System.Drawing.Point(204, 4)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(1151, 573)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "PROJECT SETUP"
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.WebBrowser1)
        Me.Panel1.Location = New System.Drawing.Point(803, 68)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(342, 499)
        Me.Panel1.TabIndex = 65
        '
        'WebBrowser1
        '
        Me.WebBrowser1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebBrowser1.Location = New System.Drawing.Point(0, 0)
        Me.WebBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.Size = New System.Drawing.Size(340, 497)
        Me.WebBrowser1.TabIndex = 64
        '
        'GroupBox4
        '
        Me.GroupBox4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox4.Controls.Add(Me.EditRoomsInExcelButton)
        Me.GroupBox4.Controls.Add(Me.ReloadRoomsFromExcelButton)
        Me.GroupBox4.Controls.Add(Me.CreateUnplacedRoomsButton)
        Me.GroupBox4.Controls.Add(Me.UnplacedRoomsDataGrid)
        Me.GroupBox4.Location = New System.Drawing.Point(519, 62)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(279, 505)
        Me.GroupBox4.TabIndex = 8
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Unplaced Rooms to Create"
        '
        'EditRoomsInExcelButton
        '
        Me.EditRoomsInExcelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EditRoomsInExcelButton.Location = New System.Drawing.Point(156, 436)
        Me.EditRoomsInExcelButton.Name = "EditRoomsInExcelButton"
        Me.EditRoomsInExcelButton.Size = New System.Drawing.Size(109, 23)
        Me.EditRoomsInExcelButton.TabIndex = 38
        Me.EditRoomsInExcelButton.Text = "Edit in Excel"
        Me.EditRoomsInExcelButton.UseVisualStyleBackColor = True
        '
        'ReloadRoomsFromExcelButton
        '
        Me.ReloadRoomsFromExcelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ReloadRoomsFromExcelButton.Location = New System.Drawing.Point(22, 436)
        Me.ReloadRoomsFromExcelButton.Name = "ReloadRoomsFromExcelButton"
        Me.ReloadRoomsFromExcelButton.Size = New System.Drawing.Size(128, 23)
        Me.ReloadRoomsFromExcelButton.TabIndex = 39
        Me.ReloadRoomsFromExcelButton.Text = "Reload from Excel"
        Me.ReloadRoomsFromExcelButton.UseVisualStyleBackColor = True
        '
        'CreateUnplacedRoomsButton
        '
        Me.CreateUnplacedRoomsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CreateUnplacedRoomsButton.Location = New System.Drawing.Point(98, 476)
        Me.CreateUnplacedRoomsButton.Name = "CreateUnplacedRoomsButton"
        Me.CreateUnplacedRoomsButton.Size = New System.Drawing.Size(167, 23)
        Me.CreateUnplacedRoomsButton.TabIndex = 4
        Me.CreateUnplacedRoomsButton.Text = "Create Unplaced Rooms"
        Me.CreateUnplacedRoomsButton.UseVisualStyleBackColor = True
        '
        'UnplacedRoomsDataGrid
        '
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.UnplacedRoomsDataGrid.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.UnplacedRoomsDataGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UnplacedRoomsDataGrid.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.UnplacedRoomsDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.UnplacedRoomsDataGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SheetsToCreateNumber, Me.SheetsToCreateName})
        Me.UnplacedRoomsDataGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.UnplacedRoomsDataGrid.Location = New System.Drawing.Point(16, 25)
        Me.UnplacedRoomsDataGrid.Name = "UnplacedRoomsDataGrid"
        Me.UnplacedRoomsDataGrid.RowHeadersWidth = 25
        Me.UnplacedRoomsDataGrid.Size = New System.Drawing.Size(249, 405)
        Me.UnplacedRoomsDataGrid.TabIndex = 3
        '
        'SheetsToCreateNumber
        '
        Me.SheetsToCreateNumber.HeaderText = "Number"
        Me.SheetsToCreateNumber.Name = "SheetsToCreateNumber"
        Me.SheetsToCreateNumber.Width = 69
        '
        'SheetsToCreateName
        '
        Me.SheetsToCreateName.HeaderText = "Name"
        Me.SheetsToCreateName.Name = "SheetsToCreateName"
        Me.SheetsToCreateName.Width = 60
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.OnlyRoomsOfSamePhaseCheckBox)
        Me.GroupBox3.Controls.Add(Me.CopyCurrentModelRoomsRadioButton)
        Me.GroupBox3.Controls.Add(Me.SpaceProgressBar)
        Me.GroupBox3.Controls.Add(Me.UpdateSpaceNamesButton)
        Me.GroupBox3.Controls.Add(Me.SpacesAutoCreateRadioButton)
        Me.GroupBox3.Controls.Add(Me.CreateSpacesButton)
        Me.GroupBox3.Controls.Add(Me.CreateSpacesIfDontExistCheckBox)
        Me.GroupBox3.Controls.Add(Me.PurgeExistingSpacesCheckBox)
        Me.GroupBox3.Controls.Add(Me.CopyLinkedSpacesRadio)
        Me.GroupBox3.Controls.Add(Me.CopyLinkedRoomsRadio)
        Me.GroupBox3.Controls.Add(Me.ProgressLabel)
        Me.GroupBox3.Controls.Add(Me.PhasedSpacesLinkLabel)
        Me.GroupBox3.Location = New System.Drawing.Point(252, 62)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(260, 263)
        Me.GroupBox3.TabIndex = 6
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Space Creation"
        '
        'OnlyRoomsOfSamePhaseCheckBox
        '
        Me.OnlyRoomsOfSamePhaseCheckBox.AutoSize = True
        Me.OnlyRoomsOfSamePhaseCheckBox.Location = New System.Drawing.Point(16, 151)
        Me.OnlyRoomsOfSamePhaseCheckBox.Name = "OnlyRoomsOfSamePhaseCheckBox"
        Me.OnlyRoomsOfSamePhaseCheckBox.Size = New System.Drawing.Size(194, 17)
        Me.OnlyRoomsOfSamePhaseCheckBox.TabIndex = 11
        Me.OnlyRoomsOfSamePhaseCheckBox.Text = "Only rooms in phase of current view"
        Me.OnlyRoomsOfSamePhaseCheckBox.UseVisualStyleBackColor = True
        '
        'CopyCurrentModelRoomsRadioButton
        '
        Me.CopyCurrentModelRoomsRadioButton.AutoSize = True
        Me.CopyCurrentModelRoomsRadioButton.Location = New System.Drawing.Point(34, 89)
        Me.CopyCurrentModelRoomsRadioButton.Name = "CopyCurrentModelRoomsRadioButton"
        Me.CopyCurrentModelRoomsRadioButton.Size = New System.Drawing.Size(192, 17)
        Me.CopyCurrentModelRoomsRadioButton.TabIndex = 9
        Me.CopyCurrentModelRoomsRadioButton.Text = "One Space/Room in Current Model"
        Me.CopyCurrentModelRoomsRadioButton.UseVisualStyleBackColor = True
        '
        'SpaceProgressBar
        '
        Me.SpaceProgressBar.Location = New System.Drawing.Point(12, 241)
        Me.SpaceProgressBar.Name = "SpaceProgressBar"
        Me.SpaceProgressBar.Size = New System.Drawing.Size(229, 13)
        Me.SpaceProgressBar.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.SpaceProgressBar.TabIndex = 7
        Me.SpaceProgressBar.Visible = False
        '
        'UpdateSpaceNamesButton
        '
        Me.UpdateSpaceNamesButton.Location = New System.Drawing.Point(16, 199)
        Me.UpdateSpaceNamesButton.Name = "UpdateSpaceNamesButton"
        Me.UpdateSpaceNamesButton.Size = New System.Drawing.Size(225, 23)
        Me.UpdateSpaceNamesButton.TabIndex = 6
        Me.UpdateSpaceNamesButton.Text = "Space Rename from Linked Rooms"
        Me.ToolTip1.SetToolTip(Me.UpdateSpaceNamesButton, "Copy room names and numbers from the link specified in the source link model box")
        Me.UpdateSpaceNamesButton.UseVisualStyleBackColor = True
        '
        'SpacesAutoCreateRadioButton
        '
        Me.SpacesAutoCreateRadioButton.AutoSize = True
        Me.SpacesAutoCreateRadioButton.Location = New System.Drawing.Point(34, 66)
        Me.SpacesAutoCreateRadioButton.Name = "SpacesAutoCreateRadioButton"
        Me.SpacesAutoCreateRadioButton.Size = New System.Drawing.Size(144, 17)
        Me.SpacesAutoCreateRadioButton.TabIndex = 5
        Me.SpacesAutoCreateRadioButton.Text = "Auto Create for All Levels"
        Me.SpacesAutoCreateRadioButton.UseVisualStyleBackColor = True
        '
        'CreateSpacesButton
        '
        Me.CreateSpacesButton.Location = New System.Drawing.Point(16, 170)
        Me.CreateSpacesButton.Name = "CreateSpacesButton"
        Me.CreateSpacesButton.Size = New System.Drawing.Size(225, 23)
        Me.CreateSpacesButton.TabIndex = 4
        Me.CreateSpacesButton.Text = "Create Spaces"
        Me.CreateSpacesButton.UseVisualStyleBackColor = True
        '
        'CreateSpacesIfDontExistCheckBox
        '
        Me.CreateSpacesIfDontExistCheckBox.AutoSize = True
        Me.CreateSpacesIfDontExistCheckBox.Checked = True
        Me.CreateSpacesIfDontExistCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CreateSpacesIfDontExistCheckBox.Location = New System.Drawing.Point(16, 132)
        Me.CreateSpacesIfDontExistCheckBox.Name = "CreateSpacesIfDontExistCheckBox"
        Me.CreateSpacesIfDontExistCheckBox.Size = New System.Drawing.Size(182, 17)
        Me.CreateSpacesIfDontExistCheckBox.TabIndex = 3
        Me.CreateSpacesIfDontExistCheckBox.Text = "Create Spaces Only If Don't Exist"
        Me.CreateSpacesIfDontExistCheckBox.UseVisualStyleBackColor = True
        '
        'PurgeExistingSpacesCheckBox
        '
        Me.PurgeExistingSpacesCheckBox.AutoSize = True
        Me.PurgeExistingSpacesCheckBox.Checked = True
        Me.PurgeExistingSpacesCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.PurgeExistingSpacesCheckBox.Location = New System.Drawing.Point(16, 113)
        Me.PurgeExistingSpacesCheckBox.Name = "PurgeExistingSpacesCheckBox"
        Me.PurgeExistingSpacesCheckBox.Size = New System.Drawing.Size(132, 17)
        Me.PurgeExistingSpacesCheckBox.TabIndex = 2
        Me.PurgeExistingSpacesCheckBox.Text = "Purge Existing Spaces"
        Me.PurgeExistingSpacesCheckBox.UseVisualStyleBackColor = True
        '
        'CopyLinkedSpacesRadio
        '
        Me.CopyLinkedSpacesRadio.AutoSize = True
        Me.CopyLinkedSpacesRadio.Location = New System.Drawing.Point(34, 43)
        Me.CopyLinkedSpacesRadio.Name = "CopyLinkedSpacesRadio"
        Me.CopyLinkedSpacesRadio.Size = New System.Drawing.Size(150, 17)
        Me.CopyLinkedSpacesRadio.TabIndex = 1
        Me.CopyLinkedSpacesRadio.Text = "One Space/Linked Space"
        Me.CopyLinkedSpacesRadio.UseVisualStyleBackColor = True
        '
        'CopyLinkedRoomsRadio
        '
        Me.CopyLinkedRoomsRadio.AutoSize = True
        Me.CopyLinkedRoomsRadio.Checked = True
        Me.CopyLinkedRoomsRadio.Location = New System.Drawing.Point(34, 20)
        Me.CopyLinkedRoomsRadio.Name = "CopyLinkedRoomsRadio"
        Me.CopyLinkedRoomsRadio.Size = New System.Drawing.Size(147, 17)
        Me.CopyLinkedRoomsRadio.TabIndex = 0
        Me.CopyLinkedRoomsRadio.TabStop = True
        Me.CopyLinkedRoomsRadio.Text = "One Space/Linked Room"
        Me.CopyLinkedRoomsRadio.UseVisualStyleBackColor = True
        '
        'ProgressLabel
        '
        Me.ProgressLabel.AutoSize = True
        Me.ProgressLabel.Location = New System.Drawing.Point(13, 225)
        Me.ProgressLabel.Name = "ProgressLabel"
        Me.ProgressLabel.Size = New System.Drawing.Size(33, 13)
        Me.ProgressLabel.TabIndex = 8
        Me.ProgressLabel.Text = "Idle..."
        Me.ProgressLabel.Visible = False
        '
        'PhasedSpacesLinkLabel
        '
        Me.PhasedSpacesLinkLabel.AutoSize = True
        Me.PhasedSpacesLinkLabel.Location = New System.Drawing.Point(47, 241)
        Me.PhasedSpacesLinkLabel.Name = "PhasedSpacesLinkLabel"
        Me.PhasedSpacesLinkLabel.Size = New System.Drawing.Size(159, 13)
        Me.PhasedSpacesLinkLabel.TabIndex = 13
        Me.PhasedSpacesLinkLabel.TabStop = True
        Me.PhasedSpacesLinkLabel.Text = "Want to create phased spaces?"
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.RenameScopeBoxesButton)
        Me.GroupBox2.Controls.Add(Me.ScopeBoxDataGrid)
        Me.GroupBox2.Controls.Add(Me.CreateNewScopeBoxButton)
        Me.GroupBox2.Controls.Add(Me.CopyScopeBoxesButton)
        Me.GroupBox2.Controls.Add(Me.NoneScopeBoxesButton)
        Me.GroupBox2.Controls.Add(Me.AllScopeBoxesButton)
        Me.GroupBox2.Controls.Add(Me.ScopeBoxesInLinkCheckedListBox)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Location = New System.Drawing.Point(41, 331)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(471, 236)
        Me.GroupBox2.TabIndex = 5
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Scope Boxes"
        '
        'RenameScopeBoxesButton
        '
        Me.RenameScopeBoxesButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.RenameScopeBoxesButton.Location = New System.Drawing.Point(362, 168)
        Me.RenameScopeBoxesButton.Name = "RenameScopeBoxesButton"
        Me.RenameScopeBoxesButton.Size = New System.Drawing.Size(98, 23)
        Me.RenameScopeBoxesButton.TabIndex = 8
        Me.RenameScopeBoxesButton.Text = "Rename"
        Me.RenameScopeBoxesButton.UseVisualStyleBackColor = True
        '
        'ScopeBoxDataGrid
        '
        Me.ScopeBoxDataGrid.AllowUserToAddRows = False
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ScopeBoxDataGrid.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle2
        Me.ScopeBoxDataGrid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ScopeBoxDataGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.ScopeBoxDataGrid.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ScopeBoxDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ScopeBoxDataGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ScopeBoxName, Me.NewName})
        Me.ScopeBoxDataGrid.Location = New System.Drawing.Point(240, 39)
        Me.ScopeBoxDataGrid.Name = "ScopeBoxDataGrid"
        Me.ScopeBoxDataGrid.RowHeadersVisible = False
        Me.ScopeBoxDataGrid.Size = New System.Drawing.Size(220, 123)
        Me.ScopeBoxDataGrid.TabIndex = 7
        '
        'ScopeBoxName
        '
        Me.ScopeBoxName.HeaderText = "Name"
        Me.ScopeBoxName.Name = "ScopeBoxName"
        Me.ScopeBoxName.ReadOnly = True
        Me.ScopeBoxName.Width = 60
        '
        'NewName
        '
        Me.NewName.HeaderText = "New Name"
        Me.NewName.Name = "NewName"
        Me.NewName.Width = 85
        '
        'CreateNewScopeBoxButton
        '
        Me.CreateNewScopeBoxButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CreateNewScopeBoxButton.Location = New System.Drawing.Point(17, 203)
        Me.CreateNewScopeBoxButton.Name = "CreateNewScopeBoxButton"
        Me.CreateNewScopeBoxButton.Size = New System.Drawing.Size(199, 23)
        Me.CreateNewScopeBoxButton.TabIndex = 5
        Me.CreateNewScopeBoxButton.Text = "Create New: Pick Points"
        Me.CreateNewScopeBoxButton.UseVisualStyleBackColor = True
        '
        'CopyScopeBoxesButton
        '
        Me.CopyScopeBoxesButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CopyScopeBoxesButton.Location = New System.Drawing.Point(178, 167)
        Me.CopyScopeBoxesButton.Name = "CopyScopeBoxesButton"
        Me.CopyScopeBoxesButton.Size = New System.Drawing.Size(76, 23)
        Me.CopyScopeBoxesButton.TabIndex = 4
        Me.CopyScopeBoxesButton.Text = "Copy ->"
        Me.CopyScopeBoxesButton.UseVisualStyleBackColor = True
        '
        'NoneScopeBoxesButton
        '
        Me.NoneScopeBoxesButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.NoneScopeBoxesButton.Location = New System.Drawing.Point(77, 168)
        Me.NoneScopeBoxesButton.Name = "NoneScopeBoxesButton"
        Me.NoneScopeBoxesButton.Size = New System.Drawing.Size(59, 23)
        Me.NoneScopeBoxesButton.TabIndex = 3
        Me.NoneScopeBoxesButton.Text = "None"
        Me.NoneScopeBoxesButton.UseVisualStyleBackColor = True
        '
        'AllScopeBoxesButton
        '
        Me.AllScopeBoxesButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.AllScopeBoxesButton.Location = New System.Drawing.Point(16, 167)
        Me.AllScopeBoxesButton.Name = "AllScopeBoxesButton"
        Me.AllScopeBoxesButton.Size = New System.Drawing.Size(55, 23)
        Me.AllScopeBoxesButton.TabIndex = 2
        Me.AllScopeBoxesButton.Text = "All"
        Me.AllScopeBoxesButton.UseVisualStyleBackColor = True
        '
        'ScopeBoxesInLinkCheckedListBox
        '
        Me.ScopeBoxesInLinkCheckedListBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ScopeBoxesInLinkCheckedListBox.CheckOnClick = True
        Me.ScopeBoxesInLinkCheckedListBox.FormattingEnabled = True
        Me.ScopeBoxesInLinkCheckedListBox.Location = New System.Drawing.Point(16, 38)
        Me.ScopeBoxesInLinkCheckedListBox.Name = "ScopeBoxesInLinkCheckedListBox"
        Me.ScopeBoxesInLinkCheckedListBox.Size = New System.Drawing.Size(178, 124)
        Me.ScopeBoxesInLinkCheckedListBox.Sorted = True
        Me.ScopeBoxesInLinkCheckedListBox.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(306, 22)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(88, 13)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "In Current Model:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(13, 22)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(42, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "In Link:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.BatchCopyFromLinkedButton)
        Me.GroupBox1.Controls.Add(Me.LinkedItemsCheckedListBox)
        Me.GroupBox1.Location = New System.Drawing.Point(41, 62)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(194, 263)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Copy from Linked Model"
        '
        'BatchCopyFromLinkedButton
        '
        Me.BatchCopyFromLinkedButton.Location = New System.Drawing.Point(128, 188)
        Me.BatchCopyFromLinkedButton.Name = "BatchCopyFromLinkedButton"
        Me.BatchCopyFromLinkedButton.Size = New System.Drawing.Size(47, 23)
        Me.BatchCopyFromLinkedButton.TabIndex = 1
        Me.BatchCopyFromLinkedButton.Text = "Copy"
        Me.BatchCopyFromLinkedButton.UseVisualStyleBackColor = True
        '
        'LinkedItemsCheckedListBox
        '
        Me.LinkedItemsCheckedListBox.CheckOnClick = True
        Me.LinkedItemsCheckedListBox.FormattingEnabled = True
        Me.LinkedItemsCheckedListBox.Items.AddRange(New Object() {"Title Blocks In Use", "Match Lines", "True North"})
        Me.LinkedItemsCheckedListBox.Location = New System.Drawing.Point(16, 28)
        Me.LinkedItemsCheckedListBox.Name = "LinkedItemsCheckedListBox"
        Me.LinkedItemsCheckedListBox.Size = New System.Drawing.Size(159, 154)
        Me.LinkedItemsCheckedListBox.TabIndex = 0
        '
        'IsRoomBoundingComboBox
        '
        Me.IsRoomBoundingComboBox.FormattingEnabled = True
        Me.IsRoomBoundingComboBox.Items.AddRange(New Object() {"True", "False"})
        Me.IsRoomBoundingComboBox.Location = New System.Drawing.Point(312, 27)
        Me.IsRoomBoundingComboBox.Name = "IsRoomBoundingComboBox"
        Me.IsRoomBoundingComboBox.Size = New System.Drawing.Size(121, 21)
        Me.IsRoomBoundingComboBox.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(309, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(97, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Is Room Bounding:"
        '
        'LinkedModelComboBox
        '
        Me.LinkedModelComboBox.DropDownWidth = 500
        Me.LinkedModelComboBox.FormattingEnabled = True
        Me.LinkedModelComboBox.Location = New System.Drawing.Point(38, 27)
        Me.LinkedModelComboBox.Name = "LinkedModelComboBox"
        Me.LinkedModelComboBox.Size = New System.Drawing.Size(257, 21)
        Me.LinkedModelComboBox.Sorted = True
        Me.LinkedModelComboBox.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(38, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(108, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Source Linked Model"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.ShowLinkedSheetsCheckBox)
        Me.TabPage2.Controls.Add(Me.GroupBox14)
        Me.TabPage2.Controls.Add(Me.LevelMapperGroupBox)
        Me.TabPage2.Controls.Add(Me.LinkedSheetsGroupBox)
        Me.TabPage2.Controls.Add(Me.GroupBox8)
        Me.TabPage2.Controls.Add(Me.SheetsPerProjectGroupBox)
        Me.TabPage2.Location = New System.Drawing.Point(204, 4)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(1151, 573)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "CREATE SHEETS"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'ShowLinkedSheetsCheckBox
        '
        Me.ShowLinkedSheetsCheckBox.Location = New System.Drawing.Point(349, 326)
        Me.ShowLinkedSheetsCheckBox.Name = "ShowLinkedSheetsCheckBox"
        Me.ShowLinkedSheetsCheckBox.Size = New System.Drawing.Size(352, 17)
        Me.ShowLinkedSheetsCheckBox.TabIndex = 38
        Me.ShowLinkedSheetsCheckBox.Text = "Show Sheets of Linked Model (Selected in Setup Tab)"
        Me.ShowLinkedSheetsCheckBox.UseVisualStyleBackColor = True
        '
        'GroupBox14
        '
        Me.GroupBox14.Controls.Add(Me.BuildSheetListRadioButton)
        Me.GroupBox14.Controls.Add(Me.InputSheetListRadioButton)
        Me.GroupBox14.Controls.Add(Me.ResetButton)
        Me.GroupBox14.Controls.Add(Me.BaseTemplateLabel)
        Me.GroupBox14.Controls.Add(Me.BrowseButton)
        Me.GroupBox14.Controls.Add(Me.SelectedTemplateTextBox)
        Me.GroupBox14.Location = New System.Drawing.Point(21, 10)
        Me.GroupBox14.Name = "GroupBox14"
        Me.GroupBox14.Size = New System.Drawing.Size(670, 62)
        Me.GroupBox14.TabIndex = 37
        Me.GroupBox14.TabStop = False
        Me.GroupBox14.Text = "Input Method"
        '
        'BuildSheetListRadioButton
        '
        Me.BuildSheetListRadioButton.AutoSize = True
        Me.BuildSheetListRadioButton.Location = New System.Drawing.Point(26, 34)
        Me.BuildSheetListRadioButton.Name = "BuildSheetListRadioButton"
        Me.BuildSheetListRadioButton.Size = New System.Drawing.Size(176, 17)
        Me.BuildSheetListRadioButton.TabIndex = 1
        Me.BuildSheetListRadioButton.Text = "Build list using rules or templates"
        Me.BuildSheetListRadioButton.UseVisualStyleBackColor = True
        '
        'InputSheetListRadioButton
        '
        Me.InputSheetListRadioButton.AutoSize = True
        Me.InputSheetListRadioButton.Checked = True
        Me.InputSheetListRadioButton.Location = New System.Drawing.Point(26, 16)
        Me.InputSheetListRadioButton.Name = "InputSheetListRadioButton"
        Me.InputSheetListRadioButton.Size = New System.Drawing.Size(138, 17)
        Me.InputSheetListRadioButton.TabIndex = 0
        Me.InputSheetListRadioButton.TabStop = True
        Me.InputSheetListRadioButton.Text = "Let me type or import list"
        Me.InputSheetListRadioButton.UseVisualStyleBackColor = True
        '
        'ResetButton
        '
        Me.ResetButton.Enabled = False
        Me.ResetButton.Location = New System.Drawing.Point(284, 34)
        Me.ResetButton.Name = "ResetButton"
        Me.ResetButton.Size = New System.Drawing.Size(299, 23)
        Me.ResetButton.TabIndex = 22
        Me.ResetButton.Text = "Reset to Preset MEP Template"
        Me.ResetButton.UseVisualStyleBackColor = True
        '
        'BaseTemplateLabel
        '
        Me.BaseTemplateLabel.AutoSize = True
        Me.BaseTemplateLabel.Enabled = False
        Me.BaseTemplateLabel.Location = New System.Drawing.Point(262, 13)
        Me.BaseTemplateLabel.Name = "BaseTemplateLabel"
        Me.BaseTemplateLabel.Size = New System.Drawing.Size(81, 13)
        Me.BaseTemplateLabel.TabIndex = 33
        Me.BaseTemplateLabel.Text = "Base Template:"
        '
        'BrowseButton
        '
        Me.BrowseButton.Enabled = False
        Me.BrowseButton.Location = New System.Drawing.Point(589, 34)
        Me.BrowseButton.Name = "BrowseButton"
        Me.BrowseButton.Size = New System.Drawing.Size(75, 23)
        Me.BrowseButton.TabIndex = 21
        Me.BrowseButton.Text = "Browse"
        Me.BrowseButton.UseVisualStyleBackColor = True
        '
        'SelectedTemplateTextBox
        '
        Me.SelectedTemplateTextBox.Enabled = False
        Me.SelectedTemplateTextBox.FormattingEnabled = True
        Me.SelectedTemplateTextBox.Location = New System.Drawing.Point(359, 10)
        Me.SelectedTemplateTextBox.Name = "SelectedTemplateTextBox"
        Me.SelectedTemplateTextBox.Size = New System.Drawing.Size(305, 21)
        Me.SelectedTemplateTextBox.TabIndex = 25
        '
        'LevelMapperGroupBox
        '
        Me.LevelMapperGroupBox.Controls.Add(Me.LevelNameToComeAfterCheckBox)
        Me.LevelMapperGroupBox.Controls.Add(Me.ResetLevelsButton)
        Me.LevelMapperGroupBox.Controls.Add(Me.LevelDataGrid)
        Me.LevelMapperGroupBox.Controls.Add(Me.Label5)
        Me.LevelMapperGroupBox.Location = New System.Drawing.Point(349, 73)
        Me.LevelMapperGroupBox.Name = "LevelMapperGroupBox"
        Me.LevelMapperGroupBox.Size = New System.Drawing.Size(342, 247)
        Me.LevelMapperGroupBox.TabIndex = 36
        Me.LevelMapperGroupBox.TabStop = False
        Me.LevelMapperGroupBox.Text = "Level Names Mapper used for Templates"
        '
        'LevelNameToComeAfterCheckBox
        '
        Me.LevelNameToComeAfterCheckBox.AutoSize = True
        Me.LevelNameToComeAfterCheckBox.Location = New System.Drawing.Point(18, 223)
        Me.LevelNameToComeAfterCheckBox.Name = "LevelNameToComeAfterCheckBox"
        Me.LevelNameToComeAfterCheckBox.Size = New System.Drawing.Size(237, 17)
        Me.LevelNameToComeAfterCheckBox.TabIndex = 26
        Me.LevelNameToComeAfterCheckBox.Text = "Append Level To End of Sheet/View Names"
        Me.LevelNameToComeAfterCheckBox.UseVisualStyleBackColor = True
        '
        'ResetLevelsButton
        '
        Me.ResetLevelsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ResetLevelsButton.Location = New System.Drawing.Point(261, 14)
        Me.ResetLevelsButton.Name = "ResetLevelsButton"
        Me.ResetLevelsButton.Size = New System.Drawing.Size(75, 23)
        Me.ResetLevelsButton.TabIndex = 24
        Me.ResetLevelsButton.Text = "Reset"
        Me.ResetLevelsButton.UseVisualStyleBackColor = True
        '
        'LevelDataGrid
        '
        Me.LevelDataGrid.AllowUserToAddRows = False
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.LevelDataGrid.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle3
        InitializeComponentPart2()
        InitializeComponentPart3()
        InitializeComponentPart4()
    End Sub
End Class
