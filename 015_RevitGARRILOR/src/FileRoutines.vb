Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.IO
Imports System.Windows.Forms

' Named apart from the FileRoutines module (FileRoutines.Module.vb), whose GetInquiry is the licence gate
' that the commands call as FileRoutines.GetInquiry or GetInquiry.
Public Class AddInsFileRoutines


    ''' <summary>
    ''' Returns False for any tab, panel and button name.
    ''' </summary>
    Shared Function CheckRevitRibbonItem(ByVal tabToCheck As String, ByVal panelName As String, ByVal buttonName As String) As Boolean
        CheckRevitRibbonItem = False
    End Function
    ''' <summary>
    ''' Returns the clicked MsgBox button as an Integer: Yes is 6, No is 7, Cancel is 2.
    ''' </summary>
    Shared Function GetInquiry() As Integer

        Dim localInquiry As String

        localInquiry = "Do you want to update your 2023AddIns applications?"

        GetInquiry = MsgBox(localInquiry, MsgBoxStyle.YesNoCancel, "2023AddIns Update")

    End Function
    ''' <summary>
    ''' strCopyFromFolder is used as a file path. Each of the three steps has its own Try that only
    ''' shows a message, so no failure reaches the caller.
    ''' </summary>
    Shared Sub GetFileUpdates(ByVal strCopyToFileFile As String, ByVal strCopyFromFolder As String)

        Dim strLastModified As String = ""
        Dim strLastModified2 As String = ""

        Try
            ' A Nothing or empty source leaves strLastModified empty, which skips the copy below.
            If (IsNothing(strCopyFromFolder) = False) AndAlso Not (strCopyFromFolder.Equals("")) Then
                Dim objFileInfo As New FileInfo(strCopyFromFolder)
                strLastModified = objFileInfo.LastWriteTime
            End If
        Catch
            MsgBox("Error Getting Date for file: " & strCopyFromFolder)
        End Try

        Try
            Dim objFileInfo As New FileInfo(strCopyToFileFile)
            strLastModified2 = objFileInfo.LastWriteTime
        Catch
            MsgBox("Error Getting Date for file: " & strCopyToFileFile)
        End Try

        Try
            ' The times are compared as culture-formatted strings that keep whole seconds only;
            ' any difference, older or newer, overwrites the destination.
            If strLastModified <> "" AndAlso strLastModified <> strLastModified2 Then 'if files not same date/time update
                File.Copy(strCopyFromFolder, strCopyToFileFile, True)
            End If
        Catch
            MsgBox("Error Coping File " & strCopyFromFolder & " to " & strCopyToFileFile)
        End Try

    End Sub

End Class
