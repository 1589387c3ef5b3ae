<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RFTranslateNewLanguage
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RFTranslateNewLanguage))
        Me.NewLanguageTextBox = New System.Windows.Forms.TextBox()
        Me.ExistingLanguagesComboBox = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.AddLanguageButton = New System.Windows.Forms.Button()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.DeleteExistingButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'NewLanguageTextBox
        '
        Me.NewLanguageTextBox.Location = New System.Drawing.Point(154, 22)
        Me.NewLanguageTextBox.Name = "NewLanguageTextBox"
        Me.NewLanguageTextBox.Size = New System.Drawing.Size(154, 20)
        Me.NewLanguageTextBox.TabIndex = 0
        '
        'ExistingLanguagesComboBox
        '
        Me.ExistingLanguagesComboBox.FormattingEnabled = True
        Me.ExistingLanguagesComboBox.Location = New System.Drawing.Point(457, 22)
        Me.ExistingLanguagesComboBox.Name = "ExistingLanguagesComboBox"
        Me.ExistingLanguagesComboBox.Size = New System.Drawing.Size(202, 21)
        Me.ExistingLanguagesComboBox.TabIndex = 1
        Me.ExistingLanguagesComboBox.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(34, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(114, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "New Language Name:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(352, 25)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(99, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Copy From Existing:"
        '
        'AddLanguageButton
        '
        Me.AddLanguageButton.Location = New System.Drawing.Point(470, 96)
        Me.AddLanguageButton.Name = "AddLanguageButton"
        Me.AddLanguageButton.Size = New System.Drawing.Size(189, 23)
        Me.AddLanguageButton.TabIndex = 4
        Me.AddLanguageButton.Text = "Add Language"
        Me.AddLanguageButton.UseVisualStyleBackColor = True
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(120, 96)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelButton.TabIndex = 5
        Me.CancelButton.TabStop = False
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'DeleteExistingButton
        '
        Me.DeleteExistingButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DeleteExistingButton.Location = New System.Drawing.Point(570, 47)
        Me.DeleteExistingButton.Name = "DeleteExistingButton"
        Me.DeleteExistingButton.Size = New System.Drawing.Size(89, 25)
        Me.DeleteExistingButton.TabIndex = 6
        Me.DeleteExistingButton.TabStop = False
        Me.DeleteExistingButton.Text = "Delete Existing"
        Me.DeleteExistingButton.UseVisualStyleBackColor = True
        '
        'RFTranslateNewLanguage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(708, 148)
        Me.Controls.Add(Me.DeleteExistingButton)
        Me.Controls.Add(Me.ExistingLanguagesComboBox)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.AddLanguageButton)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.NewLanguageTextBox)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "RFTranslateNewLanguage"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "RFTranslateNewLanguage"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents NewLanguageTextBox As TextBox
    Friend WithEvents ExistingLanguagesComboBox As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents AddLanguageButton As Button
    Friend WithEvents CancelButton As Button
    Friend WithEvents DeleteExistingButton As Button
End Class
