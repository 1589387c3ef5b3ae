' Shows SpaceAndZoneToolsForm as a modal dialog. An exception raised while it runs is reported as
' "Load Cancelled" with its message. The form is disposed in the Finally block, and Execute
' returns Succeeded.
Imports Microsoft.VisualBasic
Imports Autodesk
Imports Autodesk.Revit
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports System.Windows.Forms

<Autodesk.Revit.Attributes.Transaction(Attributes.TransactionMode.Manual), _
Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual), _
Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)> _
Public Class SpaceAndZoneTools
    Implements Autodesk.Revit.UI.IExternalCommand

    Public Function Execute(ByVal revit As ExternalCommandData, _
                            ByRef message As String, _
                            ByVal elements As ElementSet) As Result _
        Implements IExternalCommand.Execute


        ' The constructor runs outside the Try, so an exception here goes straight to Revit.
        Dim form As SpaceAndZoneToolsForm = New SpaceAndZoneToolsForm(revit)
        Try
            form.ShowDialog()
        Catch ex As Exception
            MsgBox("Load Cancelled. " & ex.Message)
        Finally
            ' Finally disposes the form whether the dialog closed normally or threw.
            form.Dispose()
        End Try
        Return Result.Succeeded
    End Function ' end Execute

End Class
