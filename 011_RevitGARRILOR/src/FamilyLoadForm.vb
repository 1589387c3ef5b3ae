' Opens the network family folder in Windows Explorer. The folder path is read from an ini setting
' through FileRoutines.GetValueFromIni and checked for existence before Explorer is started. A
' missing folder and any exception both show the same message. Execute returns Succeeded in every
' case.
Imports Microsoft.VisualBasic
Imports Autodesk
Imports Autodesk.Revit
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB

<Autodesk.Revit.Attributes.Transaction(Attributes.TransactionMode.Manual), _
Autodesk.Revit.Attributes.Regeneration(Autodesk.Revit.Attributes.RegenerationOption.Manual), _
Autodesk.Revit.Attributes.Journaling(Autodesk.Revit.Attributes.JournalingMode.NoCommandData)> _
Public Class FamilyLoadForm
    Implements Autodesk.Revit.UI.IExternalCommand

    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As Long) As Long

    Public Function Execute(ByVal revit As ExternalCommandData, _
                            ByRef message As String, _
                            ByVal elements As ElementSet) As Result _
        Implements IExternalCommand.Execute


        Dim familiesNetworkPath1 = FileRoutines.GetValueFromIni("FamiliesNetworkPath1")
        Try
            ' An empty or malformed path can make this constructor throw; the Catch below handles
            ' that.
            Dim folder As New IO.DirectoryInfo(familiesNetworkPath1)
            If folder.Exists = True Then
                ' Quoting the path keeps a path with spaces as one argument, and style 1 opens a
                ' normal window with focus.
                Shell("C:\WINDOWS\explorer.exe " & """" + familiesNetworkPath1 + """", 1)
            Else
                MsgBox("Cannot locate family folder on network drive.")
            End If
        Catch ex As Exception
            MsgBox("Cannot locate family folder on network drive.")
        End Try

        Return Result.Succeeded

    End Function ' end Execute

End Class
