''' <summary>
''' Asks for the name to save a template (PSched2) or preset (ProjectSetup) under: the existing
''' names are listed to pick one (to replace it) and a new one can be typed. The caller may set
''' the caption and Label1 before showing it. OK puts the name in SelectedName; Cancel, closing
''' the window or an empty name leaves it "".
''' </summary>
Public Class SPTemplateSave
    Inherits System.Windows.Forms.Form

    Public Label1 As New Label
    Public WithEvents NameComboBox As New ComboBox
    Public WithEvents OKButton As New Button
    Public WithEvents CancelFormButton As New Button
    Public SelectedName As String = ""

    Public Sub New(ByVal ListOfNames As IList(Of String))
        Me.Text = "Save As Template"
        Me.ClientSize = New Size(340, 100)
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MinimizeBox = False
        Me.MaximizeBox = False
        Me.ShowInTaskbar = False
        Label1.Text = "Select or enter a template name:"
        Label1.SetBounds(10, 10, 320, 18)
        NameComboBox.DropDownStyle = ComboBoxStyle.DropDown
        NameComboBox.SetBounds(10, 30, 320, 21)
        If ListOfNames IsNot Nothing Then NameComboBox.Items.AddRange(ListOfNames.ToArray())
        OKButton.Text = "OK"
        OKButton.SetBounds(174, 64, 75, 25)
        OKButton.DialogResult = DialogResult.OK
        CancelFormButton.Text = "Cancel"
        CancelFormButton.SetBounds(255, 64, 75, 25)
        CancelFormButton.DialogResult = DialogResult.Cancel
        Me.Controls.AddRange({Label1, NameComboBox, OKButton, CancelFormButton})
        Me.AcceptButton = OKButton
        Me.CancelButton = CancelFormButton
    End Sub

    Private Sub OKButton_Click(sender As Object, e As EventArgs) Handles OKButton.Click
        SelectedName = NameComboBox.Text.Trim
    End Sub

End Class
