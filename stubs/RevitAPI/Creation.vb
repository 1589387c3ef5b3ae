' Stand-in for the host API's Autodesk.Revit.Creation: the application's factory of geometry objects.
Imports Autodesk.Revit.DB

Namespace Autodesk.Revit.Creation

    Public Class Application
        Friend Sub New()
        End Sub
        Public Function NewGeometryOptions() As Options
            Return New Options()
        End Function
    End Class

End Namespace
