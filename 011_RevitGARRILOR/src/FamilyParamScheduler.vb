' Runs a domain and message check, then shows the PSched2 dialog built from the command data. The
' dialog is disposed once it closes.
Imports Microsoft.VisualBasic
Imports Autodesk
Imports Autodesk.Revit
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports System.Windows.Forms

<Attributes.Transaction(Attributes.TransactionMode.Manual),
Attributes.Regeneration(Attributes.RegenerationOption.Manual),
Attributes.Journaling(Attributes.JournalingMode.NoCommandData)>
Public Class FamilyParamScheduler
    Implements Autodesk.Revit.UI.IExternalCommand

    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As Long) As Long

    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        ' The check passes when the uppercased domain contains the token, equals "TT", or the
        ' message contains "RFProjects". A pass falls through the empty Then branch.
        If (Environment.UserDomainName.ToUpper.Contains("GARNETRA") = True) Or
   (Environment.UserDomainName.ToUpper = "TT") OrElse
   (message.Contains("RFProjects")) Then
        Else
            MsgBox("Error: Currupt user credentials.", MsgBoxStyle.OkOnly, "ERROR CODE: ID-10-T")
            ' A failed check still returns Succeeded, so Revit reports no error.
            Return Result.Succeeded
        End If

        Dim PSched2 As New PSched2(revit)

        ' ShowDialog blocks until the dialog closes, so Dispose runs only after the user is done.
        PSched2.ShowDialog()
        PSched2.Dispose()

        Return Result.Succeeded
    End Function

End Class
