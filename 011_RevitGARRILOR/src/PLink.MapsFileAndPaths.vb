' Keeps the form's parameter-link settings in a tab-separated text file and writes mapped values
' onto elements. GetPLinkFilePath chooses the folder for that file. It uses a folder stored in the
' project information's extensible storage if one is set, otherwise the model's own folder,
' otherwise a folder the user picks (which GetAndStoreUserSelectedProjectFilesPath stores back
' into that storage), otherwise a Documents fallback. WriteTextFileFromMaps first merges any newer
' copy of the file into the in-memory lists, using the Orig* lists as the shared baseline. It then
' writes all three lists and refreshes those baselines and DateMapsFileLastModified.
' SetElementParametersFromMappedValues writes each matching mapped value to one element and
' collects distinct messages.
Imports System.IO
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.Structure

Partial Public Class PLink
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes every ParameterMap whose MapName equals the text before the first "-[" in
    ''' UseParameterSet onto DestinationElement. For example, "Pipes-[Element2]" selects the maps
    ''' named "Pipes" and writes to their Element2ParameterName, while any set name without
    ''' "[Element2]" uses Element1ParameterName. Returns the collected messages joined by CRLF, or
    ''' "" when nothing was reported.
    ''' </summary>
    Private Function SetElementParametersFromMappedValues(DestinationElement As Element,
                                          DestinationDocument As Document,
                                          ParameterValuePairsToUse As List(Of ParameterMap),
                                          UseParameterSet As String,
                                          CurrentTransaction As Transaction) As String

        Dim GenTools As New GeneralTools

        Dim NameArr As String() = {"-["}
        ' When "-[" does not occur, Split returns the whole string as its only element, so the
        ' entire set name is used as the map name.
        Dim NameArray As String() = UseParameterSet.Split(NameArr, StringSplitOptions.None)

        Dim SearchString As String = NameArray(0)
        Dim ErrMsg As String = ""

        For Each ParameterMapItem As ParameterMap In ParameterValuePairsToUse

            If ParameterMapItem.MapName = SearchString Then
                Dim DestinationParameterName As String
                If UseParameterSet.Contains("[Element2]") Then
                    DestinationParameterName = ParameterMapItem.Element2ParameterName
                Else
                    DestinationParameterName = ParameterMapItem.Element1ParameterName
                End If
                ' A map with no parameter name for the chosen side is skipped silently rather than
                ' reported.
                If DestinationParameterName Is Nothing Then Continue For
                If DestinationParameterName = "" Then Continue For

                ' Parameters are written only when the element's document is the active one; for
                ' any other document, such as a linked model, only the fixed message below is
                ' added.
                If DestinationDocument.Equals(MyApp.ActiveUIDocument.Document) Then
                    Dim localErrMsg = GenTools.WriteElementParameters(DestinationElement,
                                                        "Both",
                                                        True,
                                                        DestinationParameterName,
                                                        ParameterMapItem.ValueToUse,
                                                        CurrentTransaction, MyDoc, "BottomLeft")
                    ' A message is appended only if its exact text is not already contained in
                    ' ErrMsg, so a failure repeated across many maps is reported once.
                    If ErrMsg = "" Then
                        ErrMsg = localErrMsg
                    Else
                        If ErrMsg.Contains(localErrMsg) = False Then
                            ErrMsg &= vbCrLf & localErrMsg
                        End If
                    End If
                Else
                    Dim NewlocalErrMsg = "Any elements in a linked model must be modified in that model."
                    If ErrMsg = "" Then
                        ErrMsg = NewlocalErrMsg
                    Else
                        If ErrMsg.Contains(NewlocalErrMsg) = False Then
                            ErrMsg &= vbCrLf & NewlocalErrMsg
                        End If
                    End If
                End If
            End If
        Next
        Return ErrMsg
    End Function
    ''' <summary>
    ''' Finds the Document for a name in GlobalDocsMapList; CentralName is compared
    ''' case-insensitively and LocalDocName is compared against the lowercased name. A Nothing name,
    ''' or no match, falls back to MyDoc.
    ''' </summary>
    Private Function GetDocumentFromDocumentName(DocName As String) As Document
        If DocName Is Nothing Then Return MyDoc

        For Each Item In GlobalDocsMapList
            If Item.CentralName.ToLower = DocName.ToLower Or Item.LocalDocName = DocName.ToLower Then
                Return Item.DocumentSource
            End If

        Next
        Return MyDoc
    End Function

    ''' <summary>
    ''' The lists passed in are edited in place by the merge step, so the caller's collections end
    ''' up holding the merged result that is then written.
    ''' </summary>
    Public Sub WriteTextFileFromMaps(ElementMaps As List(Of ElementMap),
                                     ParameterMaps As List(Of ParameterMap),
                                     MatchElementRules As List(Of MatchElementsRule))
        Dim fInfo As FileInfo
        Dim fInfoLastAccess As DateTime

        fInfo = New FileInfo(GetPLinkFilePath)
        fInfoLastAccess = fInfo.LastWriteTime
        'If there is an updated file on disk, use it instead
        'First check to see if the disk version is newer than the current version in memory
        If fInfoLastAccess > DateMapsFileLastModified Then
            Dim NewMaps = ReadElementAndParameterMapsFromTextFile(GetPLinkFilePath)
            'Read in the newer version from disk before writing the in-memory version
            If NewMaps IsNot Nothing Then
                ' Index 0 holds parameter maps, index 1 element maps and index 2 match rules, in
                ' the order the reader returns them.
                If NewMaps(0) IsNot Nothing Then 'This should be the Parameter Maps
                    Dim DiskParameterMaps As New List(Of ParameterMap)
                    DiskParameterMaps = NewMaps(0) 'There should be an array of parameter maps here
                    For Each ParamMap In DiskParameterMaps
                        If OrigParameterMaps.Contains(ParamMap) = False Then
                            ParameterMaps.Add(ParamMap)
                        End If
                    Next
                    For Each ParamMap In OrigParameterMaps
                        If DiskParameterMaps.Contains(ParamMap) = False Then
                            ParameterMaps.Remove(ParamMap)
                        End If
                    Next
                End If
                If NewMaps(1) IsNot Nothing Then 'This should be the element maps
                    Dim DiskElementMaps As New List(Of ElementMap)
                    DiskElementMaps = NewMaps(1) 'There should an array of element maps here
                    For Each ElemMap In DiskElementMaps
                        If OrigElementMaps.Contains(ElemMap) = False Then
                            ElementMaps.Add(ElemMap)
                        End If
                    Next
                    For Each ElemMap In OrigElementMaps
                        If DiskElementMaps.Contains(ElemMap) = False Then
                            ElementMaps.Remove(ElemMap)
                        End If
                    Next
                End If
                If NewMaps(2) IsNot Nothing Then 'This should be the Match Element Names
                    Dim DiskMatchElementNames As New List(Of MatchElementsRule)
                    DiskMatchElementNames = NewMaps(2) 'There should an array of match elements rules here
                    For Each ElemMapRule In DiskMatchElementNames
                        If OrigMatchElementRules.Contains(ElemMapRule) = False Then
                            MatchElementRules.Add(ElemMapRule)
                        End If
                    Next
                    For Each ElemMapRule In OrigMatchElementRules
                        If DiskMatchElementNames.Contains(ElemMapRule) = False Then
                            MatchElementRules.Remove(ElemMapRule)
                        End If
                    Next
                End If
            End If
        End If
        ' This is a second call, made after the merge; each call reads the stored folder again,
        ' may show its prompts and updates ProjectPathLabel.
        Dim fPath As String = GetPLinkFilePath()

        'Write the current data to disk

        Dim lines As New List(Of String)
        Dim LineToWrite As String
        ' Each record is one line: a type keyword, tab-separated fields in a fixed order, then
        ' empty trailing columns. Reordering the fields changes which value lands in which column
        ' of saved files.
        For Each Item As ElementMap In ElementMaps
            LineToWrite = ""
            LineToWrite = "ElementMap" & vbTab _
                             & Item.SourceUniqueID & vbTab _
                             & Item.SourceID & vbTab _
                             & Item.SourceDocumentName & vbTab _
                             & Item.SourceParameterSet & vbTab _
                             & Item.DestinationUniqueID & vbTab _
                             & Item.DestinationID & vbTab _
                             & Item.DestinationDocumentName & vbTab _
                             & Item.DestinationParameterSet & vbTab _
                             & vbTab & vbTab & vbTab
            lines.Add(LineToWrite)
        Next
        For Each Item As ParameterMap In ParameterMaps
            LineToWrite = ""
            LineToWrite = "ParameterMap" & vbTab _
                            & Item.MapName & vbTab _
                            & Item.Element1ParameterName & vbTab _
                            & Item.Element2ParameterName & vbTab _
                            & Item.ValueToUse & vbTab _
                            & Item.Prefix & vbTab _
                            & Item.Suffix & vbTab _
                            & Item.Formula & vbTab & vbTab & vbTab & vbTab
            lines.Add(LineToWrite)
        Next
        For Each Item As MatchElementsRule In MatchElementRules
            LineToWrite = ""
            LineToWrite = "MatchElementsRule" & vbTab _
                            & Item.SourceDocument & vbTab _
                            & Item.SourceCategory & vbTab _
                            & Item.SourceFamily & vbTab _
                            & Item.SourceType & vbTab _
                            & Item.SourceParameterName & vbTab _
                            & Item.ComparisonOperator & vbTab _
                            & Item.DestinationDocument & vbTab _
                            & Item.DestinationCategory & vbTab _
                            & Item.DestinationFamily & vbTab _
                            & Item.DestinationType & vbTab _
                            & Item.DestinationParameterName & vbTab _
                            & Item.RuleName & vbTab _
                            & Item.ParameterSet & vbTab _
                            & Item.SourceParameterName2 & vbTab _
                            & Item.DestinationParameterName2 & vbTab & vbTab & vbTab & vbTab & vbTab
            lines.Add(LineToWrite)
        Next
        Dim IEnum As IEnumerable(Of String) = lines.ToArray
        Try
            ' The whole file is replaced and written as UTF-16. The baselines and the timestamp
            ' are refreshed only after a successful write, so after a failure the next save still
            ' merges against the previous baseline.
            System.IO.File.WriteAllLines(fPath, IEnum, System.Text.Encoding.Unicode)
            OrigParameterMaps.Clear()
            For Each ParamMap In ParameterMaps
                OrigParameterMaps.Add(ParamMap)
            Next
            OrigElementMaps.Clear()
            For Each ElemMap In ElementMaps
                OrigElementMaps.Add(ElemMap)
            Next
            OrigMatchElementRules.Clear()
            For Each ElemMapRule In MatchElementRules
                OrigMatchElementRules.Add(ElemMapRule)
            Next
            Dim fInfo2 As New FileInfo(fPath)
            ' The file's own LastWriteTime is stored rather than the clock, so the newer-on-disk
            ' check at the top of this method fires only for writes made after this one.
            DateMapsFileLastModified = fInfo2.LastWriteTime
        Catch ex As Exception
            ' Any exception in the block lands here, including one raised while refreshing the
            ' baselines after the write.
            Autodesk.Revit.UI.TaskDialog.Show("Unable to Write Parameter Link File", "Unable to Write Parameter Link File for this Project.  Folder may be read-only.")
            Exit Sub
        End Try

    End Sub
    ''' <summary>
    ''' Returns the full path "&lt;folder&gt;ParameterLinkerMaps_&lt;model name&gt;.txt" and shows
    ''' it on ProjectPathLabel. A workshared model is named after its central model path, which may
    ''' be a cloud path; other models use their local PathName.
    ''' </summary>
    Public Function GetPLinkFilePath() As String
        'Get Revit document name
        Dim Cloudpath As String = Nothing
        Dim DirectoryPath As String
        If MyDoc.IsWorkshared = True Then
            If MyDoc.GetWorksharingCentralModelPath IsNot Nothing Then
                Cloudpath = ModelPathUtils.ConvertModelPathToUserVisiblePath(MyDoc.GetWorksharingCentralModelPath)
            End If
        End If
        Dim ProjectCentralPath As String = MyDoc.PathName
        Dim ProjectPath2 As String
        If Cloudpath <> Nothing Then
            ProjectPath2 = Cloudpath
        Else
            ProjectPath2 = ProjectCentralPath
        End If

        'Find last "\" character in string
        Dim i As Integer, greatestEnd As Integer
        ' Scans for the last backslash or forward slash (positions are 1-based), so both disk
        ' paths and cloud paths split. For "C:\Proj\Tower.rvt", greatestEnd is 8, ProjectPath is
        ' "C:\Proj\" and ProjectName "Tower.rvt" loses its last four characters to become "Tower".
        For i = 1 To Len(ProjectPath2)
            If Mid(ProjectPath2, i, 1) = "\" Or Mid(ProjectPath2, i, 1) = "/" Then
                greatestEnd = i
            End If
        Next
        Dim ProjectPath As String = ""
        Dim ProjectName As String = ""
        ' With no separator, as with an empty PathName, both parts stay empty, so the folder comes
        ' only from the steps below.
        If greatestEnd > 0 Then
            ProjectPath = Mid(ProjectPath2, 1, greatestEnd)
            ProjectName = Mid(ProjectPath2, greatestEnd + 1, Len(ProjectPath2))
            ProjectName = Strings.Left(ProjectName, Len(ProjectName) - 4)
        End If


        'Get parameter file stored with the project
        Dim ProjectPathString As String = ""
        ' The schema is built with the same GUID, vendor, field and schema name as in
        ' GetAndStoreUserSelectedProjectFilesPath, so this reads the data stored there. Any
        ' exception leaves ProjectPathString empty and the model's folder in place.
        Try
            'Get the schema
            Dim builder As New Autodesk.Revit.DB.ExtensibleStorage.SchemaBuilder(New Guid("DF0080CB-DA99-40DC-9415-E53F280AA1FD"))
            ' Set read access level - allow anyone to read the element
            builder.SetReadAccessLevel(Autodesk.Revit.DB.ExtensibleStorage.AccessLevel.Public)
            ' Set write access level - allow only the vendor to modify the element
            builder.SetWriteAccessLevel(Autodesk.Revit.DB.ExtensibleStorage.AccessLevel.Vendor)
            ' Set the vendor id.     
            builder.SetVendorId("RUSH")
            'create the fields
            Dim MyField As Autodesk.Revit.DB.ExtensibleStorage.FieldBuilder = builder.AddSimpleField("RFSharedFilesPath", GetType(String))

            ' Finally, set the Schema name. This name should NOT be localized as it is used internally to identify this Schema.     
            builder.SetSchemaName("RFProjects")
            'Register the schema
            Dim MySchema As Autodesk.Revit.DB.ExtensibleStorage.Schema = builder.Finish()
            'Create the data storage instance
            Dim IdMapStorage As New Autodesk.Revit.DB.ExtensibleStorage.Entity(MySchema)
            'Get the field references to save data
            Dim fieldPLinkPath As Autodesk.Revit.DB.ExtensibleStorage.Field = MySchema.GetField("RFSharedFilesPath")
            Dim ProjectInformationElement As Element = MyDoc.ProjectInformation
            Dim EntityProjectPath As Autodesk.Revit.DB.ExtensibleStorage.Entity = ProjectInformationElement.GetEntity(MySchema)
            If EntityProjectPath Is Nothing = False Then
                'we have input info
                Dim TestSchema As Autodesk.Revit.DB.ExtensibleStorage.Schema = EntityProjectPath.Schema
                If TestSchema Is Nothing = False Then
                    'read the data for the field
                    Try
                        'Read in the data

                        ProjectPathString = EntityProjectPath.Get(Of String)(fieldPLinkPath)
                        ' The token that GetAndStoreUserSelectedProjectFilesPath substitutes for
                        ' the profile folder is expanded back to the current user's own profile
                        ' folder.
                        If ProjectPathString.StartsWith("%UserProfile%") Then
                            Dim UserProfileFolder As String = System.Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
                            ProjectPathString = ProjectPathString.Replace("%UserProfile%", UserProfileFolder)
                        End If
                        ' A stored folder replaces the model's folder. The trailing backslash is
                        ' needed because the file name is appended to this path directly.
                        ProjectPath = ProjectPathString
                        If Strings.Right(ProjectPath, 1) <> "\" Then
                            ProjectPath &= "\"
                        End If
                    Catch ex As Exception
                        Dim ActionResult = ex.Message

                    End Try
                End If
            End If

        Catch ex As Exception
            Dim Msg = ex.Message

        End Try
        ' Normalised so that the check below only has to test for an empty string.
        If ProjectPathString Is Nothing Then
            ProjectPathString = ""
        End If
        ' The user is asked only when no folder is stored and the model's folder is unreachable.
        ' If the user cancels, the per-user Documents\BradeRia Files\Parameter Linker Files\ folder
        ' is used.
        If ProjectPathString = "" Then
            ' A stored folder skips this check entirely, so an unreachable stored folder is
            ' handled only by the CreateDirectory fallback further down.
            If Not Directory.Exists(ProjectPath) Then
                MsgBox("This tool cannot access the project central folder path.  Use the following dialog to select an alternate folder for storing project settings for all users on this project.", vbOKOnly, "Central Folder Not Accessible")
                ProjectPathString = GetAndStoreUserSelectedProjectFilesPath(MyDoc)
                If ProjectPathString <> "" Then
                    ProjectPath = ProjectPathString
                    If Strings.Right(ProjectPath, 1) <> "\" Then
                        ProjectPath &= "\"
                    End If

                Else
                    ' MyDocsPath and BradeRiaFilesPath are form-level fields, so they are also
                    ' updated here as a side effect.
                    MyDocsPath = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
                    BradeRiaFilesPath = MyDocsPath & "\BradeRia Files\"
                    My.Computer.FileSystem.CreateDirectory(BradeRiaFilesPath)
                    ProjectPath = MyDocsPath & "\BradeRia Files\Parameter Linker Files\"
                End If

            End If
        End If
        ' For one particular user domain, paths containing "data1" are rewritten by FileRoutines
        ' before use.
        If Environment.UserDomainName.ToUpper = "TT" Then
            If ProjectPath.ToLower.Contains("data1") Then
                ProjectPath = FileRoutines.ConvertNetworkProjectPathToGarnetraDFSPath(ProjectPath)
            End If
        End If
        Try
            ' CreateDirectory does nothing for an existing folder and also creates any missing
            ' parents. Any failure, such as no access or a bad path, warns the user and then
            ' switches to the Documents fallback.
            My.Computer.FileSystem.CreateDirectory(ProjectPath)
        Catch ex As System.Exception
            MsgBox("Unable to find saved file in folder: " & ProjectPath & vbCrLf & vbCrLf & "You will need to change the save path or reset the path in order to save link sets for this project.", vbOKOnly, "Missing File")
            MyDocsPath = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            BradeRiaFilesPath = MyDocsPath & "\BradeRia Files\"
            My.Computer.FileSystem.CreateDirectory(BradeRiaFilesPath)
            ProjectPath = MyDocsPath & "\BradeRia Files\Parameter Linker Files\"
            My.Computer.FileSystem.CreateDirectory(ProjectPath)
        End Try


        ' Despite its name, DirectoryPath holds the full file path, not the folder.
        DirectoryPath = ProjectPath & "ParameterLinkerMaps_" & ProjectName & ".txt"
        ProjectPathLabel.Text = "Project Linked Parameter Settings Saved To: " & DirectoryPath
        Return DirectoryPath
    End Function

    ''' <summary>
    ''' Asks for a folder through an OpenFileDialog and stores it in the project information's
    ''' extensible storage. Returns the chosen folder, or "" when the dialog is cancelled.
    ''' </summary>
    Private Function GetAndStoreUserSelectedProjectFilesPath(MyDoc As Document) As String
        Dim DirectoryPath As String = ""
        Dim frmFileDialog As OpenFileDialog
        Dim strFullPath As String
        Dim objFileInfo As FileInfo
        Dim objDirInfo As DirectoryInfo

        frmFileDialog = New OpenFileDialog
        With frmFileDialog
            .CheckPathExists = True
            .ShowReadOnly = False
            .ReadOnlyChecked = True
            .CheckFileExists = False
            .ValidateNames = False
            ' OpenFileDialog cannot pick folders, so a placeholder file name, with CheckFileExists
            ' and ValidateNames turned off, lets the user accept any folder. Only the directory
            ' part of the returned name is used.
            .FileName = "[CURRENT FOLDER]"
            .Filter = "Folders Only|Folders"
            .Title = "Set common folder path for storing project settings.  Choose one folder for all project users."
            'Get the file name for input
            Dim Result As System.Windows.Forms.DialogResult = frmFileDialog.ShowDialog
            If Result = System.Windows.Forms.DialogResult.OK Then
                objFileInfo = New FileInfo(frmFileDialog.FileName)
                objDirInfo = objFileInfo.Directory
                strFullPath = objDirInfo.FullName
                DirectoryPath = strFullPath
                'Open a transaction to write the data


                Dim t As New Transaction(MyDoc, "StoreProjectPath")
                t.Start()
                Try
                    'Get the schema
                    Dim builder As New Autodesk.Revit.DB.ExtensibleStorage.SchemaBuilder(New Guid("DF0080CB-DA99-40DC-9415-E53F280AA1FD"))
                    ' Set read access level - allow anyone to read the element
                    builder.SetReadAccessLevel(Autodesk.Revit.DB.ExtensibleStorage.AccessLevel.Public)
                    ' Set write access level - allow only the vendor to modify the element
                    builder.SetWriteAccessLevel(Autodesk.Revit.DB.ExtensibleStorage.AccessLevel.Vendor)
                    ' Set the vendor id.     
                    builder.SetVendorId("RUSH")
                    'create the fields
                    Dim MyField As Autodesk.Revit.DB.ExtensibleStorage.FieldBuilder = builder.AddSimpleField("RFSharedFilesPath", GetType(String))

                    ' Finally, set the Schema name. This name should NOT be localized as it is used internally to identify this Schema.     
                    builder.SetSchemaName("RFProjects")
                    'Register the schema
                    Dim MySchema As Autodesk.Revit.DB.ExtensibleStorage.Schema = builder.Finish()
                    'Create the data storage instance
                    Dim IdMapStorage As New Autodesk.Revit.DB.ExtensibleStorage.Entity(MySchema)
                    'Get the field references to save data
                    Dim fieldPLinkPath As Autodesk.Revit.DB.ExtensibleStorage.Field = MySchema.GetField("RFSharedFilesPath")
                    Dim UserProfileFolder As String = System.Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
                    ' The profile prefix is stored as the %UserProfile% token, so other users resolve
                    ' the path to their own profile. For example, "<profile>\Sync\Proj" is stored as
                    ' "%UserProfile%\Sync\Proj"; the folder itself is returned.
                    IdMapStorage.Set(Of String)(fieldPLinkPath, If(DirectoryPath.StartsWith(UserProfileFolder), DirectoryPath.Replace(UserProfileFolder, "%UserProfile%"), DirectoryPath))
                    ' SetEntity replaces any entity of this schema already on the element, so
                    ' choosing a folder again overwrites the previous one for every user of the
                    ' project.
                    MyDoc.ProjectInformation.SetEntity(IdMapStorage)

                Catch ex As Exception
                    MsgBox("Unable to store path information.  If this is the first time running the tools, try restarting Revit to correct the issue.  If you continue to receive this message, contact support.", vbOKOnly, "Unable To Store")
                End Try
                t.Commit()
            End If
        End With

        Return DirectoryPath
    End Function
End Class
