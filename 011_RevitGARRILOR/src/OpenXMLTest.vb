Imports Autodesk.Revit

''' <summary>
''' Manual transaction mode means the command must open any transaction itself; this one opens none.
''' </summary>
<Autodesk.Revit.Attributes.Transaction(Attributes.TransactionMode.Manual)>
<Autodesk.Revit.Attributes.Regeneration(Attributes.RegenerationOption.Manual)>
<Autodesk.Revit.Attributes.Journaling(Attributes.JournalingMode.UsingCommandData)>
Public Class OpenXMLTest : Implements Autodesk.Revit.UI.IExternalCommand

    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As Long) As Long

    ''' <summary>
    ''' A caller passing "DLRUD" in the ByRef message passes the gate whatever the user's domain.
    ''' </summary>
    Public Function Execute(ByVal revit As Autodesk.Revit.UI.ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Autodesk.Revit.UI.Result Implements Autodesk.Revit.UI.IExternalCommand.Execute

        ' This uses the same gate as the other commands, but on success it only shows a message
        ' box.
        If message = "DLRUD" Or Environment.UserDomainName.ToUpper.Contains("GARNETRA") Or Environment.UserDomainName.ToUpper = "TT" Then
            ' Upper-casing makes the domain test case-insensitive: GARNETRA may appear anywhere in
            ' the name, but TT must be the whole name.
            MsgBox("Starting Test")
        Else
            MsgBox("Unable to load components.  Verify that you have the latest version, or contact support for more information.", , "Missing Components")
        End If

        ' Revit sees Succeeded from either branch.
        Return Autodesk.Revit.UI.Result.Succeeded

    End Function

End Class
