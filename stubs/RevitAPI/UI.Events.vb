' Stand-in for the host API's Autodesk.Revit.UI.Events: the Idling event's arguments.
Namespace Autodesk.Revit.UI.Events

    Public Class IdlingEventArgs
        Inherits EventArgs
    End Class

    ''' <summary>A dialog the host is about to show; OverrideResult answers it without the user.</summary>
    Public Class DialogBoxShowingEventArgs
        Inherits EventArgs
        Friend mResult As Integer = -1
        Public Property DialogId As String = ""
        Public Function OverrideResult(resultCode As Integer) As Boolean
            mResult = resultCode
            Return True
        End Function
    End Class

    Public Class TaskDialogShowingEventArgs
        Inherits DialogBoxShowingEventArgs
        Public Property Message As String = ""
    End Class

End Namespace
