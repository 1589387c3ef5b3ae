''' <summary>
''' Seconds a ModelessMessage stays up, for callers that name the interval.
''' </summary>
Public Enum AutoClosingIntervals
    Message_Average = 4
End Enum

''' <summary>
''' A notice shown modeless (callers place it at the bottom right and call Show). It shows the text
''' under the given title at the given opacity and closes itself after the given number of seconds.
''' </summary>
Public Class ModelessMessage
    Inherits System.Windows.Forms.Form

    Private WithEvents CloseTimer As New Timer
    Private MessageLabel As New Label

    Public Sub New(ByVal MessageText As String, ByVal MessageTitle As String, ByVal MessageOpacity As Double, ByVal SecondsOpen As Integer)
        Me.Text = MessageTitle
        Me.Opacity = MessageOpacity
        Me.FormBorderStyle = FormBorderStyle.FixedToolWindow
        Me.ShowInTaskbar = False
        Me.ClientSize = New Size(360, 130)
        MessageLabel.Dock = DockStyle.Fill
        MessageLabel.Padding = New Padding(10)
        MessageLabel.Text = MessageText
        Me.Controls.Add(MessageLabel)
        CloseTimer.Interval = Math.Max(1, SecondsOpen) * 1000
    End Sub

    Private Sub ModelessMessage_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        CloseTimer.Start()
    End Sub

    Private Sub CloseTimer_Tick(sender As Object, e As EventArgs) Handles CloseTimer.Tick
        CloseTimer.Stop()
        Me.Close()
    End Sub

End Class
