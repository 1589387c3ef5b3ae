' Brings the current selection into view in the active view. The selected ids are resolved to
' elements, gathered into an ElementSet and handed to ShowElements; an empty selection produces a
' prompt instead.
#Region "Namespaces"
Imports System
Imports System.Collections.Generic
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Analysis
Imports Microsoft.VisualBasic
#End Region

<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)> _
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)> _
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)> _
Public Class ShowSelection
    Implements Autodesk.Revit.UI.IExternalCommand

    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute
        Dim app As Autodesk.Revit.UI.UIApplication = revit.Application
        Dim uidoc As Autodesk.Revit.UI.UIDocument = app.ActiveUIDocument
        Dim doc As Autodesk.Revit.DB.Document = app.ActiveUIDocument.Document
        Dim selectedElementIDs As ICollection(Of ElementId) = uidoc.Selection.GetElementIds
        Dim selectedElements As ElementSet = New ElementSet

        ' Put selected element(s) into an elementSet
        For Each selectedElementID As ElementId In selectedElementIDs
            ' ShowElements takes an ElementSet here, so each id is resolved to its element first.
            selectedElements.Insert(doc.GetElement(selectedElementID))
        Next

        ' show selectedElements in active view
        If selectedElements.Size > 0 Then
            ' Revit adjusts the view so the selected elements are visible.
            uidoc.ShowElements(selectedElements)
        Else
            MsgBox("No elements selected.", , "Select Elements")
        End If
        ' Succeeded is returned whether or not anything was selected.
        Return Result.Succeeded
    End Function
End Class
