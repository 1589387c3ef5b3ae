Partial Class ProjectSetup
    Inherits System.Windows.Forms.Form

    Friend WithEvents ResetButton As System.Windows.Forms.Button
    Friend WithEvents BrowseButton As System.Windows.Forms.Button
    Friend WithEvents LevelDataGrid As System.Windows.Forms.DataGridView
    Friend WithEvents SheetsPerProjectDataGrid As System.Windows.Forms.DataGridView
    Friend WithEvents SheetsPerLevelDataGrid As System.Windows.Forms.DataGridView
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents ModifySheetsExcelTemplateButton As System.Windows.Forms.Button
    Friend WithEvents ReloadTemplateButton As System.Windows.Forms.Button
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents ClearButton As System.Windows.Forms.Button
    Friend WithEvents ManualInputSheetsRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents LinkSheetListRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents EditListsButton As System.Windows.Forms.Button
    Friend WithEvents ReloadListsButton As System.Windows.Forms.Button
    Friend WithEvents SheetsToCreateDataGrid As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SheesPerProjectNumber As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SheetsPerProjectName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SheetNumber1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SheetName1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BaseTemplateLabel As System.Windows.Forms.Label
    Friend WithEvents SheetsPerProjectGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents LinkedSheetsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents LinkedModelSheetsDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GroupBox11 As System.Windows.Forms.GroupBox
    Friend WithEvents LinkedDependentsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents LevelMapperGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents LevelName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LevelID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CreateViewsSheetsButton As System.Windows.Forms.Button
    Friend WithEvents TitleBlockComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents TitleblockLabel As System.Windows.Forms.Label
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents ViewsPerProjectDataGrid As System.Windows.Forms.DataGridView
    Friend WithEvents ViewsPerLevelDataGrid As System.Windows.Forms.DataGridView
End Class
