Imports System.Environment

Module FileRoutines
    ''' <summary>
    ''' Prefixes four of the keys and names the file, so changing it starts a separate list.
    ''' </summary>
    Private Const VersionYear = "2025"

    Public Sub CreateNewUpdateIni()
        Dim UpdatesFolder As String
        UpdatesFolder = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\BradeRia Files\Updates\"
        My.Computer.FileSystem.CreateDirectory(UpdatesFolder)
        Dim path As String = UpdatesFolder & "Updates" & VersionYear & ".ini"
        ' FileMode.Create truncates an existing list, so every stored version returns to 1.0.0.00.
        Dim fs As New System.IO.FileStream(path, System.IO.FileMode.Create, System.IO.FileAccess.Write)
        Dim sw As New System.IO.StreamWriter(fs)

        sw.WriteLine("[" & VersionYear & "ParameterXfmr]=1.0.0.00")
        sw.WriteLine("[" & VersionYear & "AddIns]=1.0.0.00")
        sw.WriteLine("[" & VersionYear & "Bridge]=1.0.0.00")
        sw.WriteLine("[" & VersionYear & "Ribbon]=1.0.0.00")
        sw.WriteLine("[CodeAnalysis_CSharp]=1.0.0.00")
        sw.WriteLine("[CodeAnalysis]=1.0.0.00")

        sw.Close()
    End Sub
    Public Function GetValueFromUpdateIni(ParameterName As String, INIPathToRead As String) As String
        Dim ParmValue As String = ""

        ' Dir returns an empty string for a missing file; the result is then empty, as for an
        ' absent key.
        If Dir(INIPathToRead) <> "" Then

            Dim NewAllLinesList As New List(Of String)
            ' Read all lines into an Array
            Dim LinesArray As Array = System.IO.File.ReadAllLines(INIPathToRead)
            'Add Array to List
            NewAllLinesList.AddRange(LinesArray)
            ' The array can be cleared to preserve memory
            Array.Clear(LinesArray, 0, LinesArray.Length)
            For uu As Integer = 0 To NewAllLinesList.Count - 1
                ' The value starts after "[", the name and "]=", so "2025Bridge" (10 chars) is
                ' read from position 14; this assumes the key begins the line.
                If InStr(NewAllLinesList(uu), "[" & ParameterName & "]=") Then
                    'we found our row
                    ParmValue = Mid(NewAllLinesList(uu), Len(ParameterName) + 4)
                    ' Only the first matching line is used.
                    Exit For
                End If
            Next uu
        End If
        Return ParmValue
    End Function
    Public Function FileInUse(ByVal sFile As String) As Boolean
        Dim nFileNum As Short
        ' A missing file, or one opened and closed cleanly, returns the default False.
        If System.IO.File.Exists(sFile) Then
            Try
                nFileNum = FreeFile() ' FreeFile() is a function.
                ' LockReadWrite fails while another program holds the file; any exception counts
                ' as in use.
                FileOpen(nFileNum, sFile, OpenMode.Binary,
                        OpenAccess.ReadWrite, OpenShare.LockReadWrite)
                FileClose(nFileNum)
            Catch ex As Exception
                Return True ' File is in use
            End Try
        End If
    End Function

    ''' <summary>
    ''' Returns False without creating the file when it is missing.
    ''' </summary>
    Public Function WriteValueToIni(IniFilePath As String, ParameterName As String, ValueToWrite As String) As Boolean
        'if the Parameter is found in the INI the it will be updated with the new information
        'if not found then it will be added
        If Dir(IniFilePath) <> "" Then
            Dim NewAllLinesList As New List(Of String)
            ' Read all lines into an Array
            Dim LinesArray As Array = System.IO.File.ReadAllLines(IniFilePath)
            'Add Array to List
            NewAllLinesList.AddRange(LinesArray)
            ' The array can be cleared to preserve memory
            Array.Clear(LinesArray, 0, LinesArray.Length)
            Dim uu As Integer
            Dim rowfound As Integer = -1
            'check to see if the value exists already
            For uu = 0 To NewAllLinesList.Count - 1
                If InStr(NewAllLinesList(uu), "[" & ParameterName & "]=") Then
                    'we found our row
                    rowfound = uu
                    Exit For
                End If
            Next uu
            ' A missing key is appended as the last line; an existing one is replaced in place.
            If rowfound = -1 Then
                'we did not find the parameter in the list, so add it to the end
                NewAllLinesList.Insert(NewAllLinesList.Count, "[" & ParameterName & "]=" & ValueToWrite)
            Else
                'this is our existing parameter
                NewAllLinesList(rowfound) = "[" & ParameterName & "]=" & ValueToWrite
            End If
            Dim AllLines As System.Collections.Generic.IEnumerable(Of String)
            ' Write the string array back into the text file
            LinesArray = NewAllLinesList.ToArray
            AllLines = TryCast(LinesArray, System.Collections.Generic.IEnumerable(Of String)) 'need to cast to .... so editor will not complain about it being an Array and not List(String)
            System.IO.File.WriteAllLines(IniFilePath, AllLines)
            Return True
        Else
            'error no file found
            Return False
        End If
    End Function
End Module
