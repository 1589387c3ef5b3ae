<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ExportForm
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ' The controls are Public: RF Automation (ParameterXfmr) sets them before it calls RunExportTask.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.CurrentModelCheckBox = New System.Windows.Forms.CheckBox With {.Name = "CurrentModelCheckBox", .Text = "Export the current model", .Checked = True, .Location = New System.Drawing.Point(12, 12), .Size = New System.Drawing.Size(360, 20)}
        Me.LinksLabel = New System.Windows.Forms.Label With {.Name = "LinksLabel", .Text = "Revit links to export:", .Location = New System.Drawing.Point(12, 38), .Size = New System.Drawing.Size(360, 16)}
        Me.LinksCheckedListBox = New System.Windows.Forms.CheckedListBox With {.Name = "LinksCheckedListBox", .CheckOnClick = True, .Location = New System.Drawing.Point(12, 56), .Size = New System.Drawing.Size(360, 94)}
        Me.ExportRVTCheckBox = New System.Windows.Forms.CheckBox With {.Name = "ExportRVTCheckBox", .Text = "Export RVT (detached from central)", .Checked = True, .Location = New System.Drawing.Point(12, 158), .Size = New System.Drawing.Size(360, 20)}
        Me.RemoveCADLinksCheckBox = New System.Windows.Forms.CheckBox With {.Name = "RemoveCADLinksCheckBox", .Text = "Remove all CAD imports and links", .Location = New System.Drawing.Point(30, 180), .Size = New System.Drawing.Size(342, 20)}
        Me.CreateLinksSubfolderCheckBox = New System.Windows.Forms.CheckBox With {.Name = "CreateLinksSubfolderCheckBox", .Text = "Put links in a subfolder:", .Location = New System.Drawing.Point(30, 202), .Size = New System.Drawing.Size(170, 20)}
        Me.LinkSubfolderTextBox = New System.Windows.Forms.TextBox With {.Name = "LinkSubfolderTextBox", .Text = "Links", .Location = New System.Drawing.Point(200, 202), .Size = New System.Drawing.Size(172, 20)}
        Me.ExportNWCCheckBox = New System.Windows.Forms.CheckBox With {.Name = "ExportNWCCheckBox", .Text = "Export NWC", .Location = New System.Drawing.Point(390, 12), .Size = New System.Drawing.Size(360, 20)}
        Me.CoordinatesPanel = New System.Windows.Forms.Panel With {.Name = "CoordinatesPanel", .Location = New System.Drawing.Point(408, 34), .Size = New System.Drawing.Size(342, 22)}
        Me.RadioButtonSharedCoordinates = New System.Windows.Forms.RadioButton With {.Name = "RadioButtonSharedCoordinates", .Text = "Shared coordinates", .Checked = True, .Location = New System.Drawing.Point(0, 0), .Size = New System.Drawing.Size(160, 20)}
        Me.RadioButtonInternalCoordinates = New System.Windows.Forms.RadioButton With {.Name = "RadioButtonInternalCoordinates", .Text = "Internal coordinates", .Location = New System.Drawing.Point(170, 0), .Size = New System.Drawing.Size(160, 20)}
        Me.RangePanel = New System.Windows.Forms.Panel With {.Name = "RangePanel", .Location = New System.Drawing.Point(408, 58), .Size = New System.Drawing.Size(342, 22)}
        Me.WholeProjectRadioButton = New System.Windows.Forms.RadioButton With {.Name = "WholeProjectRadioButton", .Text = "Whole project", .Checked = True, .Location = New System.Drawing.Point(0, 0), .Size = New System.Drawing.Size(160, 20)}
        Me.SelectedViewsRadioButton = New System.Windows.Forms.RadioButton With {.Name = "SelectedViewsRadioButton", .Text = "Selected 3D views", .Location = New System.Drawing.Point(170, 0), .Size = New System.Drawing.Size(160, 20)}
        Me.AutoSplitLevelsCheckBox = New System.Windows.Forms.CheckBox With {.Name = "AutoSplitLevelsCheckBox", .Text = "Divide file into levels", .Location = New System.Drawing.Point(408, 82), .Size = New System.Drawing.Size(342, 20)}
        Me.ViewNamesCheckedListBox = New System.Windows.Forms.CheckedListBox With {.Name = "ViewNamesCheckedListBox", .CheckOnClick = True, .Location = New System.Drawing.Point(408, 104), .Size = New System.Drawing.Size(342, 94)}
        Me.IncludeNWCLinksCheckBox = New System.Windows.Forms.CheckBox With {.Name = "IncludeNWCLinksCheckBox", .Text = "Convert linked Revit files", .Location = New System.Drawing.Point(408, 202), .Size = New System.Drawing.Size(342, 20)}
        Me.SaveLocationLabel = New System.Windows.Forms.Label With {.Name = "SaveLocationLabel", .Text = "Save to folder:", .Location = New System.Drawing.Point(12, 238), .Size = New System.Drawing.Size(100, 20)}
        Me.SaveLocationComboBox = New System.Windows.Forms.ComboBox With {.Name = "SaveLocationComboBox", .Location = New System.Drawing.Point(112, 235), .Size = New System.Drawing.Size(560, 21)}
        Me.BrowseButton = New System.Windows.Forms.Button With {.Name = "BrowseButton", .Text = "Browse...", .Location = New System.Drawing.Point(678, 234), .Size = New System.Drawing.Size(72, 23)}
        Me.ExportButton = New System.Windows.Forms.Button With {.Name = "ExportButton", .Text = "Export", .Location = New System.Drawing.Point(594, 270), .Size = New System.Drawing.Size(75, 25)}
        Me.CancelExportButton = New System.Windows.Forms.Button With {.Name = "CancelExportButton", .Text = "Cancel", .Location = New System.Drawing.Point(675, 270), .Size = New System.Drawing.Size(75, 25), .DialogResult = System.Windows.Forms.DialogResult.Cancel}
        Me.CoordinatesPanel.Controls.AddRange({Me.RadioButtonSharedCoordinates, Me.RadioButtonInternalCoordinates})
        Me.RangePanel.Controls.AddRange({Me.WholeProjectRadioButton, Me.SelectedViewsRadioButton})
        Me.Controls.AddRange({Me.CurrentModelCheckBox, Me.LinksLabel, Me.LinksCheckedListBox, Me.ExportRVTCheckBox, Me.RemoveCADLinksCheckBox,
                              Me.CreateLinksSubfolderCheckBox, Me.LinkSubfolderTextBox, Me.ExportNWCCheckBox, Me.CoordinatesPanel, Me.RangePanel,
                              Me.AutoSplitLevelsCheckBox, Me.ViewNamesCheckedListBox, Me.IncludeNWCLinksCheckBox, Me.SaveLocationLabel,
                              Me.SaveLocationComboBox, Me.BrowseButton, Me.ExportButton, Me.CancelExportButton})
        Me.AcceptButton = Me.ExportButton
        Me.CancelButton = Me.CancelExportButton
        Me.ClientSize = New System.Drawing.Size(764, 307)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ExportForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "RVT/NWC Export"
    End Sub

    Public WithEvents CurrentModelCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents LinksLabel As System.Windows.Forms.Label
    Public WithEvents LinksCheckedListBox As System.Windows.Forms.CheckedListBox
    Public WithEvents ExportRVTCheckBox As System.Windows.Forms.CheckBox
    Public WithEvents RemoveCADLinksCheckBox As System.Windows.Forms.CheckBox
    Public WithEvents CreateLinksSubfolderCheckBox As System.Windows.Forms.CheckBox
    Public WithEvents LinkSubfolderTextBox As System.Windows.Forms.TextBox
    Public WithEvents ExportNWCCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents CoordinatesPanel As System.Windows.Forms.Panel
    Public WithEvents RadioButtonSharedCoordinates As System.Windows.Forms.RadioButton
    Public WithEvents RadioButtonInternalCoordinates As System.Windows.Forms.RadioButton
    Friend WithEvents RangePanel As System.Windows.Forms.Panel
    Public WithEvents WholeProjectRadioButton As System.Windows.Forms.RadioButton
    Public WithEvents SelectedViewsRadioButton As System.Windows.Forms.RadioButton
    Public WithEvents AutoSplitLevelsCheckBox As System.Windows.Forms.CheckBox
    Public WithEvents ViewNamesCheckedListBox As System.Windows.Forms.CheckedListBox
    Public WithEvents IncludeNWCLinksCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SaveLocationLabel As System.Windows.Forms.Label
    Public WithEvents SaveLocationComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents BrowseButton As System.Windows.Forms.Button
    Friend WithEvents ExportButton As System.Windows.Forms.Button
    Friend WithEvents CancelExportButton As System.Windows.Forms.Button
End Class
