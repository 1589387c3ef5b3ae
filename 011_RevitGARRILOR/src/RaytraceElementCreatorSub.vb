Imports System
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.Attributes

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class RaytraceElementCreatorSub
    Implements IExternalCommand
    ''' <summary>
    ''' Opens the element creator dialog with the command data. Any exception from the dialog is
    ''' reported through message and Failed is returned.
    ''' </summary>
    Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute

        Dim RTElemCreateSub As RayTraceElementCreator = New RayTraceElementCreator(revit)

        Try
            RTElemCreateSub.ShowDialog()
        Catch ex As Exception
            message = ex.Message
            Return Result.Failed

        End Try


        Return Result.Succeeded
    End Function


End Class
