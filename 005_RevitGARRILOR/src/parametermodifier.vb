' Serves as an external command entry point that checks the Windows user domain, or a marker in
' the incoming message, before doing any work. When the check passes, it opens ParameterXfmrForm
' modally with the command data, disposes it on close and reports success. Transaction mode is
' manual, so any model changes are left to code run from the form.
Imports Autodesk.Revit
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

Imports System.Reflection
Imports System.Reflection.Assembly


<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.NoCommandData)> _
Public Class parametermodifier
  Implements IExternalCommand

  Public Function Execute(ByVal revit As ExternalCommandData, _
                          ByRef message As String, _
                          ByVal elements As ElementSet) _
                          As Result _
                              Implements IExternalCommand.Execute

    ' If neither the domain test nor the message marker passes, it shows a dialog and leaves
    ' without opening the form.
    If Not (Environment.UserDomainName.ToUpper.Contains("GARNETRA") Or Environment.UserDomainName.ToUpper = "TT") Then
      If Not message.Contains("RFProjects") Then
        TaskDialog.Show("Invalid Initialization", "Program was not initialized correctly.  Try re-installing the application.  Please contact support if you continue to receive this message.")
        Exit Function
      End If
    End If
    Dim objoutput As ParameterXfmrForm = New ParameterXfmrForm(revit)

    ' ShowDialog blocks until the form closes, so Dispose runs only after the user is finished
    ' with it.
    objoutput.ShowDialog()
    objoutput.Dispose()

    Return Result.Succeeded


  End Function
End Class
