' Stand-in for the host API's Autodesk.Revit.UI.Events: the Idling event's arguments.
Namespace Autodesk.Revit.UI.Events

    Public Class IdlingEventArgs
        Inherits EventArgs
    End Class

End Namespace
