''' <summary>
''' Asks how ProjectSetup duplicates the selected views: as dependents or with their detailing, and
''' the new names' find/replace, prefix and suffix. The caller sets the caption. OK clears
''' StatusCancel; Cancel or closing the window leaves it True.
''' </summary>
Public Class DuplicateViewOptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These fields change only in OKButton_Click, so after Cancel they keep these starting values,
    ''' and the four text fields start as empty strings rather than Nothing.
    ''' </summary>
    Public StatusCancel As Boolean = True
    Public AsDependent As Boolean
    Public WithDetailing As Boolean
    Public FindText As String = ""
    Public ReplaceWithText As String = ""
    Public PrefixText As String = ""
    Public SuffixText As String = ""

    ''' <summary>
    ''' The controls are public, so a caller can fill or check them before showing the dialog.
    ''' </summary>
    Public AsDependentCheckBox As New CheckBox With {.Text = "Duplicate as Dependent"}
    Public WithDetailingCheckBox As New CheckBox With {.Text = "Duplicate with Detailing"}
    Public FindTextBox As New TextBox
    Public ReplaceTextBox As New TextBox
    Public PrefixTextBox As New TextBox
    Public SuffixTextBox As New TextBox
    ''' <summary>
    ''' WithEvents is needed for the Handles clause below. Its DialogResult closes a modal dialog
    ''' once the click handler has run, so the fields are filled before ShowDialog returns.
    ''' </summary>
    Public WithEvents OKButton As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
    Public CancelFormButton As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Me.Text = "Duplicate Views"
        Me.ClientSize = New Size(340, 210)
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MinimizeBox = False
        Me.MaximizeBox = False
        Me.ShowInTaskbar = False
        AsDependentCheckBox.SetBounds(10, 10, 320, 20)
        WithDetailingCheckBox.SetBounds(10, 32, 320, 20)
        ' Rows start below the two check boxes and step 27 pixels, giving rows at 60, 87, 114 and
        ' 141. Each label sits 3 pixels lower to line up with its box's text.
        Dim Y As Integer = 60
        For Each Pair In {Tuple.Create("Find:", FindTextBox), Tuple.Create("Replace with:", ReplaceTextBox), Tuple.Create("Prefix:", PrefixTextBox), Tuple.Create("Suffix:", SuffixTextBox)}
            Dim Caption As New Label With {.Text = Pair.Item1}
            Caption.SetBounds(10, Y + 3, 90, 18)
            Pair.Item2.SetBounds(100, Y, 230, 21)
            Me.Controls.AddRange({Caption, Pair.Item2})
            Y += 27
        Next
        OKButton.SetBounds(174, 176, 75, 25)
        CancelFormButton.SetBounds(255, 176, 75, 25)
        Me.Controls.AddRange({AsDependentCheckBox, WithDetailingCheckBox, OKButton, CancelFormButton})
        ' Enter acts as OK, while Esc closes the form without running OKButton_Click.
        Me.AcceptButton = OKButton
        Me.CancelButton = CancelFormButton
    End Sub

    Private Sub OKButton_Click(sender As Object, e As EventArgs) Handles OKButton.Click
        StatusCancel = False
        AsDependent = AsDependentCheckBox.Checked
        WithDetailing = WithDetailingCheckBox.Checked
        FindText = FindTextBox.Text
        ReplaceWithText = ReplaceTextBox.Text
        PrefixText = PrefixTextBox.Text
        SuffixText = SuffixTextBox.Text
    End Sub

End Class
