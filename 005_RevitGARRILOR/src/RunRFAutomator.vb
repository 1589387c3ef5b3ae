' Revit external command whose only work is calling FileRoutines.CopyAndOpenRFAutomator. It
' ignores the command data, message and element set, and returns Succeeded once that call returns.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.UsingCommandData)>
Public Class RunRFAutomator
    Implements IExternalCommand

    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute

        Call FileRoutines.CopyAndOpenRFAutomator()

        Return Result.Succeeded

    End Function

End Class 'end class RunRFAutomator
