' Revit command that shows the ProjectSetup dialog modally, passing the command data and message.
' It does this only when the message equals "DLRUD" or the user's domain name passes one of two
' tests; otherwise it shows a missing-components message. Either way it reports Succeeded.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB

<Autodesk.Revit.Attributes.Transaction(Attributes.TransactionMode.Manual)>
<Autodesk.Revit.Attributes.Regeneration(Attributes.RegenerationOption.Manual)>
<Autodesk.Revit.Attributes.Journaling(Attributes.JournalingMode.UsingCommandData)>
Public Class CreateViewsAndSheets : Implements Autodesk.Revit.UI.IExternalCommand

    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As Long) As Long

    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute

        Dim uiapp As Autodesk.Revit.UI.UIApplication = revit.Application
        Dim doc As Document = uiapp.ActiveUIDocument.Document

        ' Or evaluates all three tests; the domain name is upper-cased first, so its letter case
        ' does not affect either domain test.
        If message = "DLRUD" Or Environment.UserDomainName.ToUpper.Contains("GARNETRA") Or Environment.UserDomainName.ToUpper = "TT" Then
            Dim setupForm As New ProjectSetup(revit, message)
            setupForm.ShowDialog()
        Else
            MsgBox("Unable to load components.  Verify that you have the latest version, or contact support for more information.", , "Missing Components")
        End If

        Return Autodesk.Revit.UI.Result.Succeeded

    End Function

End Class
