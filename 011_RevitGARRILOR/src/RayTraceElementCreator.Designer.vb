<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RayTraceElementCreator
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RayTraceElementCreator))
        Me.FamilyTypeComboBox = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.MountingHeightBox = New System.Windows.Forms.TextBox()
        Me.HorizOffsetBox = New System.Windows.Forms.TextBox()
        Me.GroupBoxDirections = New System.Windows.Forms.GroupBox()
        Me.Z_DnCheckBox = New System.Windows.Forms.CheckBox()
        Me.Z_UpCheckBox = New System.Windows.Forms.CheckBox()
        Me.RightCheckBox = New System.Windows.Forms.CheckBox()
        Me.LeftCheckBox = New System.Windows.Forms.CheckBox()
        Me.DownCheckBox = New System.Windows.Forms.CheckBox()
        Me.UpCheckBox = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TextBoxDeviceSpacing = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TextBox5 = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TextBoxMinDistanceFromCorners = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.GroupBoxPerimeter = New System.Windows.Forms.GroupBox()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.SelectDocButton = New System.Windows.Forms.Button()
        Me.DocumentListBox = New System.Windows.Forms.ListBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.CategoriesComboBox = New System.Windows.Forms.ComboBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.WarningLabel1 = New System.Windows.Forms.Label()
        Me.WarningLabel2 = New System.Windows.Forms.Label()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.RadioButtonPerimeter = New System.Windows.Forms.RadioButton()
        Me.RadioButtonDirection = New System.Windows.Forms.RadioButton()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.LabelProgress = New System.Windows.Forms.Label()
        Me.GroupBoxDirections.SuspendLayout()
        Me.GroupBoxPerimeter.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.SuspendLayout()
        '
        'FamilyTypeComboBox
        '
        Me.FamilyTypeComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.FamilyTypeComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.FamilyTypeComboBox.FormattingEnabled = True
        Me.FamilyTypeComboBox.Location = New System.Drawing.Point(87, 46)
        Me.FamilyTypeComboBox.Name = "FamilyTypeComboBox"
        Me.FamilyTypeComboBox.Size = New System.Drawing.Size(346, 21)
        Me.FamilyTypeComboBox.Sorted = True
        Me.FamilyTypeComboBox.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 49)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(66, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Family Type:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 22)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(108, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Place one device per"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(46, 151)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(103, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Mounting Height (ft):"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(255, 151)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(103, 13)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Horizontal Offset (ft):"
        '
        'MountingHeightBox
        '
        Me.MountingHeightBox.Location = New System.Drawing.Point(155, 148)
        Me.MountingHeightBox.Name = "MountingHeightBox"
        Me.MountingHeightBox.Size = New System.Drawing.Size(50, 20)
        Me.MountingHeightBox.TabIndex = 5
        Me.MountingHeightBox.Text = "1.5"
        '
        'HorizOffsetBox
        '
        Me.HorizOffsetBox.Location = New System.Drawing.Point(364, 148)
        Me.HorizOffsetBox.Name = "HorizOffsetBox"
        Me.HorizOffsetBox.Size = New System.Drawing.Size(50, 20)
        Me.HorizOffsetBox.TabIndex = 6
        Me.HorizOffsetBox.Text = "0"
        '
        'GroupBoxDirections
        '
        Me.GroupBoxDirections.Controls.Add(Me.Z_DnCheckBox)
        Me.GroupBoxDirections.Controls.Add(Me.Z_UpCheckBox)
        Me.GroupBoxDirections.Controls.Add(Me.RightCheckBox)
        Me.GroupBoxDirections.Controls.Add(Me.LeftCheckBox)
        Me.GroupBoxDirections.Controls.Add(Me.DownCheckBox)
        Me.GroupBoxDirections.Controls.Add(Me.UpCheckBox)
        Me.GroupBoxDirections.Location = New System.Drawing.Point(157, 19)
        Me.GroupBoxDirections.Name = "GroupBoxDirections"
        Me.GroupBoxDirections.Size = New System.Drawing.Size(229, 86)
        Me.GroupBoxDirections.TabIndex = 7
        Me.GroupBoxDirections.TabStop = False
        Me.GroupBoxDirections.Text = "Raytrace Directions"
        '
        'Z_DnCheckBox
        '
        Me.Z_DnCheckBox.AutoSize = True
        Me.Z_DnCheckBox.Location = New System.Drawing.Point(131, 50)
        Me.Z_DnCheckBox.Name = "Z_DnCheckBox"
        Me.Z_DnCheckBox.Size = New System.Drawing.Size(83, 17)
        Me.Z_DnCheckBox.TabIndex = 5
        Me.Z_DnCheckBox.Text = "Floor (Z_dn)"
        Me.Z_DnCheckBox.UseVisualStyleBackColor = True
        '
        'Z_UpCheckBox
        '
        Me.Z_UpCheckBox.AutoSize = True
        Me.Z_UpCheckBox.Location = New System.Drawing.Point(131, 27)
        Me.Z_UpCheckBox.Name = "Z_UpCheckBox"
        Me.Z_UpCheckBox.Size = New System.Drawing.Size(91, 17)
        Me.Z_UpCheckBox.TabIndex = 4
        Me.Z_UpCheckBox.Text = "Ceiling (Z_up)"
        Me.Z_UpCheckBox.UseVisualStyleBackColor = True
        '
        'RightCheckBox
        '
        Me.RightCheckBox.AutoSize = True
        Me.RightCheckBox.Checked = True
        Me.RightCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.RightCheckBox.Location = New System.Drawing.Point(68, 40)
        Me.RightCheckBox.Name = "RightCheckBox"
        Me.RightCheckBox.Size = New System.Drawing.Size(51, 17)
        Me.RightCheckBox.TabIndex = 3
        Me.RightCheckBox.Text = "Right"
        Me.RightCheckBox.UseVisualStyleBackColor = True
        '
        'LeftCheckBox
        '
        Me.LeftCheckBox.AutoSize = True
        Me.LeftCheckBox.Checked = True
        Me.LeftCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.LeftCheckBox.Location = New System.Drawing.Point(18, 40)
        Me.LeftCheckBox.Name = "LeftCheckBox"
        Me.LeftCheckBox.Size = New System.Drawing.Size(44, 17)
        Me.LeftCheckBox.TabIndex = 2
        Me.LeftCheckBox.Text = "Left"
        Me.LeftCheckBox.UseVisualStyleBackColor = True
        '
        'DownCheckBox
        '
        Me.DownCheckBox.AutoSize = True
        Me.DownCheckBox.Checked = True
        Me.DownCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.DownCheckBox.Location = New System.Drawing.Point(52, 63)
        Me.DownCheckBox.Name = "DownCheckBox"
        Me.DownCheckBox.Size = New System.Drawing.Size(54, 17)
        Me.DownCheckBox.TabIndex = 1
        Me.DownCheckBox.Text = "Down"
        Me.DownCheckBox.UseVisualStyleBackColor = True
        '
        'UpCheckBox
        '
        Me.UpCheckBox.AutoSize = True
        Me.UpCheckBox.Checked = True
        Me.UpCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.UpCheckBox.Location = New System.Drawing.Point(52, 17)
        Me.UpCheckBox.Name = "UpCheckBox"
        Me.UpCheckBox.Size = New System.Drawing.Size(40, 17)
        Me.UpCheckBox.TabIndex = 0
        Me.UpCheckBox.Text = "Up"
        Me.UpCheckBox.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(43, 9)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(398, 20)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "AUTOMATIC DEVICE PLACEMENT PER SPACE"
        '
        'TextBoxDeviceSpacing
        '
        Me.TextBoxDeviceSpacing.Location = New System.Drawing.Point(124, 19)
        Me.TextBoxDeviceSpacing.Name = "TextBoxDeviceSpacing"
        Me.TextBoxDeviceSpacing.Size = New System.Drawing.Size(50, 20)
        Me.TextBoxDeviceSpacing.TabIndex = 9
        Me.TextBoxDeviceSpacing.Text = "6"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(180, 22)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(147, 13)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "feet of wall or fraction thereof."
        '
        'TextBox4
        '
        Me.TextBox4.Location = New System.Drawing.Point(413, 471)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(50, 20)
        Me.TextBox4.TabIndex = 12
        Me.TextBox4.Visible = False
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Enabled = False
        Me.Label7.Location = New System.Drawing.Point(284, 474)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(123, 13)
        Me.Label7.TabIndex = 11
        Me.Label7.Text = "Minumum wall length (ft):"
        Me.Label7.Visible = False
        '
        'TextBox5
        '
        Me.TextBox5.Enabled = False
        Me.TextBox5.Location = New System.Drawing.Point(413, 494)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New System.Drawing.Size(50, 20)
        Me.TextBox5.TabIndex = 14
        Me.TextBox5.Text = "1"
        Me.TextBox5.Visible = False
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Enabled = False
        Me.Label8.Location = New System.Drawing.Point(255, 497)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(152, 13)
        Me.Label8.TabIndex = 13
        Me.Label8.Text = "Minimum # of devices per wall:"
        Me.Label8.Visible = False
        '
        'TextBoxMinDistanceFromCorners
        '
        Me.TextBoxMinDistanceFromCorners.Location = New System.Drawing.Point(277, 50)
        Me.TextBoxMinDistanceFromCorners.Name = "TextBoxMinDistanceFromCorners"
        Me.TextBoxMinDistanceFromCorners.Size = New System.Drawing.Size(50, 20)
        Me.TextBoxMinDistanceFromCorners.TabIndex = 16
        Me.TextBoxMinDistanceFromCorners.Text = "0"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(97, 53)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(174, 13)
        Me.Label9.TabIndex = 15
        Me.Label9.Text = "Minumum distance from corners (ft):"
        '
        'GroupBoxPerimeter
        '
        Me.GroupBoxPerimeter.Controls.Add(Me.TextBoxMinDistanceFromCorners)
        Me.GroupBoxPerimeter.Controls.Add(Me.TextBoxDeviceSpacing)
        Me.GroupBoxPerimeter.Controls.Add(Me.Label2)
        Me.GroupBoxPerimeter.Controls.Add(Me.Label9)
        Me.GroupBoxPerimeter.Controls.Add(Me.Label6)
        Me.GroupBoxPerimeter.Location = New System.Drawing.Point(47, 129)
        Me.GroupBoxPerimeter.Name = "GroupBoxPerimeter"
        Me.GroupBoxPerimeter.Size = New System.Drawing.Size(339, 78)
        Me.GroupBoxPerimeter.TabIndex = 17
        Me.GroupBoxPerimeter.TabStop = False
        Me.GroupBoxPerimeter.Text = "Perimeter Options"
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(255, 592)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(73, 23)
        Me.CancelButton.TabIndex = 20
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'SelectDocButton
        '
        Me.SelectDocButton.Location = New System.Drawing.Point(155, 592)
        Me.SelectDocButton.Name = "SelectDocButton"
        Me.SelectDocButton.Size = New System.Drawing.Size(73, 23)
        Me.SelectDocButton.TabIndex = 19
        Me.SelectDocButton.Text = "OK"
        Me.SelectDocButton.UseVisualStyleBackColor = True
        '
        'DocumentListBox
        '
        Me.DocumentListBox.FormattingEnabled = True
        Me.DocumentListBox.Location = New System.Drawing.Point(100, 410)
        Me.DocumentListBox.Name = "DocumentListBox"
        Me.DocumentListBox.Size = New System.Drawing.Size(294, 147)
        Me.DocumentListBox.Sorted = True
        Me.DocumentListBox.TabIndex = 18
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(84, 394)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(230, 13)
        Me.Label10.TabIndex = 21
        Me.Label10.Text = "Select model or linked file with geometry to use."
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(42, 644)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(420, 13)
        Me.Label11.TabIndex = 17
        Me.Label11.Text = "Notes: Designed for face-based elements.  If raytracing a linked model,  elements " & _
    "will be"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(80, 657)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(344, 13)
        Me.Label12.TabIndex = 22
        Me.Label12.Text = "created at the appropriate locations, but host information will be missing."
        '
        'CategoriesComboBox
        '
        Me.CategoriesComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.CategoriesComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.CategoriesComboBox.FormattingEnabled = True
        Me.CategoriesComboBox.Location = New System.Drawing.Point(87, 19)
        Me.CategoriesComboBox.Name = "CategoriesComboBox"
        Me.CategoriesComboBox.Size = New System.Drawing.Size(345, 21)
        Me.CategoriesComboBox.Sorted = True
        Me.CategoriesComboBox.TabIndex = 24
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label13)
        Me.GroupBox3.Controls.Add(Me.CategoriesComboBox)
        Me.GroupBox3.Controls.Add(Me.FamilyTypeComboBox)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Location = New System.Drawing.Point(30, 36)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(440, 75)
        Me.GroupBox3.TabIndex = 26
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Category of Family to Create"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(20, 22)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(52, 13)
        Me.Label13.TabIndex = 25
        Me.Label13.Text = "Category:"
        '
        'WarningLabel1
        '
        Me.WarningLabel1.AutoSize = True
        Me.WarningLabel1.ForeColor = System.Drawing.Color.Red
        Me.WarningLabel1.Location = New System.Drawing.Point(74, 562)
        Me.WarningLabel1.Name = "WarningLabel1"
        Me.WarningLabel1.Size = New System.Drawing.Size(340, 13)
        Me.WarningLabel1.TabIndex = 27
        Me.WarningLabel1.Text = "Due to the instabiliity of Autodesk products, you should save your work"
        '
        'WarningLabel2
        '
        Me.WarningLabel2.AutoSize = True
        Me.WarningLabel2.ForeColor = System.Drawing.Color.Red
        Me.WarningLabel2.Location = New System.Drawing.Point(74, 576)
        Me.WarningLabel2.Name = "WarningLabel2"
        Me.WarningLabel2.Size = New System.Drawing.Size(176, 13)
        Me.WarningLabel2.TabIndex = 28
        Me.WarningLabel2.Text = "before running this or any other tool."
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.RadioButtonPerimeter)
        Me.GroupBox5.Controls.Add(Me.RadioButtonDirection)
        Me.GroupBox5.Controls.Add(Me.GroupBoxPerimeter)
        Me.GroupBox5.Controls.Add(Me.GroupBoxDirections)
        Me.GroupBox5.Location = New System.Drawing.Point(50, 174)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(398, 217)
        Me.GroupBox5.TabIndex = 29
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Placement Options"
        '
        'RadioButtonPerimeter
        '
        Me.RadioButtonPerimeter.AutoSize = True
        Me.RadioButtonPerimeter.Checked = True
        Me.RadioButtonPerimeter.Location = New System.Drawing.Point(19, 106)
        Me.RadioButtonPerimeter.Name = "RadioButtonPerimeter"
        Me.RadioButtonPerimeter.Size = New System.Drawing.Size(122, 17)
        Me.RadioButtonPerimeter.TabIndex = 19
        Me.RadioButtonPerimeter.TabStop = True
        Me.RadioButtonPerimeter.Text = "Perimeter Placement"
        Me.RadioButtonPerimeter.UseVisualStyleBackColor = True
        '
        'RadioButtonDirection
        '
        Me.RadioButtonDirection.AutoSize = True
        Me.RadioButtonDirection.Location = New System.Drawing.Point(19, 19)
        Me.RadioButtonDirection.Name = "RadioButtonDirection"
        Me.RadioButtonDirection.Size = New System.Drawing.Size(128, 17)
        Me.RadioButtonDirection.TabIndex = 18
        Me.RadioButtonDirection.Text = "Directional Placement"
        Me.RadioButtonDirection.UseVisualStyleBackColor = True
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(64, 629)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(350, 10)
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar1.TabIndex = 30
        Me.ProgressBar1.Visible = False
        '
        'LabelProgress
        '
        Me.LabelProgress.AutoSize = True
        Me.LabelProgress.Location = New System.Drawing.Point(63, 614)
        Me.LabelProgress.Name = "LabelProgress"
        Me.LabelProgress.Size = New System.Drawing.Size(68, 13)
        Me.LabelProgress.TabIndex = 31
        Me.LabelProgress.Text = "Calculating..."
        Me.LabelProgress.Visible = False
        '
        'RayTraceElementCreator
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(500, 679)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.SelectDocButton)
        Me.Controls.Add(Me.LabelProgress)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.TextBox4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.WarningLabel2)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.TextBox5)
        Me.Controls.Add(Me.MountingHeightBox)
        Me.Controls.Add(Me.HorizOffsetBox)
        Me.Controls.Add(Me.WarningLabel1)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.DocumentListBox)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label5)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "RayTraceElementCreator"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Ray Cast Element Creator"
        Me.GroupBoxDirections.ResumeLayout(False)
        Me.GroupBoxDirections.PerformLayout()
        Me.GroupBoxPerimeter.ResumeLayout(False)
        Me.GroupBoxPerimeter.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FamilyTypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents MountingHeightBox As System.Windows.Forms.TextBox
    Friend WithEvents HorizOffsetBox As System.Windows.Forms.TextBox
    Friend WithEvents GroupBoxDirections As System.Windows.Forms.GroupBox
    Friend WithEvents RightCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents LeftCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents DownCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents UpCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TextBoxDeviceSpacing As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TextBoxMinDistanceFromCorners As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents GroupBoxPerimeter As System.Windows.Forms.GroupBox
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents SelectDocButton As System.Windows.Forms.Button
    Friend WithEvents DocumentListBox As System.Windows.Forms.ListBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents CategoriesComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Z_DnCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Z_UpCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents WarningLabel1 As System.Windows.Forms.Label
    Friend WithEvents WarningLabel2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButtonPerimeter As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonDirection As System.Windows.Forms.RadioButton
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents LabelProgress As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
End Class
