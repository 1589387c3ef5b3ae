<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CategorySelector2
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CategorySelector2))
        Me.CheckNoneButton = New System.Windows.Forms.Button()
        Me.CheckAllButton = New System.Windows.Forms.Button()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.CategoryCheckedListBox = New System.Windows.Forms.CheckedListBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ModelSelectComboBox = New System.Windows.Forms.ComboBox()
        Me.CategoryCountLabel = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'CheckNoneButton
        '
        Me.CheckNoneButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckNoneButton.Location = New System.Drawing.Point(309, 377)
        Me.CheckNoneButton.Name = "CheckNoneButton"
        Me.CheckNoneButton.Size = New System.Drawing.Size(55, 23)
        Me.CheckNoneButton.TabIndex = 13
        Me.CheckNoneButton.Text = "None"
        Me.CheckNoneButton.UseVisualStyleBackColor = True
        '
        'CheckAllButton
        '
        Me.CheckAllButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckAllButton.Location = New System.Drawing.Point(248, 377)
        Me.CheckAllButton.Name = "CheckAllButton"
        Me.CheckAllButton.Size = New System.Drawing.Size(55, 23)
        Me.CheckAllButton.TabIndex = 12
        Me.CheckAllButton.Text = "All"
        Me.CheckAllButton.UseVisualStyleBackColor = True
        '
        'CancelButton
        '
        Me.CancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CancelButton.Location = New System.Drawing.Point(241, 415)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(71, 23)
        Me.CancelButton.TabIndex = 11
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'OKButton
        '
        Me.OKButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.OKButton.Location = New System.Drawing.Point(45, 415)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(172, 23)
        Me.OKButton.TabIndex = 10
        Me.OKButton.Text = "OK"
        Me.OKButton.UseVisualStyleBackColor = True
        '
        'CategoryCheckedListBox
        '
        Me.CategoryCheckedListBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.CategoryCheckedListBox.CheckOnClick = True
        Me.CategoryCheckedListBox.FormattingEnabled = True
        Me.CategoryCheckedListBox.Location = New System.Drawing.Point(12, 52)
        Me.CategoryCheckedListBox.Name = "CategoryCheckedListBox"
        Me.CategoryCheckedListBox.Size = New System.Drawing.Size(352, 319)
        Me.CategoryCheckedListBox.Sorted = True
        Me.CategoryCheckedListBox.TabIndex = 9
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(234, 13)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Clash Filtered Selection Against Categories from:"
        '
        'ModelSelectComboBox
        '
        Me.ModelSelectComboBox.FormattingEnabled = True
        Me.ModelSelectComboBox.Location = New System.Drawing.Point(12, 25)
        Me.ModelSelectComboBox.Name = "ModelSelectComboBox"
        Me.ModelSelectComboBox.Size = New System.Drawing.Size(317, 21)
        Me.ModelSelectComboBox.TabIndex = 14
        Me.ModelSelectComboBox.Text = "<Current Model>"
        '
        'CategoryCountLabel
        '
        Me.CategoryCountLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CategoryCountLabel.AutoSize = True
        Me.CategoryCountLabel.Location = New System.Drawing.Point(12, 374)
        Me.CategoryCountLabel.Name = "CategoryCountLabel"
        Me.CategoryCountLabel.Size = New System.Drawing.Size(111, 13)
        Me.CategoryCountLabel.TabIndex = 15
        Me.CategoryCountLabel.Text = "0 Categories Selected"
        '
        'CategorySelector2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(376, 450)
        Me.Controls.Add(Me.CategoryCountLabel)
        Me.Controls.Add(Me.ModelSelectComboBox)
        Me.Controls.Add(Me.CheckNoneButton)
        Me.Controls.Add(Me.CheckAllButton)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.CategoryCheckedListBox)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "CategorySelector2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Categories to Clash Against"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CheckNoneButton As System.Windows.Forms.Button
    Friend WithEvents CheckAllButton As System.Windows.Forms.Button
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents CategoryCheckedListBox As System.Windows.Forms.CheckedListBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ModelSelectComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents CategoryCountLabel As Label
End Class
