Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection


<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class ConfigureToolbar
    Implements IExternalCommand

    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        ' ShowDialog blocks the command until the form closes, and Using disposes the form
        ' afterwards; the dialog result is never read, so Execute returns the default Result
        ' whatever the user picks.
        Using RFOptions As New RFOptionsForm
            RFOptions.ShowDialog()
        End Using
    End Function
End Class
