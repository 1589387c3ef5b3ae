''' <summary>
''' Lets the user pick names from a list (view templates in ProjectSetup, views in ElementTagger).
''' The caller fills ViewTemplateListBox and may set its SelectionMode (several at once by default).
''' OK clears StatusCancel and puts the selected names in FinalListOfSelectedValues; Cancel or
''' closing the window leaves StatusCancel True.
''' </summary>
Public Class ViewTemplateSelectorForm
    Inherits System.Windows.Forms.Form

    Public WithEvents ViewTemplateListBox As New ListBox
    Public WithEvents OKButton As New Button
    Public WithEvents CancelFormButton As New Button
    Public StatusCancel As Boolean = True
    Public FinalListOfSelectedValues As New List(Of String)

    Public Sub New()
        Me.Text = "Select View Templates"
        Me.ClientSize = New Size(360, 420)
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        ViewTemplateListBox.Dock = DockStyle.Fill
        ViewTemplateListBox.SelectionMode = SelectionMode.MultiExtended
        ViewTemplateListBox.HorizontalScrollbar = True
        Dim ButtonPanel As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 34}
        CancelFormButton.Text = "Cancel"
        CancelFormButton.DialogResult = DialogResult.Cancel
        OKButton.Text = "OK"
        OKButton.DialogResult = DialogResult.OK
        ButtonPanel.Controls.Add(CancelFormButton)
        ButtonPanel.Controls.Add(OKButton)
        Me.Controls.Add(ViewTemplateListBox)
        Me.Controls.Add(ButtonPanel)
        Me.AcceptButton = OKButton
        Me.CancelButton = CancelFormButton
    End Sub

    Private Sub OKButton_Click(sender As Object, e As EventArgs) Handles OKButton.Click
        FinalListOfSelectedValues.Clear()
        For Each SelectedItem As Object In ViewTemplateListBox.SelectedItems
            FinalListOfSelectedValues.Add(SelectedItem.ToString)
        Next
        StatusCancel = False
    End Sub

End Class
