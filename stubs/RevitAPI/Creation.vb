' Stand-in for the host API's Autodesk.Revit.Creation: the application's factory of geometry objects.
Imports Autodesk.Revit.DB

Namespace Autodesk.Revit.Creation

    Public Class Application
        Friend Sub New()
        End Sub
        Public Function NewGeometryOptions() As Options
            Return New Options()
        End Function
        Public Function NewLineBound(start As XYZ, [end] As XYZ) As Line
            Return Line.CreateBound(start, [end])
        End Function
        Public Function NewXYZ(x As Double, y As Double, z As Double) As XYZ
            Return New XYZ(x, y, z)
        End Function
    End Class

End Namespace
