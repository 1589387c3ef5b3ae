Imports System.IO
Imports System.Reflection
Module FileRoutines
    Const VersionYear As Integer = 2023
    Const Yearnum As Integer = 23

    ''' <summary>
    ''' Reads the whole file on each call and returns the text after the first line containing
    ''' "[ParameterName]=", or an empty string if the file is missing or nothing matches.
    ''' </summary>
    Public Function GetValueFromUpdateIni(ByVal ParameterName As String, ByVal INIPathToRead As String) As String
        Dim Res As String = ""

        If Dir(INIPathToRead) = "" Then
        Else
            Dim Lines() As String
            Dim List As New List(Of String)
            Dim ctr As Integer

            Lines = IO.File.ReadAllLines(INIPathToRead)
            List.AddRange(Lines)
            Array.Clear(Lines, 0, Lines.Length)

            For ctr = 0 To List.Count - 1
                If InStr(List.Item(ctr), "[" & ParameterName & "]=") Then
                    ' The offset is counted from the line start: for "Ver" and line "[Ver]=5", Len
                    ' is 3, so Mid starts at 7 and returns "5".
                    Res = Mid(List.Item(ctr), Len(ParameterName) + 4)
                    Exit For
                End If
            Next
        End If

        Return Res
    End Function

    ''' <summary>
    ''' Returns True only when taking an exclusive read/write lock throws; a missing file or a
    ''' successful open gives False.
    ''' </summary>
    Public Function FileInUse(ByVal sFile As String) As Boolean
        If File.Exists(sFile) Then
            Try
                Dim iFileNumber As Short = FreeFile()
                FileOpen(iFileNumber, sFile, OpenMode.Binary, OpenAccess.ReadWrite, OpenShare.LockReadWrite)
                FileClose(iFileNumber)
            Catch
                Return True
            End Try
        End If
    End Function

    Public Function GetInquiry() As Integer
        ' Status 3 shows LicenseInfoForm modally and is still returned, so callers can stop on it.
        Dim inquiry As Integer = Mac2.get_status(Yearnum, False)
        If inquiry = 3 Then
            Dim form As New LicenseInfoForm
            form.ShowDialog()
        End If
        Return inquiry
    End Function

    Public Sub GetFileUpdates(UpdaterPath As String, NetworkDLLPath As String)
    End Sub

End Module
