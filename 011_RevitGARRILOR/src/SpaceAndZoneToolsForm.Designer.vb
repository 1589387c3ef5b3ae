<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SpaceAndZoneToolsForm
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBoxCreate = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.DocumentListBox = New System.Windows.Forms.ListBox()
        Me.CreateSpacesIfDontExistCheckBox = New System.Windows.Forms.CheckBox()
        Me.CreateSpacesButton = New System.Windows.Forms.Button()
        Me.GroupBoxName = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.NameSpacesButton = New System.Windows.Forms.Button()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.GroupBoxCreate.SuspendLayout()
        Me.GroupBoxName.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBoxCreate
        '
        Me.GroupBoxCreate.Controls.Add(Me.Label1)
        Me.GroupBoxCreate.Controls.Add(Me.DocumentListBox)
        Me.GroupBoxCreate.Controls.Add(Me.CreateSpacesIfDontExistCheckBox)
        Me.GroupBoxCreate.Controls.Add(Me.CreateSpacesButton)
        Me.GroupBoxCreate.Location = New System.Drawing.Point(12, 12)
        Me.GroupBoxCreate.Name = "GroupBoxCreate"
        Me.GroupBoxCreate.Size = New System.Drawing.Size(400, 190)
        Me.GroupBoxCreate.TabIndex = 0
        Me.GroupBoxCreate.TabStop = False
        Me.GroupBoxCreate.Text = "Create Spaces"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(250, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "One space for each room of (this model or a link):"
        '
        'DocumentListBox
        '
        Me.DocumentListBox.FormattingEnabled = True
        Me.DocumentListBox.Location = New System.Drawing.Point(9, 38)
        Me.DocumentListBox.Name = "DocumentListBox"
        Me.DocumentListBox.Size = New System.Drawing.Size(382, 82)
        Me.DocumentListBox.Sorted = True
        Me.DocumentListBox.TabIndex = 1
        '
        'CreateSpacesIfDontExistCheckBox
        '
        Me.CreateSpacesIfDontExistCheckBox.AutoSize = True
        Me.CreateSpacesIfDontExistCheckBox.Checked = True
        Me.CreateSpacesIfDontExistCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CreateSpacesIfDontExistCheckBox.Location = New System.Drawing.Point(9, 128)
        Me.CreateSpacesIfDontExistCheckBox.Name = "CreateSpacesIfDontExistCheckBox"
        Me.CreateSpacesIfDontExistCheckBox.Size = New System.Drawing.Size(220, 17)
        Me.CreateSpacesIfDontExistCheckBox.TabIndex = 2
        Me.CreateSpacesIfDontExistCheckBox.Text = "Create spaces only where none exist"
        Me.CreateSpacesIfDontExistCheckBox.UseVisualStyleBackColor = True
        '
        'CreateSpacesButton
        '
        Me.CreateSpacesButton.Location = New System.Drawing.Point(9, 155)
        Me.CreateSpacesButton.Name = "CreateSpacesButton"
        Me.CreateSpacesButton.Size = New System.Drawing.Size(120, 23)
        Me.CreateSpacesButton.TabIndex = 3
        Me.CreateSpacesButton.Text = "Create Spaces"
        Me.CreateSpacesButton.UseVisualStyleBackColor = True
        '
        'GroupBoxName
        '
        Me.GroupBoxName.Controls.Add(Me.Label2)
        Me.GroupBoxName.Controls.Add(Me.NameSpacesButton)
        Me.GroupBoxName.Location = New System.Drawing.Point(12, 208)
        Me.GroupBoxName.Name = "GroupBoxName"
        Me.GroupBoxName.Size = New System.Drawing.Size(400, 80)
        Me.GroupBoxName.TabIndex = 1
        Me.GroupBoxName.TabStop = False
        Me.GroupBoxName.Text = "Name Spaces"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(6, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(385, 28)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Number = 'HVAC System' + 'Energy Level ID' + 'HVAC Mechanical Zone' + 'Energy Zone Type' + 'Energy Order Number' + 'Comments'"
        '
        'NameSpacesButton
        '
        Me.NameSpacesButton.Location = New System.Drawing.Point(9, 48)
        Me.NameSpacesButton.Name = "NameSpacesButton"
        Me.NameSpacesButton.Size = New System.Drawing.Size(120, 23)
        Me.NameSpacesButton.TabIndex = 1
        Me.NameSpacesButton.Text = "Name Spaces"
        Me.NameSpacesButton.UseVisualStyleBackColor = True
        '
        'CloseButton
        '
        Me.CloseButton.Location = New System.Drawing.Point(337, 296)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(75, 23)
        Me.CloseButton.TabIndex = 2
        Me.CloseButton.Text = "Close"
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'SpaceAndZoneToolsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(424, 331)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.GroupBoxName)
        Me.Controls.Add(Me.GroupBoxCreate)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "SpaceAndZoneToolsForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Space And Zone Tools"
        Me.GroupBoxCreate.ResumeLayout(False)
        Me.GroupBoxCreate.PerformLayout()
        Me.GroupBoxName.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub
    Friend WithEvents GroupBoxCreate As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents DocumentListBox As System.Windows.Forms.ListBox
    Friend WithEvents CreateSpacesIfDontExistCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents CreateSpacesButton As System.Windows.Forms.Button
    Friend WithEvents GroupBoxName As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents NameSpacesButton As System.Windows.Forms.Button
    Friend WithEvents CloseButton As System.Windows.Forms.Button
End Class
