<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RaytraceElementCopy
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.DocumentListBox = New System.Windows.Forms.ListBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.FamilyTypeComboBox = New System.Windows.Forms.ComboBox()
        Me.CopyButton = New System.Windows.Forms.Button()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(220, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Linked model to copy the windows from:"
        '
        'DocumentListBox
        '
        Me.DocumentListBox.FormattingEnabled = True
        Me.DocumentListBox.Location = New System.Drawing.Point(12, 28)
        Me.DocumentListBox.Name = "DocumentListBox"
        Me.DocumentListBox.Size = New System.Drawing.Size(360, 95)
        Me.DocumentListBox.Sorted = True
        Me.DocumentListBox.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 132)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(200, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Window type to place in this model:"
        '
        'FamilyTypeComboBox
        '
        Me.FamilyTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FamilyTypeComboBox.FormattingEnabled = True
        Me.FamilyTypeComboBox.Location = New System.Drawing.Point(12, 151)
        Me.FamilyTypeComboBox.Name = "FamilyTypeComboBox"
        Me.FamilyTypeComboBox.Size = New System.Drawing.Size(360, 21)
        Me.FamilyTypeComboBox.Sorted = True
        Me.FamilyTypeComboBox.TabIndex = 3
        '
        'CopyButton
        '
        Me.CopyButton.Location = New System.Drawing.Point(216, 184)
        Me.CopyButton.Name = "CopyButton"
        Me.CopyButton.Size = New System.Drawing.Size(75, 23)
        Me.CopyButton.TabIndex = 4
        Me.CopyButton.Text = "Copy"
        Me.CopyButton.UseVisualStyleBackColor = True
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(297, 184)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelButton.TabIndex = 5
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'RaytraceElementCopy
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(384, 219)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.CopyButton)
        Me.Controls.Add(Me.FamilyTypeComboBox)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.DocumentListBox)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "RaytraceElementCopy"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Ray Cast Element Copy: Windows"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents DocumentListBox As System.Windows.Forms.ListBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents FamilyTypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents CopyButton As System.Windows.Forms.Button
    Friend WithEvents CancelButton As System.Windows.Forms.Button
End Class
