<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ParameterToCreateSelector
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
        Me.CheckedListBox1 = New System.Windows.Forms.CheckedListBox()
        Me.ProceedButton = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.AllLinkLabel = New System.Windows.Forms.LinkLabel()
        Me.NoneLinkLabel = New System.Windows.Forms.LinkLabel()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'CheckedListBox1
        '
        Me.CheckedListBox1.CheckOnClick = True
        Me.CheckedListBox1.FormattingEnabled = True
        Me.CheckedListBox1.Location = New System.Drawing.Point(12, 50)
        Me.CheckedListBox1.Name = "CheckedListBox1"
        Me.CheckedListBox1.Size = New System.Drawing.Size(337, 169)
        Me.CheckedListBox1.TabIndex = 0
        '
        'ProceedButton
        '
        Me.ProceedButton.Location = New System.Drawing.Point(95, 295)
        Me.ProceedButton.Name = "ProceedButton"
        Me.ProceedButton.Size = New System.Drawing.Size(155, 23)
        Me.ProceedButton.TabIndex = 1
        Me.ProceedButton.Text = "Proceed"
        Me.ProceedButton.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(209, 15)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Are any of the parameters new?"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 28)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(296, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "(will create project shared parameter for associated category):"
        '
        'AllLinkLabel
        '
        Me.AllLinkLabel.AutoSize = True
        Me.AllLinkLabel.Location = New System.Drawing.Point(325, 222)
        Me.AllLinkLabel.Name = "AllLinkLabel"
        Me.AllLinkLabel.Size = New System.Drawing.Size(18, 13)
        Me.AllLinkLabel.TabIndex = 4
        Me.AllLinkLabel.TabStop = True
        Me.AllLinkLabel.Text = "All"
        '
        'NoneLinkLabel
        '
        Me.NoneLinkLabel.AutoSize = True
        Me.NoneLinkLabel.Location = New System.Drawing.Point(275, 222)
        Me.NoneLinkLabel.Name = "NoneLinkLabel"
        Me.NoneLinkLabel.Size = New System.Drawing.Size(33, 13)
        Me.NoneLinkLabel.TabIndex = 5
        Me.NoneLinkLabel.TabStop = True
        Me.NoneLinkLabel.Text = "None"
        '
        'TextBox1
        '
        Me.TextBox1.BackColor = System.Drawing.Color.White
        Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox1.Location = New System.Drawing.Point(12, 248)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(334, 41)
        Me.TextBox1.TabIndex = 6
        Me.TextBox1.Text = "NOTE: Selecting a parameter may cause duplicates if some elements of a category h" & _
    "ave a matching parameter name and some do not."
        '
        'ParameterToCreateSelector
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(361, 326)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.NoneLinkLabel)
        Me.Controls.Add(Me.AllLinkLabel)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ProceedButton)
        Me.Controls.Add(Me.CheckedListBox1)
        Me.Name = "ParameterToCreateSelector"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Create New Parameters?"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CheckedListBox1 As System.Windows.Forms.CheckedListBox
    Friend WithEvents ProceedButton As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents AllLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents NoneLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
End Class
