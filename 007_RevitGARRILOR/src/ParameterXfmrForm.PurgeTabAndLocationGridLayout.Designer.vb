Imports System.IO
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Events
Imports Autodesk.Revit.DB.Events
Imports System.Windows.Forms
Imports System.Windows

Partial Public Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart4()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ParameterXfmrForm))
        GroupBoxPerimeter.Controls.Add(ComboBoxIntervalUnits)
        GroupBoxPerimeter.Controls.Add(LabelAlongPath2)
        GroupBoxPerimeter.Controls.Add(TextBoxMinDistanceFromCorners)
        GroupBoxPerimeter.Location = New System.Drawing.Point(292, 128)
        GroupBoxPerimeter.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        GroupBoxPerimeter.Name = "GroupBoxPerimeter"
        GroupBoxPerimeter.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        GroupBoxPerimeter.Size = New System.Drawing.Size(275, 162)
        GroupBoxPerimeter.TabIndex = 17
        GroupBoxPerimeter.TabStop = False
        GroupBoxPerimeter.Text = "Generate Locations for Paths/Perimeter"
        '
        'ComboBoxFromCornerUnits
        '
        ComboBoxFromCornerUnits.FormattingEnabled = True
        ComboBoxFromCornerUnits.Items.AddRange(New Object() {"ft", "in", "m", "mm"})
        ComboBoxFromCornerUnits.Location = New System.Drawing.Point(74, 82)
        ComboBoxFromCornerUnits.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        ComboBoxFromCornerUnits.Name = "ComboBoxFromCornerUnits"
        ComboBoxFromCornerUnits.Size = New System.Drawing.Size(53, 23)
        ComboBoxFromCornerUnits.TabIndex = 21
        ComboBoxFromCornerUnits.Text = "ft"
        '
        'CheckBoxAlongPath
        '
        CheckBoxAlongPath.AutoSize = True
        CheckBoxAlongPath.Checked = True
        CheckBoxAlongPath.CheckState = System.Windows.Forms.CheckState.Checked
        CheckBoxAlongPath.Location = New System.Drawing.Point(12, 27)
        CheckBoxAlongPath.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        CheckBoxAlongPath.Name = "CheckBoxAlongPath"
        CheckBoxAlongPath.Size = New System.Drawing.Size(122, 19)
        CheckBoxAlongPath.TabIndex = 0
        CheckBoxAlongPath.Text = "Along Lines/Paths"
        CheckBoxAlongPath.UseVisualStyleBackColor = True
        '
        'CheckBoxAtPatheEnd
        '
        CheckBoxAtPatheEnd.AutoSize = True
        CheckBoxAtPatheEnd.Location = New System.Drawing.Point(134, 113)
        CheckBoxAtPatheEnd.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        CheckBoxAtPatheEnd.Name = "CheckBoxAtPatheEnd"
        CheckBoxAtPatheEnd.Size = New System.Drawing.Size(88, 19)
        CheckBoxAtPatheEnd.TabIndex = 2
        CheckBoxAtPatheEnd.Text = "At Path End"
        CheckBoxAtPatheEnd.UseVisualStyleBackColor = True
        '
        'TextBoxDeviceSpacing
        '
        TextBoxDeviceSpacing.Location = New System.Drawing.Point(78, 52)
        TextBoxDeviceSpacing.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        TextBoxDeviceSpacing.Name = "TextBoxDeviceSpacing"
        TextBoxDeviceSpacing.Size = New System.Drawing.Size(41, 23)
        TextBoxDeviceSpacing.TabIndex = 9
        TextBoxDeviceSpacing.Text = "6"
        '
        'CheckBoxAtPathStart
        '
        CheckBoxAtPathStart.AutoSize = True
        CheckBoxAtPathStart.Location = New System.Drawing.Point(12, 113)
        CheckBoxAtPathStart.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        CheckBoxAtPathStart.Name = "CheckBoxAtPathStart"
        CheckBoxAtPathStart.Size = New System.Drawing.Size(92, 19)
        CheckBoxAtPathStart.TabIndex = 1
        CheckBoxAtPathStart.Text = "At Path Start"
        CheckBoxAtPathStart.UseVisualStyleBackColor = True
        '
        'LabelAlongPath1
        '
        LabelAlongPath1.AutoSize = True
        LabelAlongPath1.Location = New System.Drawing.Point(27, 55)
        LabelAlongPath1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        LabelAlongPath1.Name = "LabelAlongPath1"
        LabelAlongPath1.Size = New System.Drawing.Size(35, 15)
        LabelAlongPath1.TabIndex = 2
        LabelAlongPath1.Text = "Every"
        '
        'ComboBoxIntervalUnits
        '
        ComboBoxIntervalUnits.FormattingEnabled = True
        ComboBoxIntervalUnits.Items.AddRange(New Object() {"ft", "in", "m", "mm"})
        ComboBoxIntervalUnits.Location = New System.Drawing.Point(127, 52)
        ComboBoxIntervalUnits.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        ComboBoxIntervalUnits.Name = "ComboBoxIntervalUnits"
        ComboBoxIntervalUnits.Size = New System.Drawing.Size(53, 23)
        ComboBoxIntervalUnits.TabIndex = 20
        ComboBoxIntervalUnits.Text = "ft"
        '
        'LabelAlongPath2
        '
        LabelAlongPath2.AutoSize = True
        LabelAlongPath2.Location = New System.Drawing.Point(134, 85)
        LabelAlongPath2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        LabelAlongPath2.Name = "LabelAlongPath2"
        LabelAlongPath2.Size = New System.Drawing.Size(75, 15)
        LabelAlongPath2.TabIndex = 15
        LabelAlongPath2.Text = "from corners"
        '
        'TextBoxMinDistanceFromCorners
        '
        TextBoxMinDistanceFromCorners.Location = New System.Drawing.Point(30, 82)
        TextBoxMinDistanceFromCorners.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        TextBoxMinDistanceFromCorners.Name = "TextBoxMinDistanceFromCorners"
        TextBoxMinDistanceFromCorners.Size = New System.Drawing.Size(35, 23)
        TextBoxMinDistanceFromCorners.TabIndex = 16
        TextBoxMinDistanceFromCorners.Text = "0"
        '
        'TabPage4
        '
        TabPage4.BackColor = System.Drawing.Color.White
        TabPage4.Controls.Add(ClashViewButton)
        TabPage4.Controls.Add(ModelExportButton)
        TabPage4.Controls.Add(GroupBox4)
        TabPage4.Controls.Add(GroupBox3)
        TabPage4.Controls.Add(AdditionalProgressLabel)
        TabPage4.Controls.Add(AdditionalToolsCancelButton)
        TabPage4.Controls.Add(AdditionalToolsProgressBar)
        TabPage4.Controls.Add(ListOfRevisedSheetsButton)
        TabPage4.Location = New System.Drawing.Point(4, 24)
        TabPage4.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        TabPage4.Name = "TabPage4"
        TabPage4.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        TabPage4.Size = New System.Drawing.Size(575, 676)
        TabPage4.TabIndex = 3
        TabPage4.Text = "PURGE TOOLS"
        '
        'ClashViewButton
        '
        ClashViewButton.Location = New System.Drawing.Point(71, 387)
        ClashViewButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        ClashViewButton.Name = "ClashViewButton"
        ClashViewButton.Size = New System.Drawing.Size(240, 27)
        ClashViewButton.TabIndex = 56
        ClashViewButton.Text = "Clash Current View"
        ClashViewButton.UseVisualStyleBackColor = True
        ClashViewButton.Visible = False
        '
        'ModelExportButton
        '
        ModelExportButton.Anchor = CType(AnchorStyles.Top Or AnchorStyles.Right, AnchorStyles)
        ModelExportButton.Location = New System.Drawing.Point(402, 16)
        ModelExportButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        ModelExportButton.Name = "ModelExportButton"
        ModelExportButton.Size = New System.Drawing.Size(150, 27)
        ModelExportButton.TabIndex = 55
        ModelExportButton.Text = "Model Export Tool"
        ModelExportButton.UseVisualStyleBackColor = True
        ModelExportButton.Visible = False
        '
        'GroupBox4
        '
        GroupBox4.Controls.Add(SelectAllButton)
        GroupBox4.Controls.Add(SelectNoneButton)
        GroupBox4.Controls.Add(PurgeButton)
        GroupBox4.Controls.Add(PurgeItemsListBox)
        GroupBox4.Location = New System.Drawing.Point(22, 16)
        GroupBox4.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        GroupBox4.Name = "GroupBox4"
        GroupBox4.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        GroupBox4.Size = New System.Drawing.Size(310, 359)
        GroupBox4.TabIndex = 53
        GroupBox4.TabStop = False
        GroupBox4.Text = "Model Clean/Purge"
        '
        'SelectAllButton
        '
        SelectAllButton.Location = New System.Drawing.Point(10, 22)
        SelectAllButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        SelectAllButton.Name = "SelectAllButton"
        SelectAllButton.Size = New System.Drawing.Size(122, 27)
        SelectAllButton.TabIndex = 55
        SelectAllButton.Text = "Check All"
        SelectAllButton.UseVisualStyleBackColor = True
        '
        'SelectNoneButton
        '
        SelectNoneButton.Location = New System.Drawing.Point(163, 22)
        SelectNoneButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        SelectNoneButton.Name = "SelectNoneButton"
        SelectNoneButton.Size = New System.Drawing.Size(126, 27)
        SelectNoneButton.TabIndex = 54
        SelectNoneButton.Text = "Check None"
        SelectNoneButton.UseVisualStyleBackColor = True
        '
        'PurgeButton
        '
        PurgeButton.Location = New System.Drawing.Point(49, 325)
        PurgeButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        PurgeButton.Name = "PurgeButton"
        PurgeButton.Size = New System.Drawing.Size(240, 27)
        PurgeButton.TabIndex = 53
        PurgeButton.Text = "Purge Selected Categories"
        ToolTip1.SetToolTip(PurgeButton, "This tool is not the same as the built in Purge command in Revit.  This tool does" &
        " not remove system, annotation, or embedded families.")
        PurgeButton.UseVisualStyleBackColor = True
        '
        'PurgeItemsListBox
        '
        PurgeItemsListBox.CheckOnClick = True
        PurgeItemsListBox.FormattingEnabled = True
        PurgeItemsListBox.Items.AddRange(New Object() {"3D Views (except default)", "All Section Views", "CAD Links", "Drafting Views", "DWF Links", "Elevation Views", "Legends", "Revit Links", "Schedules", "Sheets", "Unreferenced Section Views", "Unused Families", "Unused Groups"})
        PurgeItemsListBox.Location = New System.Drawing.Point(10, 54)
        PurgeItemsListBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        PurgeItemsListBox.Name = "PurgeItemsListBox"
        PurgeItemsListBox.Size = New System.Drawing.Size(278, 202)
        PurgeItemsListBox.Sorted = True
        PurgeItemsListBox.TabIndex = 52
        '
        'GroupBox3
        '
        GroupBox3.Controls.Add(ParallelProcessesCountTextBox)
        GroupBox3.Controls.Add(Label6)
        GroupBox3.Location = New System.Drawing.Point(22, 420)
        GroupBox3.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        GroupBox3.Name = "GroupBox3"
        GroupBox3.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        GroupBox3.Size = New System.Drawing.Size(496, 66)
        GroupBox3.TabIndex = 51
        GroupBox3.TabStop = False
        GroupBox3.Text = "Options"
        GroupBox3.Visible = False
        '
        'ParallelProcessesCountTextBox
        '
        ParallelProcessesCountTextBox.Location = New System.Drawing.Point(300, 30)
        ParallelProcessesCountTextBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        ParallelProcessesCountTextBox.Name = "ParallelProcessesCountTextBox"
        ParallelProcessesCountTextBox.Size = New System.Drawing.Size(56, 23)
        ParallelProcessesCountTextBox.TabIndex = 49
        ParallelProcessesCountTextBox.Text = "4"
        ParallelProcessesCountTextBox.Visible = False
        '
        'Label6
        '
        Label6.AutoSize = True
        Label6.Location = New System.Drawing.Point(7, 33)
        Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Label6.Name = "Label6"
        Label6.Size = New System.Drawing.Size(274, 15)
        Label6.TabIndex = 50
        Label6.Text = "Max hyper-threading parallel processes for exports"
        Label6.Visible = False
        '
        'AdditionalProgressLabel
        '
        AdditionalProgressLabel.AutoSize = True
        AdditionalProgressLabel.Location = New System.Drawing.Point(8, 502)
        AdditionalProgressLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        AdditionalProgressLabel.Name = "AdditionalProgressLabel"
        AdditionalProgressLabel.Size = New System.Drawing.Size(116, 15)
        AdditionalProgressLabel.TabIndex = 48
        AdditionalProgressLabel.Text = "Processing Revisions"
        AdditionalProgressLabel.Visible = False
        '
        'AdditionalToolsCancelButton
        '
        AdditionalToolsCancelButton.Location = New System.Drawing.Point(472, 519)
        AdditionalToolsCancelButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        AdditionalToolsCancelButton.Name = "AdditionalToolsCancelButton"
        AdditionalToolsCancelButton.Size = New System.Drawing.Size(59, 27)
        AdditionalToolsCancelButton.TabIndex = 47
        AdditionalToolsCancelButton.Text = "Cancel"
        AdditionalToolsCancelButton.UseVisualStyleBackColor = True
        AdditionalToolsCancelButton.Visible = False
        '
        'AdditionalToolsProgressBar
        '
        AdditionalToolsProgressBar.Anchor = CType((AnchorStyles.Bottom Or AnchorStyles.Left), AnchorStyles)
        AdditionalToolsProgressBar.Location = New System.Drawing.Point(7, 524)
        AdditionalToolsProgressBar.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        AdditionalToolsProgressBar.Name = "AdditionalToolsProgressBar"
        AdditionalToolsProgressBar.Size = New System.Drawing.Size(458, 16)
        AdditionalToolsProgressBar.Style = ProgressBarStyle.Continuous
        AdditionalToolsProgressBar.TabIndex = 46
        AdditionalToolsProgressBar.Visible = False
        '
        'ListOfRevisedSheetsButton
        '
        ListOfRevisedSheetsButton.Location = New System.Drawing.Point(503, 126)
        ListOfRevisedSheetsButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        ListOfRevisedSheetsButton.Name = "ListOfRevisedSheetsButton"
        ListOfRevisedSheetsButton.Size = New System.Drawing.Size(34, 27)
        ListOfRevisedSheetsButton.TabIndex = 0
        ListOfRevisedSheetsButton.Text = "List of Sheets with Revisions"
        ToolTip1.SetToolTip(ListOfRevisedSheetsButton, "Create a list in Excel of all revised sheets including revision information (REVI" &
        "SION CLOUDS ONLY, NOT MANUALLY APPLIED REVISION LISTS).")
        ListOfRevisedSheetsButton.UseVisualStyleBackColor = True
        ListOfRevisedSheetsButton.Visible = False
        '
        'ButtonExportLocations
        '
        ButtonExportLocations.Anchor = CType((AnchorStyles.Bottom Or AnchorStyles.Right), AnchorStyles)
        ButtonExportLocations.Location = New System.Drawing.Point(768, 727)
        ButtonExportLocations.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        ButtonExportLocations.Name = "ButtonExportLocations"
        ButtonExportLocations.Size = New System.Drawing.Size(138, 27)
        ButtonExportLocations.TabIndex = 21
        ButtonExportLocations.Text = "Export Locations"
        ButtonExportLocations.UseVisualStyleBackColor = True
        ButtonExportLocations.Visible = False
        '
        'ButtonImportLocations
        '
        ButtonImportLocations.Anchor = CType((AnchorStyles.Bottom Or AnchorStyles.Right), AnchorStyles)
        ButtonImportLocations.Location = New System.Drawing.Point(622, 727)
        ButtonImportLocations.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        ButtonImportLocations.Name = "ButtonImportLocations"
        ButtonImportLocations.Size = New System.Drawing.Size(138, 27)
        ButtonImportLocations.TabIndex = 20
        ButtonImportLocations.Text = "Import Locations"
        ButtonImportLocations.UseVisualStyleBackColor = True
        ButtonImportLocations.Visible = False
        '
        'FinishedLabel
        '
        FinishedLabel.Anchor = CType((AnchorStyles.Bottom Or AnchorStyles.Left), AnchorStyles)
        FinishedLabel.AutoSize = True
        FinishedLabel.BackColor = System.Drawing.Color.Transparent
        FinishedLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        FinishedLabel.ForeColor = System.Drawing.Color.Red
        FinishedLabel.Location = New System.Drawing.Point(28, 758)
        FinishedLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        FinishedLabel.Name = "FinishedLabel"
        FinishedLabel.Size = New System.Drawing.Size(58, 13)
        FinishedLabel.TabIndex = 46
        FinishedLabel.Text = "Finished!"
        FinishedLabel.Visible = False
        '
        'ExcelCancelButton
        '
        ExcelCancelButton.Anchor = CType((AnchorStyles.Bottom Or AnchorStyles.Left), AnchorStyles)
        ExcelCancelButton.Location = New System.Drawing.Point(515, 773)
        ExcelCancelButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        ExcelCancelButton.Name = "ExcelCancelButton"
        ExcelCancelButton.Size = New System.Drawing.Size(89, 27)
        ExcelCancelButton.TabIndex = 45
        ExcelCancelButton.Text = "Cancel"
        ExcelCancelButton.UseVisualStyleBackColor = True
        ExcelCancelButton.Visible = False
        '
        'ProgressBar1
        '
        ProgressBar1.Anchor = CType((AnchorStyles.Bottom Or AnchorStyles.Left), AnchorStyles)
        ProgressBar1.Location = New System.Drawing.Point(Yearnum, 779)
        ProgressBar1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        ProgressBar1.Name = "ProgressBar1"
        ProgressBar1.Size = New System.Drawing.Size(484, 16)
        ProgressBar1.Style = ProgressBarStyle.Continuous
        ProgressBar1.TabIndex = 13
        ProgressBar1.Visible = False
        '
        'ItemCountLabel
        '
        ItemCountLabel.Anchor = CType((AnchorStyles.Bottom Or AnchorStyles.Left), AnchorStyles)
        ItemCountLabel.AutoSize = True
        ItemCountLabel.Location = New System.Drawing.Point(627, 725)
        ItemCountLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        ItemCountLabel.Name = "ItemCountLabel"
        ItemCountLabel.Size = New System.Drawing.Size(170, 15)
        ItemCountLabel.TabIndex = 40
        ItemCountLabel.Text = "0 Elements in Filtered Selection"
        '
        'ToolTip1
        '
        ToolTip1.AutoPopDelay = 7000
        ToolTip1.InitialDelay = 500
        ToolTip1.ReshowDelay = 100
        ToolTip1.Tag = ""
        '
        'LanguageOptionsButton
        '
        LanguageOptionsButton.Anchor = CType((AnchorStyles.Top Or AnchorStyles.Right), AnchorStyles)
        LanguageOptionsButton.BackgroundImageLayout = ImageLayout.Stretch
        LanguageOptionsButton.FlatStyle = FlatStyle.Popup
        LanguageOptionsButton.ForeColor = System.Drawing.Color.Black
        LanguageOptionsButton.Location = New System.Drawing.Point(966, 6)
        LanguageOptionsButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        LanguageOptionsButton.Name = "LanguageOptionsButton"
        LanguageOptionsButton.Size = New System.Drawing.Size(128, 31)
        LanguageOptionsButton.TabIndex = 70
        LanguageOptionsButton.Text = "Language Options"
        ToolTip1.SetToolTip(LanguageOptionsButton, "Language Options")
        LanguageOptionsButton.UseVisualStyleBackColor = True
        '
        'ButtonCheckAll
        '
        ButtonCheckAll.Anchor = CType((AnchorStyles.Top Or AnchorStyles.Right), AnchorStyles)
        ButtonCheckAll.Location = New System.Drawing.Point(874, 44)
        ButtonCheckAll.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        ButtonCheckAll.Name = "ButtonCheckAll"
        ButtonCheckAll.Size = New System.Drawing.Size(106, 27)
        ButtonCheckAll.TabIndex = 74
        ButtonCheckAll.Text = "Check All"
        ToolTip1.SetToolTip(ButtonCheckAll, "Creates selection that only includes the families and types selected in the list " &
        "above.  A quick way to isolate desired families or types.")
        ButtonCheckAll.UseVisualStyleBackColor = True
        '
        'ButtonCheckNone
        '
        ButtonCheckNone.Anchor = CType((AnchorStyles.Top Or AnchorStyles.Right), AnchorStyles)
        ButtonCheckNone.Location = New System.Drawing.Point(987, 44)
        ButtonCheckNone.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        ButtonCheckNone.Name = "ButtonCheckNone"
        ButtonCheckNone.Size = New System.Drawing.Size(106, 27)
        ButtonCheckNone.TabIndex = 75
        ButtonCheckNone.Text = "Check None"
        ToolTip1.SetToolTip(ButtonCheckNone, "Creates selection that only includes the families and types selected in the list " &
        "above.  A quick way to isolate desired families or types.")
        ButtonCheckNone.UseVisualStyleBackColor = True
        '
        'ButtonCoordintateIn3D
        '
        ButtonCoordintateIn3D.Anchor = CType((AnchorStyles.Bottom Or AnchorStyles.Right), AnchorStyles)
        ButtonCoordintateIn3D.Location = New System.Drawing.Point(912, 760)
        ButtonCoordintateIn3D.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        ButtonCoordintateIn3D.Name = "ButtonCoordintateIn3D"
        ButtonCoordintateIn3D.Size = New System.Drawing.Size(181, 27)
        ButtonCoordintateIn3D.TabIndex = 78
        ButtonCoordintateIn3D.Text = "Coordinate in 3D View"
        ToolTip1.SetToolTip(ButtonCoordintateIn3D, "Create a new 3D view with the currently filtered elements bold and red in the view" &
        " with other categories transparent.")
        ButtonCoordintateIn3D.UseVisualStyleBackColor = True
        '
        'CheckClashesButton
        '
        CheckClashesButton.Anchor = CType((AnchorStyles.Bottom Or AnchorStyles.Right), AnchorStyles)
        CheckClashesButton.Location = New System.Drawing.Point(622, 760)
        CheckClashesButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        CheckClashesButton.Name = "CheckClashesButton"
        CheckClashesButton.Size = New System.Drawing.Size(181, 27)
        CheckClashesButton.TabIndex = 79
        CheckClashesButton.Text = "Find Clashing Elements ..."
        ToolTip1.SetToolTip(CheckClashesButton, "Find all clashing elements in current model that cross through the currently filte" &
        "red elements and display in a 3D view.")
        CheckClashesButton.UseVisualStyleBackColor = True
        '
        'ViewUserGuideButton
        '
        ViewUserGuideButton.FlatAppearance.BorderSize = 3
        ViewUserGuideButton.FlatStyle = FlatStyle.Flat
        ViewUserGuideButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        ViewUserGuideButton.ForeColor = System.Drawing.Color.Blue
        ViewUserGuideButton.Location = New System.Drawing.Point(452, 6)
        ViewUserGuideButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        ViewUserGuideButton.Name = "ViewUserGuideButton"
        ViewUserGuideButton.Size = New System.Drawing.Size(152, 31)
        ViewUserGuideButton.TabIndex = 41
        ViewUserGuideButton.Text = "USER GUIDE"
        ViewUserGuideButton.UseVisualStyleBackColor = True
        ViewUserGuideButton.Visible = False
        '
        'DataGridViewLocations
        '
        DataGridViewLocations.AllowUserToAddRows = False
        DataGridViewLocations.Anchor = CType((((AnchorStyles.Top Or AnchorStyles.Bottom) Or AnchorStyles.Left) Or AnchorStyles.Right), AnchorStyles)
        DataGridViewLocations.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        DataGridViewLocations.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        DataGridViewLocations.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewLocations.Columns.AddRange(New DataGridViewColumn() {LocationType, SourceElement, StartPoint, EndPoint, Rotation, CenterPoint, StartTangent, EndTangent, CurvePointsList, Radius, EllipseRadiusX, EllipseRadiusY, SourceDocument})
        DataGridViewLocations.EditMode = DataGridViewEditMode.EditOnEnter
        DataGridViewLocations.Location = New System.Drawing.Point(622, 75)
        DataGridViewLocations.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        DataGridViewLocations.Name = "DataGridViewLocations"
        DataGridViewLocations.RowHeadersWidth = Yearnum
        DataGridViewLocations.Size = New System.Drawing.Size(472, 645)
        DataGridViewLocations.TabIndex = 71
        DataGridViewLocations.Visible = False
        '
        'LocationType
        '
        LocationType.FlatStyle = FlatStyle.Flat
        LocationType.HeaderText = "Location Type"
        LocationType.Items.AddRange(New Object() {"POINT", "LINE", "ARC", "ELLIPTICAL ARC", "CIRCLE", "ELLIPSE", "NURB SPLINE", "HERMITE SPLINE", "UNKNOWN"})
        LocationType.Name = "LocationType"
        LocationType.ReadOnly = True
        LocationType.SortMode = DataGridViewColumnSortMode.Automatic
        LocationType.Width = 97
        '
        'SourceElement
        '
        SourceElement.HeaderText = "Source Element"
        SourceElement.Name = "SourceElement"
        SourceElement.ReadOnly = True
        SourceElement.Width = 105
        '
        'StartPoint
        '
        StartPoint.HeaderText = "Start Point"
        StartPoint.Name = "StartPoint"
        StartPoint.ReadOnly = True
        StartPoint.Width = 80
        '
        'EndPoint
        '
        EndPoint.HeaderText = "End Point"
        EndPoint.Name = "EndPoint"
        EndPoint.ReadOnly = True
        EndPoint.Width = 77
        '
        'Rotation
        '
        Rotation.HeaderText = "Rotation"
        Rotation.Name = "Rotation"
        Rotation.ReadOnly = True
        Rotation.Width = 77
        '
        'CenterPoint
        '
        CenterPoint.HeaderText = "Center Point"
        CenterPoint.Name = "CenterPoint"
        CenterPoint.ReadOnly = True
        CenterPoint.Width = 90
        '
        'StartTangent
        '
        StartTangent.HeaderText = "Start Tangent"
        StartTangent.Name = "StartTangent"
        StartTangent.ReadOnly = True
        StartTangent.Width = 93
        '
        'EndTangent
        '
        EndTangent.HeaderText = "End Tangent"
        EndTangent.Name = "EndTangent"
        EndTangent.ReadOnly = True
        EndTangent.Width = 89
        '
        'CurvePointsList
        '
        CurvePointsList.HeaderText = "Curve Points List"
        CurvePointsList.Name = "CurvePointsList"
        CurvePointsList.ReadOnly = True
        CurvePointsList.Width = 94
        '
        'Radius
        '
        Radius.HeaderText = "Radius"
        Radius.Name = "Radius"
        Radius.ReadOnly = True
        Radius.Width = 67
        '
        'EllipseRadiusX
        '
        EllipseRadiusX.HeaderText = "Ellipse RadiusX"
        EllipseRadiusX.Name = "EllipseRadiusX"
        EllipseRadiusX.ReadOnly = True
        EllipseRadiusX.Width = 101
        '
        'EllipseRadiusY
        '
        EllipseRadiusY.HeaderText = "Ellipse RadiusY"
        EllipseRadiusY.Name = "EllipseRadiusY"
        EllipseRadiusY.ReadOnly = True
        EllipseRadiusY.Width = 101
        '
        'SourceDocument
        '
        SourceDocument.HeaderText = "Source Document"
        SourceDocument.Name = "SourceDocument"
        SourceDocument.ReadOnly = True
        SourceDocument.Width = 116
        '
        'LabelLocations
        '
        LabelLocations.AutoSize = True
        LabelLocations.Location = New System.Drawing.Point(622, 53)
        LabelLocations.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        LabelLocations.Name = "LabelLocations"
        LabelLocations.Size = New System.Drawing.Size(160, 15)
        LabelLocations.TabIndex = 72
        LabelLocations.Text = "Locations to Create Elements"
        LabelLocations.Visible = False
        '
        'TreeViewFamilyAndTypes
        '
        TreeViewFamilyAndTypes.Anchor = CType((((AnchorStyles.Top Or AnchorStyles.Bottom) Or AnchorStyles.Left) Or AnchorStyles.Right), AnchorStyles)
        TreeViewFamilyAndTypes.CheckBoxes = True
        TreeViewFamilyAndTypes.Location = New System.Drawing.Point(622, 75)
        TreeViewFamilyAndTypes.Margin = New System.Windows.Forms.Padding(2)
        TreeViewFamilyAndTypes.Name = "TreeViewFamilyAndTypes"
        TreeViewFamilyAndTypes.Size = New System.Drawing.Size(471, 644)
        TreeViewFamilyAndTypes.TabIndex = 73
        '
        'WatchVideoButton
        '
        WatchVideoButton.FlatAppearance.BorderSize = 3
        WatchVideoButton.FlatStyle = FlatStyle.Flat
        WatchVideoButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        WatchVideoButton.ForeColor = System.Drawing.Color.Blue
        WatchVideoButton.Location = New System.Drawing.Point(622, 6)
        WatchVideoButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        WatchVideoButton.Name = "WatchVideoButton"
        WatchVideoButton.Size = New System.Drawing.Size(152, 31)
        WatchVideoButton.TabIndex = 77
        WatchVideoButton.Text = "TRAINING VIDEO"
        WatchVideoButton.UseVisualStyleBackColor = True
        '
        'ButtonColorTimer
        '
        ButtonColorTimer.Interval = 7000
        '
        'ParameterXfmrForm
        '
        AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        BackColor = System.Drawing.Color.White
        ClientSize = New System.Drawing.Size(1121, 807)
        Controls.Add(CheckClashesButton)
        Controls.Add(ButtonCoordintateIn3D)
        Controls.Add(WatchVideoButton)
        Controls.Add(ButtonCheckNone)
        Controls.Add(ButtonCheckAll)
        Controls.Add(LabelLocations)
        Controls.Add(ButtonImportLocations)
        Controls.Add(ButtonExportLocations)
        Controls.Add(LanguageOptionsButton)
        Controls.Add(ViewUserGuideButton)
        Controls.Add(FinishedLabel)
        Controls.Add(ExcelCancelButton)
        Controls.Add(ItemCountLabel)
        Controls.Add(ProgressBar1)
        Controls.Add(TabControl1)
        Controls.Add(FilterWholeSelectionButton)
        Controls.Add(RegLabel)
        Controls.Add(ItemizeTypesCheckBox)
        Controls.Add(Label2)
        Controls.Add(Label_listbox)
        Controls.Add(DataGridViewLocations)
        Controls.Add(TreeViewFamilyAndTypes)
        Controls.Add(ItemListBox)
        Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        MinimumSize = New System.Drawing.Size(1137, 846)
        Name = "ParameterXfmrForm"
        StartPosition = FormStartPosition.CenterScreen
        Text = "Model Manager / Parameter Transformer"
        TransparencyKey = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(1, Byte), Integer), CType(CType(1, Byte), Integer), CType(CType(1, Byte), Integer))
        ItemTypeGroup.ResumeLayout(False)
        ItemTypeGroup.PerformLayout()
        ParameterGroup.ResumeLayout(False)
        ParameterGroup.PerformLayout()
        ValueGroup.ResumeLayout(False)
        ValueGroup.PerformLayout()
        SequenceGroup.ResumeLayout(False)
        SequenceGroup.PerformLayout()
        SelectionGroup.ResumeLayout(False)
        SelectionGroup.PerformLayout()
        ParameterLocationGroup.ResumeLayout(False)
        ParameterLocationGroup.PerformLayout()
        FilterByParamGroupBox.ResumeLayout(False)
        FilterByParamGroupBox.PerformLayout()
        TabControl1.ResumeLayout(False)
        TabPage1.ResumeLayout(False)
        TabPage2.ResumeLayout(False)
        GroupBox9.ResumeLayout(False)
        GroupBox9.PerformLayout()
        TabPage3.ResumeLayout(False)
        GroupBox2.ResumeLayout(False)
        GroupBox2.PerformLayout()
        GroupBox1.ResumeLayout(False)
        GroupBox1.PerformLayout()
        TabPage5.ResumeLayout(False)
        GroupBox8.ResumeLayout(False)
        GroupBox8.PerformLayout()
        GroupBox7.ResumeLayout(False)
        GroupBox7.PerformLayout()
        GroupBox6.ResumeLayout(False)
        GroupBox6.PerformLayout()
        GroupBoxLocationOffset.ResumeLayout(False)
        GroupBoxLocationOffset.PerformLayout()
        GroupBox5.ResumeLayout(False)
        GroupBox5.PerformLayout()
        GroupBoxPlacementOptions.ResumeLayout(False)
        GroupBoxPlacementOptions.PerformLayout()
        GroupBoxPerimeter.ResumeLayout(False)
        GroupBoxPerimeter.PerformLayout()
        TabPage4.ResumeLayout(False)
        TabPage4.PerformLayout()
        GroupBox4.ResumeLayout(False)
        GroupBox3.ResumeLayout(False)
        GroupBox3.PerformLayout()
        CType(DataGridViewLocations, System.ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()

    End Sub

End Class
