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

    ''' <summary>
    ''' The value of "[ParameterName]=" in the ini (the first line holding it, case-sensitive), or ""
    ''' when the file or the key is missing.
    ''' </summary>
    Public Function ReadValueFromIni(ByVal ParameterName As String, ByVal INIPathToRead As String) As String
        Return GetValueFromUpdateIni(ParameterName, INIPathToRead)
    End Function

    ''' <summary>
    ''' The company settings file that the Ribbon copies from the network at start-up.
    ''' </summary>
    Public Const BradeRiaIniPath As String = "C:\Revit\Common\BradeRia.ini"

    ''' <summary>
    ''' A value of the company settings (DatabasesNetworkPath, FamiliesNetworkPath1,
    ''' {year}AddinsNetworkPath ...), "" when missing.
    ''' </summary>
    Public Function GetValueFromIni(ByVal ParameterName As String) As String
        Return ReadValueFromIni(ParameterName, BradeRiaIniPath)
    End Function

    ''' <summary>
    ''' The file name after the last backslash ("C:\a\b.rfps" gives "b.rfps"); the whole text when it
    ''' has none.
    ''' </summary>
    Public Function NameOnlyFromFullPath(ByVal FileFullPath As String) As String
        Return FileFullPath.Substring(FileFullPath.LastIndexOf("\") + 1)
    End Function

    Public Function FolderFromFileName(ByVal FileFullPath As String) As String
        ' VB turns the string into a char array here. For "C:\a\b.rfps" the last backslash is at
        ' 4, so "C:\a\" is returned. With no backslash the index is -1, so an empty string is
        ' returned.
        Dim LocSlash As Integer = FileFullPath.LastIndexOfAny("\")
        LocSlash = LocSlash + 1
        Return FileFullPath.Substring(0, LocSlash)
    End Function

    ''' <summary>
    ''' The name after the last backslash when that file exists (the path itself for an existing file
    ''' in the current folder), else an empty string. ProjectSetup and ParameterXfmrForm use it.
    ''' </summary>
    Public Function ExtractFilename(ByVal filepath As String) As String
        If filepath.Trim.EndsWith("\") Then Return String.Empty

        Dim iLastDirSeparatorPosition = filepath.LastIndexOf("\"c)

        If iLastDirSeparatorPosition = -1 Then
            ' No directory separator found
            Dim sCurrentDirFileName = Environment.CurrentDirectory & IO.Path.DirectorySeparatorChar & filepath
            If System.IO.File.Exists(sCurrentDirFileName) Then Return filepath
            Return String.Empty
        Else
            If IO.File.Exists(filepath) Then Return filepath.Substring(iLastDirSeparatorPosition + 1)
            Return String.Empty
        End If

    End Function

    ''' <summary>The folder part of the path, up to its last "\" or "/" (empty when it has none).</summary>
    Public Function ExtractFolderFromPath(ByVal myFileName As String) As String

        Dim i As Integer, X As Integer
        Dim sChar As String, strFolder As String, sFilename As String

        For i = 1 To Len(myFileName)
            sChar = Mid(myFileName, i, 1)
            If sChar = "\" Or sChar = "/" Then
                X = i
            End If
        Next i

        sFilename = ""
        strFolder = ""

        If X > 0 Then
            strFolder = Mid(myFileName, 1, X)
        Else
            strFolder = ""
        End If

        Return strFolder

    End Function

    ''' <summary>
    ''' Appends one line, stamped with the date and time, to the log file (the file and its folder are
    ''' made when missing). A log that can't be written is passed over.
    ''' </summary>
    Public Sub WriteorCreateLog(ByVal LogFilePath As String, ByVal TextToWrite As String)
        Try
            My.Computer.FileSystem.CreateDirectory(System.IO.Path.GetDirectoryName(LogFilePath))
            System.IO.File.AppendAllText(LogFilePath, DateTime.Now.ToString() & vbTab & TextToWrite & vbCrLf)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Callers pass project paths on a "data1" share (CORP domain) to have them written as the
    ''' company's DFS path. Nothing in the repository names that DFS namespace, so the path is given
    ''' back as it is.
    ''' </summary>
    Public Function ConvertNetworkProjectPathToGarnetraDFSPath(ByVal NetworkPath As String) As String
        Return NetworkPath
    End Function

    ''' <summary>
    ''' Callers pass a share path (TT domain) to have it replaced by the closest copy of that resource.
    ''' Nothing in the repository names the copies, so the path is given back as it is.
    ''' </summary>
    Public Function ConvertPathToClosestTTNetworkResource(ByVal NetworkPath As String) As String
        Return NetworkPath
    End Function

    ''' <summary>
    ''' Takes a finished task off the RF Automation task list: the first line that matches the row
    ''' (trailing tabs aside) is removed and the file written back.
    ''' </summary>
    Public Sub RemoveLineFromRFAutomationFile(ByVal TaskFilePath As String, ByVal LineToRemove As String)
        If Not System.IO.File.Exists(TaskFilePath) Then Exit Sub
        Dim Lines As New List(Of String)(System.IO.File.ReadAllLines(TaskFilePath))
        Dim Index As Integer = Lines.FindIndex(Function(l) l.TrimEnd(vbTab.ToCharArray()) = LineToRemove.TrimEnd(vbTab.ToCharArray()))
        If Index = -1 Then Exit Sub
        Lines.RemoveAt(Index)
        ' Written back as UTF-16, as RFAutomationTaskTemplate writes and appends to the list.
        System.IO.File.WriteAllLines(TaskFilePath, Lines, System.Text.Encoding.Unicode)
    End Sub

    ''' <summary>
    ''' Copies the RF Automator program (RFAutomator.exe) from the add-ins network folder of the company
    ''' settings ({year}AddinsNetworkPath) to Documents\BradeRia Files\RFAutomation (when the network
    ''' copy is there) and starts the local copy; says so when there is none.
    ''' </summary>
    Public Sub CopyAndOpenRFAutomator()
        Dim LocalFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\BradeRia Files\RFAutomation\"
        Dim LocalExe As String = LocalFolder & "RFAutomator.exe"
        Dim NetworkFolder As String = GetValueFromIni(VersionYear & "AddinsNetworkPath")
        Try
            If NetworkFolder <> "" AndAlso System.IO.File.Exists(System.IO.Path.Combine(NetworkFolder, "RFAutomator.exe")) Then
                My.Computer.FileSystem.CreateDirectory(LocalFolder)
                System.IO.File.Copy(System.IO.Path.Combine(NetworkFolder, "RFAutomator.exe"), LocalExe, True)
            End If
        Catch ex As Exception
        End Try
        If System.IO.File.Exists(LocalExe) Then
            Process.Start(New ProcessStartInfo() With {.FileName = LocalExe, .UseShellExecute = True})
        Else
            MsgBox("The RF Automator could not be found on your computer or the network drive.")
        End If
    End Sub

#Region "Translations"
    ' The translations of the tools' texts. They are kept in Documents\BradeRia Files\RFTranslations.txt
    ' (UTF-16): a line "PreferredLanguage<tab>language", then one line per text and language,
    ' "language<tab>English text<tab>translation<tab>the user's improvement". Tabs, line breaks and
    ' backslashes inside a text are written as \t, \r, \n and \\.

    ''' <summary>Every translation read (the user's file, or a downloaded one while RFTranslate merges).</summary>
    Public GlobalTranslationMaps As List(Of TranslationMap)
    ''' <summary>The languages in the translations, English first.</summary>
    Public ListOfLanguages As New List(Of String) From {"English"}
    ''' <summary>The language the forms are shown in ("English" shows the texts as written).</summary>
    Public PreferredLanguage As String = "English"
    Public TranslationsFilePath As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\BradeRia Files\RFTranslations.txt"

    ''' <summary>The English text of each control translated so far and the text last shown for it, so a
    ''' form can be translated again.</summary>
    Private ReadOnly OriginalTexts As New System.Runtime.CompilerServices.ConditionalWeakTable(Of Object, String())

    Private Function EscapeTranslationText(ByVal Text As String) As String
        Return If(Text, "").Replace("\", "\\").Replace(vbTab, "\t").Replace(vbCr, "\r").Replace(vbLf, "\n")
    End Function

    Private Function UnescapeTranslationText(ByVal Text As String) As String
        Dim Result As New System.Text.StringBuilder
        Dim i As Integer = 0
        While i < Text.Length
            If Text(i) = "\"c AndAlso i + 1 < Text.Length Then
                Select Case Text(i + 1)
                    Case "t"c : Result.Append(vbTab)
                    Case "r"c : Result.Append(vbCr)
                    Case "n"c : Result.Append(vbLf)
                    Case Else : Result.Append(Text(i + 1))
                End Select
                i += 2
            Else
                Result.Append(Text(i))
                i += 1
            End If
        End While
        Return Result.ToString()
    End Function

    ''' <summary>
    ''' Reads the translations file into GlobalTranslationMaps (in place of what it held), sets
    ''' PreferredLanguage when the file names one and lists the languages. A missing file leaves the
    ''' list empty.
    ''' </summary>
    Public Sub ReadTranslationMapsFromTextFile(ByVal FilePath As String)
        GlobalTranslationMaps = New List(Of TranslationMap)
        ListOfLanguages = New List(Of String) From {"English"}
        If FilePath = "" OrElse Not System.IO.File.Exists(FilePath) Then Exit Sub
        For Each Line As String In System.IO.File.ReadAllLines(FilePath)
            Dim Fields As String() = Line.Split(vbTab.ToCharArray())
            If Fields(0) = "PreferredLanguage" Then
                If Fields.Length > 1 AndAlso Fields(1) <> "" Then PreferredLanguage = Fields(1)
            ElseIf Fields.Length >= 3 Then
                Dim Map As New TranslationMap
                Map.Language = Fields(0)
                Map.Text = UnescapeTranslationText(Fields(1))
                Map.Translation = UnescapeTranslationText(Fields(2))
                Map.MyTranslationImprovement = If(Fields.Length > 3, UnescapeTranslationText(Fields(3)), "")
                If Not GlobalTranslationMaps.Contains(Map) Then GlobalTranslationMaps.Add(Map)
                If Not ListOfLanguages.Contains(Map.Language) Then ListOfLanguages.Add(Map.Language)
            End If
        Next
        If Not ListOfLanguages.Contains(PreferredLanguage) Then ListOfLanguages.Add(PreferredLanguage)
    End Sub

    ''' <summary>Writes PreferredLanguage and GlobalTranslationMaps to the translations file.</summary>
    Public Sub WriteTextFileFromMaps()
        Dim Lines As New List(Of String) From {"PreferredLanguage" & vbTab & PreferredLanguage}
        If GlobalTranslationMaps IsNot Nothing Then
            For Each Map As TranslationMap In GlobalTranslationMaps
                Lines.Add(Map.Language & vbTab & EscapeTranslationText(Map.Text) & vbTab & EscapeTranslationText(Map.Translation) & vbTab & EscapeTranslationText(Map.MyTranslationImprovement))
            Next
        End If
        My.Computer.FileSystem.CreateDirectory(System.IO.Path.GetDirectoryName(TranslationsFilePath))
        System.IO.File.WriteAllLines(TranslationsFilePath, Lines, System.Text.Encoding.Unicode)
    End Sub

    ''' <summary>
    ''' The text in the preferred language: the user's improvement, else the translation, else the
    ''' text itself (always the text itself for English). The translations are read on first use.
    ''' </summary>
    Public Function TranslateThisText(ByVal TextToTranslate As String) As String
        If GlobalTranslationMaps Is Nothing Then ReadTranslationMapsFromTextFile(TranslationsFilePath)
        If PreferredLanguage = "English" OrElse String.IsNullOrEmpty(TextToTranslate) Then Return TextToTranslate
        Dim Index As Integer = GlobalTranslationMaps.IndexOf(New TranslationMap With {.Language = PreferredLanguage, .Text = TextToTranslate})
        If Index = -1 Then Return TextToTranslate
        Dim Map As TranslationMap = GlobalTranslationMaps(Index)
        If Map.MyTranslationImprovement <> "" Then Return Map.MyTranslationImprovement
        If Map.Translation <> "" Then Return Map.Translation
        Return TextToTranslate
    End Function

    ''' <summary>
    ''' Shows a form in the preferred language: its caption, its controls' texts, grid column headers
    ''' and menu and tool strip items, each from its English text (the one it had when first translated,
    ''' or the one the code set since).
    ''' IsFirstLoad (when the form opens) reads the translations file first; False (after the language
    ''' window closed) uses the translations already read.
    ''' </summary>
    Public Sub TranslateThisForm(ByVal FormToTranslate As Control, ByVal IsFirstLoad As Boolean)
        If IsFirstLoad OrElse GlobalTranslationMaps Is Nothing Then ReadTranslationMapsFromTextFile(TranslationsFilePath)
        TranslateControl(FormToTranslate)
    End Sub

    Private Sub TranslateItemText(ByVal Item As Object, ByVal CurrentText As String, ByVal SetText As Action(Of String))
        Dim Texts As String() = Nothing
        If Not OriginalTexts.TryGetValue(Item, Texts) Then
            Texts = {CurrentText, CurrentText}
            OriginalTexts.Add(Item, Texts)
        ElseIf CurrentText <> Texts(1) Then
            Texts(0) = CurrentText ' the code set a new text since the last translation
        End If
        Texts(1) = TranslateThisText(Texts(0))
        SetText(Texts(1))
    End Sub

    Private Sub TranslateControl(ByVal MyControl As Control)
        If Not (TypeOf MyControl Is TextBoxBase OrElse TypeOf MyControl Is ComboBox OrElse TypeOf MyControl Is ListControl OrElse TypeOf MyControl Is WebBrowserBase) Then ' a browser's Text can't be set
            TranslateItemText(MyControl, MyControl.Text, Sub(t) MyControl.Text = t)
        End If
        Dim Grid As DataGridView = TryCast(MyControl, DataGridView)
        If Grid IsNot Nothing Then
            For Each Column As DataGridViewColumn In Grid.Columns
                Dim C As DataGridViewColumn = Column
                TranslateItemText(C, C.HeaderText, Sub(t) C.HeaderText = t)
            Next
        End If
        Dim Strip As ToolStrip = TryCast(MyControl, ToolStrip)
        If Strip IsNot Nothing Then
            For Each Item As ToolStripItem In Strip.Items
                TranslateToolStripItem(Item)
            Next
        End If
        For Each Child As Control In MyControl.Controls
            TranslateControl(Child)
        Next
    End Sub

    Private Sub TranslateToolStripItem(ByVal Item As ToolStripItem)
        TranslateItemText(Item, Item.Text, Sub(t) Item.Text = t)
        Dim Menu As ToolStripDropDownItem = TryCast(Item, ToolStripDropDownItem)
        If Menu IsNot Nothing Then
            For Each SubItem As ToolStripItem In Menu.DropDownItems
                TranslateToolStripItem(SubItem)
            Next
        End If
    End Sub
#End Region

    ''' <summary>A workbook open in a running Excel: its display name (the file's path) and the workbook.</summary>
    Public Class ExcelFile
        Public DisplayName As String
        Public BoundObject As Object
    End Class

    ''' <summary>
    ''' Lists the workbooks that running Excel instances have open. There is no running Excel (nor a
    ''' running object table) here, so the list is empty and the callers go on to open the file themselves.
    ''' </summary>
    Public Class ExcelHelper
        Public Shared Function GetRunningExcelFiles() As List(Of ExcelFile)
            Return New List(Of ExcelFile)
        End Function
    End Class

End Module

''' <summary>
''' One text of the tools in one language; two maps are the same when their language and text are.
''' </summary>
Public Class TranslationMap
    Public Property Language As String = ""
    Public Property Text As String = ""
    Public Property Translation As String = ""
    Public Property MyTranslationImprovement As String = ""

    Public Overrides Function Equals(obj As Object) As Boolean
        Dim Other As TranslationMap = TryCast(obj, TranslationMap)
        Return Other IsNot Nothing AndAlso Other.Language = Language AndAlso Other.Text = Text
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return (If(Language, "") & vbTab & If(Text, "")).GetHashCode()
    End Function
End Class
