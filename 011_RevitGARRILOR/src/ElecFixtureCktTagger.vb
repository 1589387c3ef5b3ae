Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.Attributes

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class ElecFixtureCktTagger
    Implements IExternalCommand
    ''' <summary>
    ''' Opens the circuit tag dialog with the command data. Any exception from the dialog is
    ''' reported through message and Failed is returned.
    ''' </summary>
    Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute

        Dim Settings As CircuitTagPlacer = New CircuitTagPlacer(revit)
        Try
            Settings.ShowDialog()
        Catch ex As Exception
            message = ex.Message
            Return Result.Failed
        Finally
            Settings.Dispose()
        End Try

        Return Result.Succeeded
    End Function


End Class
