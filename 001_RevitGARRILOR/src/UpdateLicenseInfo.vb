Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class UpdateLicenseInfo
    Implements IExternalCommand

    Public Function Execute(revit As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim LicenseInfo As New LicenseInfoForm
        ' ShowDialog blocks until the form closes, and its dialog result is never read, so Execute
        ' returns the default Result whatever happens in the form.
        LicenseInfo.ShowDialog()
    End Function
End Class
