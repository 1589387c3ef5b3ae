<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ManagePresets
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.PresetsListBox = New System.Windows.Forms.ListBox()
        Me.LabelPresets = New System.Windows.Forms.Label()
        Me.LabelName = New System.Windows.Forms.Label()
        Me.TemplateNameTextBox = New System.Windows.Forms.TextBox()
        Me.LabelCategories = New System.Windows.Forms.Label()
        Me.CategoriesListBox = New System.Windows.Forms.ListBox()
        Me.IncludeParameterFilterCheckBox = New System.Windows.Forms.CheckBox()
        Me.RunFilterCheckBox = New System.Windows.Forms.CheckBox()
        Me.FilterParameterTextBox = New System.Windows.Forms.TextBox()
        Me.FilterByCompareTypeComboBox = New System.Windows.Forms.ComboBox()
        Me.FilterByValueTextBox = New System.Windows.Forms.TextBox()
        Me.FilterByTypeRadioButton = New System.Windows.Forms.RadioButton()
        Me.FilterByInstanceRadioButton = New System.Windows.Forms.RadioButton()
        Me.FilterByEitherRadioButton = New System.Windows.Forms.RadioButton()
        Me.SavePresetButton = New System.Windows.Forms.Button()
        Me.DeletePresetButton = New System.Windows.Forms.Button()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LabelPresets
        '
        Me.LabelPresets.AutoSize = True
        Me.LabelPresets.Location = New System.Drawing.Point(12, 9)
        Me.LabelPresets.Name = "LabelPresets"
        Me.LabelPresets.Text = "Saved Presets:"
        '
        'PresetsListBox
        '
        Me.PresetsListBox.Location = New System.Drawing.Point(12, 27)
        Me.PresetsListBox.Name = "PresetsListBox"
        Me.PresetsListBox.Size = New System.Drawing.Size(180, 264)
        Me.PresetsListBox.Sorted = True
        Me.PresetsListBox.TabIndex = 0
        '
        'LabelName
        '
        Me.LabelName.AutoSize = True
        Me.LabelName.Location = New System.Drawing.Point(205, 9)
        Me.LabelName.Name = "LabelName"
        Me.LabelName.Text = "Preset Name:"
        '
        'TemplateNameTextBox
        '
        Me.TemplateNameTextBox.BackColor = System.Drawing.Color.LightYellow
        Me.TemplateNameTextBox.Location = New System.Drawing.Point(205, 27)
        Me.TemplateNameTextBox.Name = "TemplateNameTextBox"
        Me.TemplateNameTextBox.Size = New System.Drawing.Size(260, 20)
        Me.TemplateNameTextBox.TabIndex = 1
        '
        'LabelCategories
        '
        Me.LabelCategories.AutoSize = True
        Me.LabelCategories.Location = New System.Drawing.Point(205, 53)
        Me.LabelCategories.Name = "LabelCategories"
        Me.LabelCategories.Text = "Categories:"
        '
        'CategoriesListBox
        '
        Me.CategoriesListBox.Location = New System.Drawing.Point(205, 71)
        Me.CategoriesListBox.Name = "CategoriesListBox"
        Me.CategoriesListBox.Size = New System.Drawing.Size(260, 95)
        Me.CategoriesListBox.TabIndex = 2
        '
        'IncludeParameterFilterCheckBox
        '
        Me.IncludeParameterFilterCheckBox.AutoSize = True
        Me.IncludeParameterFilterCheckBox.Location = New System.Drawing.Point(205, 174)
        Me.IncludeParameterFilterCheckBox.Name = "IncludeParameterFilterCheckBox"
        Me.IncludeParameterFilterCheckBox.TabIndex = 3
        Me.IncludeParameterFilterCheckBox.Text = "Include Parameter Filter"
        '
        'RunFilterCheckBox
        '
        Me.RunFilterCheckBox.AutoSize = True
        Me.RunFilterCheckBox.Location = New System.Drawing.Point(345, 174)
        Me.RunFilterCheckBox.Name = "RunFilterCheckBox"
        Me.RunFilterCheckBox.TabIndex = 4
        Me.RunFilterCheckBox.Text = "Run Filter on Load"
        '
        'FilterParameterTextBox
        '
        Me.FilterParameterTextBox.Location = New System.Drawing.Point(205, 200)
        Me.FilterParameterTextBox.Name = "FilterParameterTextBox"
        Me.FilterParameterTextBox.Size = New System.Drawing.Size(260, 20)
        Me.FilterParameterTextBox.TabIndex = 5
        '
        'FilterByCompareTypeComboBox
        '
        Me.FilterByCompareTypeComboBox.Items.AddRange(New Object() {"equals", "does not equal", "is greater than", "is greater than or equal to", "is less than", "is less than or equal to", "contains", "does not contain", "begins with", "does not begin with", "ends with", "does not end with"})
        Me.FilterByCompareTypeComboBox.Location = New System.Drawing.Point(205, 226)
        Me.FilterByCompareTypeComboBox.Name = "FilterByCompareTypeComboBox"
        Me.FilterByCompareTypeComboBox.Size = New System.Drawing.Size(126, 21)
        Me.FilterByCompareTypeComboBox.TabIndex = 6
        Me.FilterByCompareTypeComboBox.Text = "equals"
        '
        'FilterByValueTextBox
        '
        Me.FilterByValueTextBox.Location = New System.Drawing.Point(337, 226)
        Me.FilterByValueTextBox.Name = "FilterByValueTextBox"
        Me.FilterByValueTextBox.Size = New System.Drawing.Size(128, 20)
        Me.FilterByValueTextBox.TabIndex = 7
        '
        'FilterByTypeRadioButton
        '
        Me.FilterByTypeRadioButton.AutoSize = True
        Me.FilterByTypeRadioButton.Location = New System.Drawing.Point(205, 254)
        Me.FilterByTypeRadioButton.Name = "FilterByTypeRadioButton"
        Me.FilterByTypeRadioButton.TabIndex = 8
        Me.FilterByTypeRadioButton.Text = "Type"
        '
        'FilterByInstanceRadioButton
        '
        Me.FilterByInstanceRadioButton.AutoSize = True
        Me.FilterByInstanceRadioButton.Location = New System.Drawing.Point(270, 254)
        Me.FilterByInstanceRadioButton.Name = "FilterByInstanceRadioButton"
        Me.FilterByInstanceRadioButton.TabIndex = 9
        Me.FilterByInstanceRadioButton.Text = "Instance"
        '
        'FilterByEitherRadioButton
        '
        Me.FilterByEitherRadioButton.AutoSize = True
        Me.FilterByEitherRadioButton.Checked = True
        Me.FilterByEitherRadioButton.Location = New System.Drawing.Point(350, 254)
        Me.FilterByEitherRadioButton.Name = "FilterByEitherRadioButton"
        Me.FilterByEitherRadioButton.TabIndex = 10
        Me.FilterByEitherRadioButton.TabStop = True
        Me.FilterByEitherRadioButton.Text = "Either"
        '
        'SavePresetButton
        '
        Me.SavePresetButton.Location = New System.Drawing.Point(205, 300)
        Me.SavePresetButton.Name = "SavePresetButton"
        Me.SavePresetButton.Size = New System.Drawing.Size(85, 23)
        Me.SavePresetButton.TabIndex = 11
        Me.SavePresetButton.Text = "Save"
        '
        'DeletePresetButton
        '
        Me.DeletePresetButton.Location = New System.Drawing.Point(12, 300)
        Me.DeletePresetButton.Name = "DeletePresetButton"
        Me.DeletePresetButton.Size = New System.Drawing.Size(85, 23)
        Me.DeletePresetButton.TabIndex = 12
        Me.DeletePresetButton.Text = "Delete"
        '
        'CloseButton
        '
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.Location = New System.Drawing.Point(380, 300)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(85, 23)
        Me.CloseButton.TabIndex = 13
        Me.CloseButton.Text = "Close"
        '
        'ManagePresets
        '
        Me.AcceptButton = Me.SavePresetButton
        Me.CancelButton = Me.CloseButton
        Me.ClientSize = New System.Drawing.Size(477, 335)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.LabelPresets, Me.PresetsListBox, Me.LabelName, Me.TemplateNameTextBox, Me.LabelCategories, Me.CategoriesListBox, Me.IncludeParameterFilterCheckBox, Me.RunFilterCheckBox, Me.FilterParameterTextBox, Me.FilterByCompareTypeComboBox, Me.FilterByValueTextBox, Me.FilterByTypeRadioButton, Me.FilterByInstanceRadioButton, Me.FilterByEitherRadioButton, Me.SavePresetButton, Me.DeletePresetButton, Me.CloseButton})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ManagePresets"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Parameter Transformer Presets"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents PresetsListBox As System.Windows.Forms.ListBox
    Friend WithEvents LabelPresets As System.Windows.Forms.Label
    Friend WithEvents LabelName As System.Windows.Forms.Label
    Friend WithEvents TemplateNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents LabelCategories As System.Windows.Forms.Label
    Friend WithEvents CategoriesListBox As System.Windows.Forms.ListBox
    Friend WithEvents IncludeParameterFilterCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents RunFilterCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents FilterParameterTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FilterByCompareTypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents FilterByValueTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FilterByTypeRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents FilterByInstanceRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents FilterByEitherRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents SavePresetButton As System.Windows.Forms.Button
    Friend WithEvents DeletePresetButton As System.Windows.Forms.Button
    Friend WithEvents CloseButton As System.Windows.Forms.Button
End Class
