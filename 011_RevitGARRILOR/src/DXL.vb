' Opens the DraftXL dialog modally through two entry points. Execute is the Revit command and
' opens the dialog only when the message equals "DLRUD" or the domain name passes the same tests
' as the project setup command. ExecuteOnStartup takes a UIApplication directly and opens the
' dialog with no test. Both return Succeeded whatever happens in the dialog.
Imports Autodesk.Revit

<Autodesk.Revit.Attributes.Transaction(Attributes.TransactionMode.Manual)>
<Autodesk.Revit.Attributes.Regeneration(Attributes.RegenerationOption.Manual)>
<Autodesk.Revit.Attributes.Journaling(Attributes.JournalingMode.UsingCommandData)>
Public Class DXL : Implements Autodesk.Revit.UI.IExternalCommand

    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As Long) As Long

    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute

        ' The domain name is upper-cased before the contains and equality tests, so its letter
        ' case does not matter.
        If message = "DLRUD" Or Environment.UserDomainName.ToUpper.Contains("GARNETRA") Or Environment.UserDomainName.ToUpper = "TT" Then
            Dim controls As New DraftXL(revit)
            controls.ShowDialog()
        Else
            MsgBox("Unable to load components.  Verify that you have the latest version, or contact support for more information.", , "Missing Components")
        End If

        Return Autodesk.Revit.UI.Result.Succeeded

    End Function

    ''' <summary>
    ''' This takes a UIApplication instead of command data, so it can run where no
    ''' ExternalCommandData exists; DraftXL is built from whichever of the two it receives.
    ''' </summary>
    Public Function ExecuteOnStartup(ByVal revitUIApp As Autodesk.Revit.UI.UIApplication) As Autodesk.Revit.UI.Result
        Dim controls As New DraftXL(revitUIApp)
        controls.ShowDialog()
        Return Autodesk.Revit.UI.Result.Succeeded

    End Function

End Class
