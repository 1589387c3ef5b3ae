#Region "Imports"
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
#End Region

''' <summary>
''' Revit calls Execute when the user picks this command. Manual transaction mode means Revit opens
''' no transaction around it, and nothing here edits the model.
''' </summary>
<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class ConfigureToolbar
    Implements IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        ' Using disposes the options form once the modal ShowDialog call returns. Execute has no
        ' Return, so Revit receives Result's default value, Succeeded.
        Using optionsForm As RFOptionsForm = New RFOptionsForm
            optionsForm.ShowDialog()
        End Using
    End Function
End Class
