Imports Autodesk.Revit

<Autodesk.Revit.Attributes.Transaction(Attributes.TransactionMode.Manual)>
<Autodesk.Revit.Attributes.Regeneration(Attributes.RegenerationOption.Manual)>
<Autodesk.Revit.Attributes.Journaling(Attributes.JournalingMode.UsingCommandData)>
Public Class OtherTool2 : Implements Autodesk.Revit.UI.IExternalCommand

    ''' <summary>
    ''' Revit's command data and element set are handed unchanged to a new RefreshKeynoteDB, so it
    ''' works on the same document.
    ''' </summary>
    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute

        Dim keynoteResult As Autodesk.Revit.UI.Result
        ' The literal "DLRUD" goes in as the ByRef message, which is the value OpenXMLTest's gate
        ' accepts; any text the callee writes back to it is lost.
        Dim keynoteRefresh As New RefreshKeynoteDB
        ' This command reports Succeeded whatever RefreshKeynoteDB returns.
        keynoteResult = keynoteRefresh.Execute(revit, "DLRUD", elements)

        Return Autodesk.Revit.UI.Result.Succeeded

    End Function

End Class
