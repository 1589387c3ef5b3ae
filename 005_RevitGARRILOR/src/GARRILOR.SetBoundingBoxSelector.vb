''' <summary>
''' Dialog that records a scope choice (none, selected items or selected levels), a
''' one-view-per-level option and the names of the chosen levels. Control states are copied into
''' private fields only when OK is pressed, and callers read them afterward through getters. If the
''' dialog is closed any other way, the fields keep their defaults, with Selected items checked.
''' StatusCancel becomes true only through the Cancel button.
''' </summary>
Public Class SetBoundingBoxSelector
    Private RadioNoneChecked As Boolean = False
    Private RadioSelectedChecked As Boolean = True
    Private RadioLevelsChecked As Boolean = False
    Private CheckboxOneViewPerlevelChecked As Boolean = False
    Private ListOfSelectedValues As New List(Of String)
    Private StatusCancelVariable As Boolean = False
    Public Property StatusCancel As Boolean
        Set(value As Boolean)
            StatusCancelVariable = value
        End Set
        Get
            Return StatusCancelVariable
        End Get
    End Property
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' The setter ignores the value it is given, so this property can only report the state
    ''' captured at OK.
    ''' </summary>
    Public Property NoneChecked As Boolean
        Get
            Return RadioNoneChecked
        End Get
        Set(value As Boolean)

        End Set
    End Property
    Public Property OneViewPerLevelChecked As Boolean
        Get
            Return CheckboxOneViewPerlevelChecked
        End Get
        Set(value As Boolean)

        End Set
    End Property
    Public Property SelectedChecked As Boolean
        Get
            Return RadioSelectedChecked
        End Get
        Set(value As Boolean)

        End Set
    End Property
    Public Property LevelsChecked As Boolean
        Get
            Return RadioLevelsChecked
        End Get
        Set(value As Boolean)

        End Set
    End Property
    Public Property FinalListOfSelectedValues As List(Of String)
        Get
            Return ListOfSelectedValues
        End Get
        Set(value As List(Of String))

        End Set
    End Property

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click

        ' These are copied before validation, so an OK that is rejected for having no level still
        ' updates the values the getters return.
        RadioNoneChecked = RadioButtonNone.Checked
        RadioSelectedChecked = RadioButtonSelectedItems.Checked
        RadioLevelsChecked = RadioButtonSelectedLevels.Checked
        CheckboxOneViewPerlevelChecked = CheckBoxCreateOneViewPerLevel.Checked
        If RadioButtonSelectedLevels.Checked = True Then
            If ListBoxLevel.SelectedItems.Count = 0 Then
                MsgBox("Please select one or more levels.", MsgBoxStyle.OkOnly, "No Levels Selected")
                Exit Sub
            End If
        End If

        ' This is reached only after validation passes, and Close follows it, so the names are
        ' added once per accepted OK. They are added whichever radio button is checked.
        For Each SelectedItem As String In ListBoxLevel.SelectedItems
            ListOfSelectedValues.Add(SelectedItem)
        Next

        Me.Close()

    End Sub

    Private Sub RadioButtonSelectedLevels_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonSelectedLevels.CheckedChanged

        ' The level list and the checkbox can be used only while Selected levels is checked.
        ListBoxLevel.Enabled = RadioButtonSelectedLevels.Checked
        CheckBoxCreateOneViewPerLevel.Enabled = RadioButtonSelectedLevels.Checked

    End Sub

    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        StatusCancelVariable = True
        Me.Close()
    End Sub
End Class
