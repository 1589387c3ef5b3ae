' Stand-in for the host API's Autodesk.Revit.DB.Architecture: rooms.
Namespace Autodesk.Revit.DB.Architecture

    Public Class Room
        Inherits SpatialElement
        Friend Sub New()
        End Sub
        Public Function IsPointInRoom(point As XYZ) As Boolean
            Return ContainsPoint(point)
        End Function
    End Class

    Public Class RoomTagType
        Inherits FamilySymbol
        Friend Sub New()
        End Sub
    End Class

End Namespace
