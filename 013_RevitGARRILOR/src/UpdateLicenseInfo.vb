#Region "Imports"
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
#End Region

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class UpdateLicenseInfo
    Implements IExternalCommand

    ''' <summary>
    ''' The license form is shown modally, so Execute blocks until the user closes it. With no
    ''' Return, Revit receives Result's default value, Succeeded.
    ''' </summary>
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim licenseInfoForm As LicenseInfoForm = New LicenseInfoForm
        licenseInfoForm.ShowDialog()
    End Function

End Class
