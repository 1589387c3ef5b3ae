Option Explicit On

Imports System.Reflection
Imports System.IO
Imports System.Collections.Generic

Module FileRoutines

    Private Const VersionYear As Integer = 2022
    Private Const Yearnum As Integer = 22

    ''' <summary>
    ''' Returns the text after "[ParameterName]=" on the first line containing that tag, or "" when
    ''' the file is missing or no line matches. For example, "[Version]=5" with "Version" reads from
    ''' character 11 and gives "5"; this offset assumes the tag starts the line.
    ''' </summary>
    Public Function GetValueFromUpdateIni(ByVal ParameterName As String, _
                                          ByVal INIPathToRead As String) As String

        Dim INIData As List(Of String)
        Dim line As Integer

        GetValueFromUpdateIni = ""

        If Dir(INIPathToRead) = "" Then
            Exit Function
        End If

        INIData = New List(Of String)
        Dim fileLines As Array
        fileLines = File.ReadAllLines(INIPathToRead)

        INIData.AddRange(fileLines)
        Array.Clear(fileLines, 0, fileLines.Length)

        For line = 0 To INIData.Count - 1
            If InStr(INIData(line), "[" & ParameterName & "]=") Then

                GetValueFromUpdateIni = Mid(INIData(line), Len(ParameterName) + 4)
                Exit For

            End If

        Next line

        Return GetValueFromUpdateIni

    End Function

    ''' <summary>
    ''' Returns True only when the file exists and an exclusive read-write open fails. A missing
    ''' file or a successful open leaves the default False.
    ''' </summary>
    Public Function FileInUse(ByVal sFile As String) As Boolean

        Dim hFile As Short 'file handle

        If System.IO.File.Exists(sFile) Then
            Try
                hFile = FreeFile()
                FileOpen(hFile, sFile, OpenMode.Binary, _
                OpenAccess.ReadWrite, OpenShare.LockReadWrite)
                FileClose(hFile)
            Catch
                FileInUse = True
                Exit Function
            End Try
        End If

    End Function

    Function GetInquiry() As Integer
        ' Yearnum 22 is passed as the string "22".
        Dim licState As Integer = Mac2.get_status(CStr(Yearnum), False)

        ' Status 3 shows LicenseInfoForm modally before returning, so callers that stop on 3 do so
        ' only after the dialog closes.
        If licState = 3 Then
            Dim frm As New LicenseInfoForm
            frm.ShowDialog()

        End If
        Return licState
    End Function

    Public Sub GetFileUpdates(ByVal UpdaterPath As String, _
                              ByVal NetworkDLLPath As String)

    End Sub


End Module
