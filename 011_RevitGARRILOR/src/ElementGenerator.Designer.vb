Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ElementGenerator
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
       Me.Button1 = New System.Windows.Forms.Button()
       Me.CategoriesComboBox = New System.Windows.Forms.ComboBox()
       Me.FamilyTypeComboBox = New System.Windows.Forms.ComboBox()
       Me.SuspendLayout
       '
       'Button1
       '
       Me.Button1.Location = New System.Drawing.Point(334, 171)
       Me.Button1.Name = "Button1"
       Me.Button1.Size = New System.Drawing.Size(75, 23)
       Me.Button1.TabIndex = 0
       Me.Button1.Text = "Button1"
       Me.Button1.UseVisualStyleBackColor = true
       '
       'CategoriesComboBox
       '
       Me.CategoriesComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
       Me.CategoriesComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
       Me.CategoriesComboBox.FormattingEnabled = true
       Me.CategoriesComboBox.Location = New System.Drawing.Point(137, 12)
       Me.CategoriesComboBox.Name = "CategoriesComboBox"
       Me.CategoriesComboBox.Size = New System.Drawing.Size(365, 21)
       Me.CategoriesComboBox.Sorted = true
       Me.CategoriesComboBox.TabIndex = 25
       '
       'FamilyTypeComboBox
       '
       Me.FamilyTypeComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
       Me.FamilyTypeComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
       Me.FamilyTypeComboBox.FormattingEnabled = true
       Me.FamilyTypeComboBox.Location = New System.Drawing.Point(137, 39)
       Me.FamilyTypeComboBox.Name = "FamilyTypeComboBox"
       Me.FamilyTypeComboBox.Size = New System.Drawing.Size(365, 21)
       Me.FamilyTypeComboBox.Sorted = true
       Me.FamilyTypeComboBox.TabIndex = 26
       '
       'ElementGenerator
       '
       Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
       Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
       Me.BackColor = System.Drawing.Color.White
       Me.ClientSize = New System.Drawing.Size(803, 414)
       Me.Controls.Add(Me.FamilyTypeComboBox)
       Me.Controls.Add(Me.CategoriesComboBox)
       Me.Controls.Add(Me.Button1)
       Me.Name = "ElementGenerator"
       Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
       Me.Text = "ElementGenerator"
       Me.ResumeLayout(false)

End Sub

    Friend WithEvents Button1 As Button
   Friend WithEvents CategoriesComboBox As ComboBox
   Friend WithEvents FamilyTypeComboBox As ComboBox
End Class
