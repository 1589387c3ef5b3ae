' Dialog for homerun options. The OK handler copies the multiplier text and the homeruns-only
' choice into fields, and clears the cancel flag. The Cancel handler sets that flag. Both then
' close the form, and callers read the results through the Selected properties. The offset
' properties read the controls directly instead.
Imports System.Windows.Forms
Public Class HomerunOptions
    ''' <summary>
    ''' Set only by the OK handler, so it stays Nothing after a cancel.
    ''' </summary>
    Dim Multiplier As String
    Dim HomerunsOnly As Boolean
    ''' <summary>
    ''' Defaults to False, so closing the form without either button reads as not cancelled.
    ''' </summary>
    Dim Cancelled As Boolean
    Public Property SelectedMultiplier As String
        Get
            Return Multiplier
        End Get
        Set(value As String)
        End Set
    End Property

    Public Property SelectedHomerunsOnly As Boolean
        Get
            Return HomerunsOnly
        End Get
        Set(value As Boolean)

        End Set
    End Property
    Public Property SelectedCancel As Boolean
        Get
            Return Cancelled
        End Get
        Set(value As Boolean)

        End Set
    End Property
    Public Property OverrideOffset As Boolean
        Get
            Return Me.CheckBoxEnableOffset.Checked
        End Get
        Set(value As Boolean)

        End Set
    End Property
    ''' <summary>
    ''' Returns raw, unparsed text, so the caller must convert and check it.
    ''' </summary>
    Public Property OffsetX As String
        Get
            Return Me.TextBoxOffsetX.Text

        End Get
        Set(value As String)

        End Set
    End Property
    Public Property OffsetY As String
        Get
            Return Me.TextBoxOffsetY.Text

        End Get
        Set(value As String)

        End Set
    End Property
    Private Sub OKButton_Click(sender As Object, e As EventArgs) Handles OKButton.Click
        Multiplier = Me.TextBoxMultiplier.Text
        HomerunsOnly = Me.RadioButtonHomeRunsOnly.Checked
        Cancelled = False
        Me.Close()
    End Sub

    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        Cancelled = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Keeps the offset inputs and their labels usable only while the box is checked.
    ''' </summary>
    Private Sub CheckBoxEnableOffset_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxEnableOffset.CheckedChanged
        Me.Label8.Enabled = Me.CheckBoxEnableOffset.Checked
        Me.Label11.Enabled = Me.CheckBoxEnableOffset.Checked
        Me.TextBoxOffsetX.Enabled = Me.CheckBoxEnableOffset.Checked
        Me.TextBoxOffsetY.Enabled = Me.CheckBoxEnableOffset.Checked
    End Sub
End Class
