' Opens a SelectOpenDocument dialog built from the command data with the mode string "RoomTag",
' and holds no model logic of its own.
#Region "Namespaces"
Imports System
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Analysis
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Plumbing
Imports Microsoft.VisualBasic
#End Region

<Autodesk.Revit.Attributes.Transaction(Autodesk.Revit.Attributes.TransactionMode.Manual)> _
<Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual)> _
<Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)> _
Public Class RoomTagger
    Implements Autodesk.Revit.UI.IExternalCommand

    ''' <summary>
    ''' Only opens the dialog in "RoomTag" mode. Any exception it throws is reported through
    ''' message and the command returns Failed.
    ''' </summary>
    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute

        Dim MySelect As SelectOpenDocument
        ' The dialog receives the full command data object rather than a single document.
        MySelect = New SelectOpenDocument(revit, "RoomTag")
        Try
            ' Execute waits for ShowDialog to return before reporting a result.
            MySelect.ShowDialog()
        Catch ex As Exception
            message = ex.Message
            Return Result.Failed
        End Try
        ' This is reached when ShowDialog returns without throwing, whatever the user did in the
        ' dialog.
        Return Result.Succeeded
    End Function
End Class
