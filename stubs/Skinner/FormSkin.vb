' Stand-in for the Skinner theme library's FormSkin: the skin a borderless form is filled with. It draws a
' title bar with the form's title, moves the form when the bar is dragged, and closes it with its close button.
Public Class FormSkin
    Inherits ContainerControl

    Private Const HeaderHeight As Integer = 40
    Private mDragFrom As Point
    Private mDragging As Boolean
    ''' <summary>The title bar's close button (closes the form).</summary>
    Public ReadOnly CloseButton As New Button With {.Text = "X", .FlatStyle = FlatStyle.Flat, .Size = New Size(32, 28), .Anchor = AnchorStyles.Top Or AnchorStyles.Right, .Name = "CloseButton"}

    Public Sub New()
        SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
        Controls.Add(CloseButton)
        AddHandler CloseButton.Click, Sub() If FindForm() IsNot Nothing Then FindForm().Close()
    End Sub

    Protected Overrides Sub OnLayout(e As LayoutEventArgs)
        MyBase.OnLayout(e)
        CloseButton.Location = New Point(Width - CloseButton.Width - 6, (HeaderHeight - CloseButton.Height) \ 2)
        CloseButton.ForeColor = ForeColor
        CloseButton.BringToFront()
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        e.Graphics.Clear(BackColor)
        Using header As New SolidBrush(Color.FromArgb(45, 47, 49)), text As New SolidBrush(ForeColor)
            e.Graphics.FillRectangle(header, 0, 0, Width, HeaderHeight)
            Dim title = If(FindForm() Is Nothing, Text, FindForm().Text)
            e.Graphics.DrawString(title, Font, text, 10, (HeaderHeight - Font.Height) / 2.0F)
        End Using
    End Sub

    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        If e.Button = MouseButtons.Left AndAlso e.Y < HeaderHeight Then
            mDragging = True
            mDragFrom = e.Location
        End If
    End Sub

    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        If mDragging AndAlso FindForm() IsNot Nothing Then FindForm().Location += New Size(e.X - mDragFrom.X, e.Y - mDragFrom.Y)
    End Sub

    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        mDragging = False
    End Sub
End Class
