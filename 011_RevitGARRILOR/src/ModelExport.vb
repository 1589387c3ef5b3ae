' Runs the same domain and message check used by other commands. It then opens ExportForm as a
' modal dialog, passing the command data and the string "RFProjects". The application, UI document
' and document are read first but are not passed on. A failed check shows a message and returns
' Succeeded without opening the form.
Imports Microsoft.VisualBasic
Imports Autodesk
Imports Autodesk.Revit
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports System.Windows.Forms
Imports System
Imports System.Runtime.InteropServices

<Attributes.Transaction(Attributes.TransactionMode.Manual),
Attributes.Regeneration(Attributes.RegenerationOption.Manual),
Attributes.Journaling(Attributes.JournalingMode.NoCommandData)>
Public Class ModelExport
    Implements Autodesk.Revit.UI.IExternalCommand

    Declare Function SetForegroundWindow Lib "user32" Alias "SetForegroundWindow" _
(ByVal hWnd As Long) As Long

    ''' <summary>
    ''' This is a P/Invoke declaration of the Win32 call that sets the process's minimum and maximum
    ''' working-set sizes.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="SetProcessWorkingSetSize", CharSet:=CharSet.Auto, SetLastError:=True)>
    Private Shared Function SetProcessWorkingSetSize(ByVal procHandle As IntPtr, ByVal min As Int32, ByVal max As Int32) As Boolean
    End Function

    Public Function Execute(ByVal revit As ExternalCommandData, _
                            ByRef message As String, _
                            ByVal elements As ElementSet) As Result _
        Implements IExternalCommand.Execute

        ' The condition is read left to right as (domain contains token Or domain = "TT") OrElse
        ' message contains "RFProjects".
        If (Environment.UserDomainName.ToUpper.Contains("GARNETRA") = True) Or
           (Environment.UserDomainName.ToUpper = "TT") OrElse
           (message.Contains("RFProjects")) Then
        Else
            MsgBox("Error: Currupt user credentials.", MsgBoxStyle.OkOnly, "ERROR CODE: ID-10-T")
            Return Result.Succeeded
        End If

        Dim app As Autodesk.Revit.UI.UIApplication = revit.Application
        Dim uidoc As Autodesk.Revit.UI.UIDocument = app.ActiveUIDocument
        ' If no document is open, ActiveUIDocument is Nothing and this line throws.
        Dim doc As Document = app.ActiveUIDocument.Document

        ' The second argument is the same text that the check above accepts inside message.
        Dim exporter As New ExportForm(revit, "RFProjects")
        exporter.ShowDialog()

        Return Result.Succeeded
    End Function

End Class
