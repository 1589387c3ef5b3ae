' Shared helpers called by the command classes. GetInquiry asks Mac2.status for this build's
' two-digit year and shows a licence dialog on code 3, which most commands treat as a stop signal.
' GetValueFromUpdateIni reads one "[Name]=value" entry from a text file, and FileInUse probes
' whether another handle holds a file open. Each command calls GetFileUpdates with the local and
' share paths of a library just before Assembly.LoadFrom.
Imports System.Collections.Generic
Imports System.IO

Imports Autodesk.Revit

Module FileRoutines
    Const VersionYear As Integer = 2021
    ''' <summary>
    ''' 2021 - 2000 gives 21, which GetInquiry sends to the status check as the string "21".
    ''' </summary>
    Const Yearnum As Integer = VersionYear - 2000
    Public Function GetValueFromUpdateIni(ParameterName As String, INIPathToRead As String) As String
        Dim tmp As String = ""
        GetValueFromUpdateIni = ""
        ' When Dir finds no matching file, the blank result set above is returned.
        If Dir(INIPathToRead) = "" Then Exit Function

        Dim Lines As New List(Of String)
        Dim ParamLine As Array
        ParamLine = File.ReadAllLines(INIPathToRead)
        Lines.AddRange(ParamLine)
        ' Lines already holds its own copy of the entries, so clearing the array leaves the list
        ' intact.
        System.Array.Clear(ParamLine, 0, ParamLine.Length)
        For i As Integer = 0 To Lines.Count - 1
            If InStr(Lines(i), "[" & ParameterName & "]=") Then
                ' The value starts just past "[", the name, "]" and "=". For the name "Path" and
                ' the line "[Path]=C:\x", Mid starts at 4+4=8 and returns "C:\x". The offset
                ' counts from the line start, so the entry must begin its line, and the first
                ' match wins.
                tmp = Mid(Lines(i), Len(ParameterName) + 4)
                Exit For
            End If
        Next
        GetValueFromUpdateIni = tmp
    End Function

    Function FileInUse(ByVal sFile As String) As Boolean
        Dim intFilenum As Short

        If File.Exists(sFile) Then
            Try
                intFilenum = FreeFile()
                ' An exclusive read/write open fails while any other handle is open, and that
                ' exception is reported as in use. A missing file or a successful open returns the
                ' default False.
                FileOpen(intFilenum, sFile, OpenMode.Binary, OpenAccess.ReadWrite, OpenShare.LockReadWrite)
                FileClose(intFilenum)
            Catch
                Return True
            End Try
        End If

    End Function
    Public Function GetInquiry() As Integer
        GetInquiry = Mac2.status(CStr(Yearnum), False)
        ' The dialog is modal, so it closes before the calling command sees the 3 and stops.
        If GetInquiry = 3 Then
            Dim LicenseStatus As New LicenseInfoForm
            LicenseStatus.ShowDialog()
        End If
    End Function
    Public Sub GetFileUpdates(UpdaterPath As String, NetworkDLLPath As String)

    End Sub

End Module
