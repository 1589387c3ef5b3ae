<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SetBoundingBoxSelector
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.CheckBoxCreateOneViewPerLevel = New System.Windows.Forms.CheckBox()
        Me.ListBoxLevel = New System.Windows.Forms.ListBox()
        Me.RadioButtonSelectedLevels = New System.Windows.Forms.RadioButton()
        Me.RadioButtonSelectedItems = New System.Windows.Forms.RadioButton()
        Me.RadioButtonNone = New System.Windows.Forms.RadioButton()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.CheckBoxCreateOneViewPerLevel)
        Me.GroupBox1.Controls.Add(Me.ListBoxLevel)
        Me.GroupBox1.Controls.Add(Me.RadioButtonSelectedLevels)
        Me.GroupBox1.Controls.Add(Me.RadioButtonSelectedItems)
        Me.GroupBox1.Controls.Add(Me.RadioButtonNone)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(400, 318)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Set 3D Bounding Box by:"
        '
        'CheckBoxCreateOneViewPerLevel
        '
        Me.CheckBoxCreateOneViewPerLevel.AutoSize = True
        Me.CheckBoxCreateOneViewPerLevel.Enabled = False
        Me.CheckBoxCreateOneViewPerLevel.Location = New System.Drawing.Point(133, 73)
        Me.CheckBoxCreateOneViewPerLevel.Name = "CheckBoxCreateOneViewPerLevel"
        Me.CheckBoxCreateOneViewPerLevel.Size = New System.Drawing.Size(212, 17)
        Me.CheckBoxCreateOneViewPerLevel.TabIndex = 5
        Me.CheckBoxCreateOneViewPerLevel.Text = "Separate View for Each Selected Level"
        Me.CheckBoxCreateOneViewPerLevel.UseVisualStyleBackColor = True
        '
        'ListBoxLevel
        '
        Me.ListBoxLevel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListBoxLevel.Enabled = False
        Me.ListBoxLevel.FormattingEnabled = True
        Me.ListBoxLevel.Location = New System.Drawing.Point(40, 95)
        Me.ListBoxLevel.Name = "ListBoxLevel"
        Me.ListBoxLevel.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.ListBoxLevel.Size = New System.Drawing.Size(320, 212)
        Me.ListBoxLevel.Sorted = True
        Me.ListBoxLevel.TabIndex = 4
        '
        'RadioButtonSelectedLevels
        '
        Me.RadioButtonSelectedLevels.AutoSize = True
        Me.RadioButtonSelectedLevels.Location = New System.Drawing.Point(23, 72)
        Me.RadioButtonSelectedLevels.Name = "RadioButtonSelectedLevels"
        Me.RadioButtonSelectedLevels.Size = New System.Drawing.Size(104, 17)
        Me.RadioButtonSelectedLevels.TabIndex = 3
        Me.RadioButtonSelectedLevels.TabStop = True
        Me.RadioButtonSelectedLevels.Text = "Selected Levels:"
        Me.RadioButtonSelectedLevels.UseVisualStyleBackColor = True
        '
        'RadioButtonSelectedItems
        '
        Me.RadioButtonSelectedItems.AutoSize = True
        Me.RadioButtonSelectedItems.Checked = True
        Me.RadioButtonSelectedItems.Location = New System.Drawing.Point(23, 49)
        Me.RadioButtonSelectedItems.Name = "RadioButtonSelectedItems"
        Me.RadioButtonSelectedItems.Size = New System.Drawing.Size(95, 17)
        Me.RadioButtonSelectedItems.TabIndex = 1
        Me.RadioButtonSelectedItems.TabStop = True
        Me.RadioButtonSelectedItems.Text = "Selected Items"
        Me.RadioButtonSelectedItems.UseVisualStyleBackColor = True
        '
        'RadioButtonNone
        '
        Me.RadioButtonNone.AutoSize = True
        Me.RadioButtonNone.Location = New System.Drawing.Point(23, 26)
        Me.RadioButtonNone.Name = "RadioButtonNone"
        Me.RadioButtonNone.Size = New System.Drawing.Size(92, 17)
        Me.RadioButtonNone.TabIndex = 2
        Me.RadioButtonNone.Text = "Whole Project"
        Me.RadioButtonNone.UseVisualStyleBackColor = True
        '
        'ButtonOK
        '
        Me.ButtonOK.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonOK.Location = New System.Drawing.Point(104, 335)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(200, 23)
        Me.ButtonOK.TabIndex = 0
        Me.ButtonOK.Text = "OK"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(325, 335)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelButton.TabIndex = 3
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'SetBoundingBoxSelector
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(424, 370)
        Me.ControlBox = False
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "SetBoundingBoxSelector"
        Me.Text = "Choose 3D Bounding Box"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButtonSelectedLevels As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonSelectedItems As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonNone As System.Windows.Forms.RadioButton
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ListBoxLevel As System.Windows.Forms.ListBox
    Friend WithEvents CheckBoxCreateOneViewPerLevel As System.Windows.Forms.CheckBox
    Friend WithEvents CancelButton As System.Windows.Forms.Button
End Class
