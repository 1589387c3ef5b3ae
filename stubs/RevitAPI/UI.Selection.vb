' Stand-in for the host API's Autodesk.Revit.UI.Selection: the document's current selection.
Imports Autodesk.Revit.DB

Namespace Autodesk.Revit.UI.Selection

    Public Class Selection
        Private ReadOnly mDoc As Document

        Friend Sub New(doc As Document)
            mDoc = doc
        End Sub

        Public Function GetElementIds() As ICollection(Of ElementId)
            Return New List(Of ElementId)(mDoc.SelectedIds.Where(Function(i) mDoc.GetElement(i) IsNot Nothing))
        End Function

        Public Sub SetElementIds(elementIds As ICollection(Of ElementId))
            mDoc.SelectedIds.Clear()
            mDoc.SelectedIds.AddRange(elementIds)
        End Sub
    End Class

End Namespace
