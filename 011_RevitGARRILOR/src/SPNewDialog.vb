''' <summary>
''' Asks for a new shared parameter for the Parameter Scheduler: name, data type (PSched2 fills
''' DataTypeComboBox), shared parameter group and instance or type. OK with a name and a data type puts
''' it in CreatedSP (no GUID yet: it gets one when exported); Cancel leaves CreatedSP.Name Nothing.
''' </summary>
Public Class SPNewDialog
    Inherits System.Windows.Forms.Form

    Public NameTextBox As New TextBox
    Public DataTypeComboBox As New ComboBox
    Public GroupNameTextBox As New TextBox
    Public InstanceTypeComboBox As New ComboBox
    Public WithEvents OKButton As New Button
    Public WithEvents CancelFormButton As New Button
    Public CreatedSP As PSched2.ParameterInfo

    Public Sub New()
        Me.Text = "New Shared Parameter"
        Me.ClientSize = New Size(340, 180)
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MinimizeBox = False
        Me.MaximizeBox = False
        Me.ShowInTaskbar = False
        Dim y = 10
        ' Casting each box to Control gives the four anonymous objects identical property types,
        ' so they share one anonymous type and the array literal can infer a single element type.
        For Each pair In {New With {.Label = "Name:", .Box = CType(NameTextBox, Control)}, New With {.Label = "Data type:", .Box = CType(DataTypeComboBox, Control)},
                          New With {.Label = "Group:", .Box = CType(GroupNameTextBox, Control)}, New With {.Label = "Instance or type:", .Box = CType(InstanceTypeComboBox, Control)}}
            Dim l As New Label With {.Text = pair.Label}
            l.SetBounds(10, y + 3, 110, 18)
            pair.Box.SetBounds(120, y, 210, 21)
            Me.Controls.AddRange({l, pair.Box})
            y += 30
        Next
        ' With DropDownList, Text is either a listed item or "", so the check in OKButton_Click
        ' finds out whether a data type was picked.
        DataTypeComboBox.DropDownStyle = ComboBoxStyle.DropDownList
        InstanceTypeComboBox.DropDownStyle = ComboBoxStyle.DropDownList
        InstanceTypeComboBox.Items.AddRange({"Instance", "Type"})
        ' Index 0 is selected at the start, so the instance-or-type choice always has a value.
        InstanceTypeComboBox.SelectedIndex = 0
        GroupNameTextBox.Text = "Exported Parameters"
        OKButton.Text = "OK"
        OKButton.SetBounds(174, 145, 75, 25)
        CancelFormButton.Text = "Cancel"
        CancelFormButton.SetBounds(255, 145, 75, 25)
        ' OK has no DialogResult of its own: the form stays open until OKButton_Click sets one,
        ' and Enter (AcceptButton) runs that same check.
        CancelFormButton.DialogResult = DialogResult.Cancel
        Me.Controls.AddRange({OKButton, CancelFormButton})
        Me.AcceptButton = OKButton
        Me.CancelButton = CancelFormButton
    End Sub

    Private Sub OKButton_Click(sender As Object, e As EventArgs) Handles OKButton.Click
        ' The name is trimmed first, so a name made only of spaces counts as empty. The group name
        ' is not checked and may be empty.
        If NameTextBox.Text.Trim = "" Or DataTypeComboBox.Text = "" Then
            MsgBox("Enter a name and choose a data type.", , "New Shared Parameter")
            Exit Sub
        End If
        CreatedSP = New PSched2.ParameterInfo With {.Name = NameTextBox.Text.Trim, .DataType = DataTypeComboBox.Text, .GUID = "",
            .GroupName = GroupNameTextBox.Text.Trim, .InstanceOrType = InstanceTypeComboBox.Text, .GroupUnder = "DATA", .Source = "New",
            .TemplateName = "", .GroupNumber = "", .Visible = "1", .ParamToReplace = "", .MapToElecConnector = "0", .Data = "", .Formula = "",
            .SortOrder = "", .Tooltip = ""}
        ' Setting DialogResult closes the modal form, and ShowDialog returns OK.
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
