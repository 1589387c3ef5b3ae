''' <summary>
''' Lists the problems a tool met (its callers, in AddIns and ParameterXfmr, add one line per problem
''' to CircuitsListBox and show it as a dialog); OK closes it.
''' </summary>
Public Class ErrorViewer
    Inherits System.Windows.Forms.Form

    Public WithEvents CircuitsListBox As New ListBox
    Public WithEvents OKButton As New Button

    Public Sub New()
        Me.Text = "Errors"
        Me.ClientSize = New Size(520, 320)
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        CircuitsListBox.Dock = DockStyle.Fill
        CircuitsListBox.HorizontalScrollbar = True
        OKButton.Text = "OK"
        OKButton.Dock = DockStyle.Bottom
        OKButton.DialogResult = DialogResult.OK
        Me.Controls.Add(CircuitsListBox)
        Me.Controls.Add(OKButton)
        Me.AcceptButton = OKButton
    End Sub

End Class
