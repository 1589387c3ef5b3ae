Imports System.Windows.Forms

Partial Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents FormSkin1 As Skinner.FormSkin
    Friend WithEvents RadioButton_selecteditemsonly As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton_sequential As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton_value As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton_contains As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton_byname As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton_entireproject As System.Windows.Forms.RadioButton
    Friend WithEvents button_runvaluechanger As System.Windows.Forms.Button
    Friend WithEvents ItemListBox As System.Windows.Forms.ListBox
    Friend WithEvents ItemTypeGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ParameterGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ValueGroup As System.Windows.Forms.GroupBox
    Friend WithEvents SelectionGroup As System.Windows.Forms.GroupBox
    Friend WithEvents SequenceGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ParameterLocationGroup As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton_TypeOrInstance As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton_TypeOnly As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton_InstanceOnly As System.Windows.Forms.RadioButton
    Friend WithEvents Label_StartAt As System.Windows.Forms.Label
    Friend WithEvents Label_truefalse As System.Windows.Forms.Label
    Friend WithEvents Label_listbox As System.Windows.Forms.Label
    Friend WithEvents CheckBox_useparamasprefix As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_Prefix As System.Windows.Forms.CheckBox
    Friend WithEvents Label_digits As System.Windows.Forms.Label
    Friend WithEvents Label_Maintain As System.Windows.Forms.Label
    Friend WithEvents CheckBox_ForceZeros As System.Windows.Forms.CheckBox
    Friend WithEvents FilterSelectionButton As System.Windows.Forms.Button
    Friend WithEvents ContainsLabel As System.Windows.Forms.Label
    Friend WithEvents Label_truefalse2 As System.Windows.Forms.Label
    Friend WithEvents OtherRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ParamStatsButton As System.Windows.Forms.Button
    Friend WithEvents CheckBox_FindReplace As System.Windows.Forms.CheckBox
    Friend WithEvents textbox_byname As System.Windows.Forms.ComboBox
    Friend WithEvents textbox_value As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox_replace As System.Windows.Forms.ComboBox
    Friend WithEvents textbox_useparamasprefix As System.Windows.Forms.ComboBox
    Friend WithEvents textbox_prefix As System.Windows.Forms.ComboBox
    Friend WithEvents textbox_startat As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox_digits As System.Windows.Forms.ComboBox
    Friend WithEvents CategoryListBox As System.Windows.Forms.ListBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents RegisterButton As System.Windows.Forms.Button
    Friend WithEvents TextBoxCategoryFilter As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents DisciplineComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ItemizeTypesCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents RegLabel As System.Windows.Forms.Label
    Friend WithEvents FilterByParamComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents FilterByValueTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FilterByParamGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents FilterByCompareTypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents FilterByEitherRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents FilterByTypeRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents FilterByInstanceRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents FilterWholeSelectionButton As System.Windows.Forms.Button
End Class
