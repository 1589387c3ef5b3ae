Imports System.IO
Imports System.Reflection
Imports Microsoft.VisualBasic.FileIO.FileSystem

Public Module FileRoutines

    Const VersionYear = 2025
    Const Yearnum = 25

    Public Function GetValueFromUpdateIni(ByVal ParameterName As String,
                                          ByVal INIPathToRead As String) As String
        GetValueFromUpdateIni = ""
        If Dir(INIPathToRead) <> "" Then
            Dim MyOriginalLines As Array
            Dim MyAddinLines As New List(Of String)
            MyOriginalLines = System.IO.File.ReadAllLines(INIPathToRead)
            MyAddinLines.AddRange(New List(Of String)(MyOriginalLines))
            Array.Clear(MyOriginalLines, 0, MyOriginalLines.Length)
            Dim c As Integer
            For c = 0 To MyAddinLines.Count - 1
                If InStr(MyAddinLines(c), "[" & ParameterName & "]=") Then
                    GetValueFromUpdateIni = Mid(MyAddinLines(c), (Len(ParameterName) + 4))
                    Exit For
                End If
            Next
        End If
        Return GetValueFromUpdateIni
    End Function


    ''' <summary>
    ''' Sets "[ParameterName]=ValueToWrite" in the ini: an existing key's line is replaced in place, a
    ''' new key is appended, a missing file is created. The file is written as UTF-16 (Unicode).
    ''' </summary>
    Public Function WriteorCreateValueAndIni(ByVal IniFilePath As String, ByVal ParameterName As String,
                                             ByVal ValueToWrite As String) As Boolean
        Dim MyAddinLines As New List(Of String)
        If System.IO.File.Exists(IniFilePath) Then MyAddinLines.AddRange(System.IO.File.ReadAllLines(IniFilePath))
        Dim c As Integer
        For c = 0 To MyAddinLines.Count - 1
            If InStr(MyAddinLines(c), "[" & ParameterName & "]=", CompareMethod.Text) Then Exit For
        Next
        If c = MyAddinLines.Count Then MyAddinLines.Add("") ' key not found: append it
        MyAddinLines(c) = "[" & ParameterName & "]=" & ValueToWrite
        System.IO.File.WriteAllLines(IniFilePath, MyAddinLines, System.Text.Encoding.Unicode)
        Return True
    End Function

    Public Function FileInUse(ByVal sFile As String) As Boolean
        If System.IO.File.Exists(sFile) Then
            Try
                Dim F As Short = FreeFile()
                FileOpen(F, sFile, OpenMode.Binary, OpenAccess.ReadWrite, OpenShare.LockReadWrite)
                FileClose(F)
            Catch
                Return True
            End Try
        End If

    End Function

    Public Function GetInquiry() As Integer
        Dim stat As Integer = Mac2.get_status(Yearnum, False)
        If stat = 3 Then
            Dim lcform1 As New LicenseInfoForm
            lcform1.ShowDialog()
        End If
        Return stat
    End Function

    Public Sub GetFileUpdates(UpdaterPath As String, NetworkDLLPath As String)
    End Sub

End Module
