<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<Global.System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", "CA1726")> _
Partial Class SelectedCircuits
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SelectedCircuits))
        Me.CircuitsListBox = New System.Windows.Forms.ListBox()
        Me.CktMergeButton = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SelectPanelButton = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'CircuitsListBox
        '
        Me.CircuitsListBox.FormattingEnabled = True
        Me.CircuitsListBox.Location = New System.Drawing.Point(39, 28)
        Me.CircuitsListBox.Name = "CircuitsListBox"
        Me.CircuitsListBox.Size = New System.Drawing.Size(171, 225)
        Me.CircuitsListBox.TabIndex = 0
        '
        'CktMergeButton
        '
        Me.CktMergeButton.Location = New System.Drawing.Point(125, 259)
        Me.CktMergeButton.Name = "CktMergeButton"
        Me.CktMergeButton.Size = New System.Drawing.Size(85, 25)
        Me.CktMergeButton.TabIndex = 1
        Me.CktMergeButton.Text = "Merge"
        Me.CktMergeButton.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(23, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(153, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Select the circuit to merge into."
        '
        'SelectPanelButton
        '
        Me.SelectPanelButton.Location = New System.Drawing.Point(275, 10)
        Me.SelectPanelButton.Name = "SelectPanelButton"
        Me.SelectPanelButton.Size = New System.Drawing.Size(140, 23)
        Me.SelectPanelButton.TabIndex = 3
        Me.SelectPanelButton.Text = "Select New Panel for all"
        Me.SelectPanelButton.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(231, 15)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(23, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "OR"
        '
        'SelectedCircuits
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(427, 323)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.SelectPanelButton)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.CktMergeButton)
        Me.Controls.Add(Me.CircuitsListBox)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "SelectedCircuits"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SelectedCircuits"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CircuitsListBox As System.Windows.Forms.ListBox
    Friend WithEvents CktMergeButton As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents SelectPanelButton As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
