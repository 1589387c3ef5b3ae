Partial Class PSched2
    Inherits System.Windows.Forms.Form

    Friend WithEvents FormSkin1 As Skinner.FormSkin
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents SelectedParamsDataGrid As System.Windows.Forms.DataGridView
    Friend WithEvents SPListDataGrid As System.Windows.Forms.DataGridView
    Friend WithEvents RemoveFromListButton As System.Windows.Forms.Button
    Friend WithEvents AddToListButton As System.Windows.Forms.Button
    Friend WithEvents NewParamButton As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents SPListSearchBox As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents SPFileRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents CurrentDocumentRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ScheduleTemplatesRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents SPBrowseButton As System.Windows.Forms.Button
    Friend WithEvents SPFilePathBox As System.Windows.Forms.ComboBox
    Friend WithEvents ScheduleTypeListBox As System.Windows.Forms.ListBox
    Friend WithEvents ScheduleTypeLabel As System.Windows.Forms.Label
    Friend WithEvents ClearSelectedSPListBox As System.Windows.Forms.Button
    Friend WithEvents ApplySelectedParametersButton As System.Windows.Forms.Button
    Friend WithEvents ExportToFileButton As System.Windows.Forms.Button
    Friend WithEvents DeleteFromSourceButton As System.Windows.Forms.Button
    Friend WithEvents IndividualCategorySelectionCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents TemplateBrowseButton As System.Windows.Forms.Button
    Friend WithEvents CurrentTemplateFileBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents SaveTemplateButton As System.Windows.Forms.Button
    Friend WithEvents WaitLabel As System.Windows.Forms.Label
    Friend WithEvents CreateBackupButton As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ProcessFolderOfFamiliesButton As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents AddToSelectedElementsButton As System.Windows.Forms.Button
    Friend WithEvents ProjectGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ListBoxSchedules As System.Windows.Forms.ListBox
    Friend WithEvents ProjectParamsRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ScheduledParamsRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents SelectedElemsRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents DontSetFormulasCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SetScheduledElementsButton As System.Windows.Forms.Button
    Friend WithEvents SetSelectedFamiliesButton As System.Windows.Forms.Button
    Friend WithEvents SelectedFamiliesListBox As System.Windows.Forms.ListBox
    Friend WithEvents NoFoundParametersLabel As System.Windows.Forms.Label
    Friend WithEvents ExtractValuesCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ExtractFormulasCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ProjectOptionsLabel As System.Windows.Forms.Label
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage

End Class
