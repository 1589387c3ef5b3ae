''' <summary>
''' Shared helpers for the command classes: read a key's value from an INI-style file, test whether
''' a file is locked, and run a license status check that can show a dialog.
''' </summary>
Module FileRoutines
    Const VersionYear As Integer = 2024
    Const Yearnum As Integer = 24

    Public Function GetValueFromUpdateIni(ByVal ParameterName As String, ByVal INIPathToRead As String) As String


        Dim sValue As String = ""

        If Dir(INIPathToRead) <> "" Then
            Dim UpdateIni(), tempdata As String
            Dim _list As New List(Of String)
            UpdateIni = System.IO.File.ReadAllLines(INIPathToRead)

            _list.AddRange(UpdateIni)
            Array.Clear(UpdateIni, 0, UpdateIni.Length)
            Dim LineCtr As Integer = 0
            ' get value in input file
            For LineCtr = 0 To _list.Count - 1
                tempdata = _list(LineCtr)
                If InStr(tempdata, "[" & ParameterName & "]=") <> 0 Then
                    ' Mid is 1-based, so Len+4 skips "[", the name, "]" and "=" counted from the
                    ' line start: for name "Path" and line "[Path]=C:\x", Mid starts at 8 and
                    ' gives "C:\x". The first matching line wins. A missing file or no match
                    ' returns "".
                    sValue = Mid(tempdata, Len(ParameterName) + 4)
                    Exit For
                End If
            Next
        End If

        Return sValue
    End Function

    Public Function FileInUse(ByVal sFile As String) As Boolean
        ' If the file can be opened for exclusive access it means that the file
        ' is no longer locked by another process.
        If System.IO.File.Exists(sFile) Then
            ' Returns True only when the exclusive open throws. A missing file, or one that opens,
            ' falls through to the default False.
            Try
                Dim iFF As Short = CShort(FreeFile())
                FileOpen(iFF, sFile, OpenMode.Binary, OpenAccess.ReadWrite, OpenShare.LockReadWrite)
                FileClose(iFF)
            Catch
                Return True
            End Try
        End If
    End Function

    Public Function GetInquiry() As Integer
        Dim LicenseResult As Integer = Mac2.Status(CStr(Yearnum), False)
        ' A status of 3 shows the license form modally. The code is returned either way, so
        ' callers can decide whether to stop.
        If LicenseResult = 3 Then
            Dim LicenseInfo As New LicenseInfoForm()
            LicenseInfo.ShowDialog()
        End If
        Return LicenseResult
    End Function
    Public Sub GetFileUpdates(UpdaterPath As String, NetworkDLLPath As String)

    End Sub
End Module
