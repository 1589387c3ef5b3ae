' Provides helper routines for a Revit add-in. They read the user's company from the domain
' directory, append timestamped lines to a log in the Documents folder, and find a shared settings
' folder for a project. They also turn elements and categories into display strings. The folder
' lookup tries the central or local model's folder first, then a path kept in extensible storage
' on the project information element. As a last resort it prompts through
' GetAndStoreUserSelectedProjectFilesPath, which writes that storage. GetFamilyNameAndTypeString
' combines the other classification functions, and the category list and the category lookup share
' one "Parent: Sub" naming format.
#Region "Namespaces"
Imports System
Imports System.IO
Imports System.Linq
Imports System.Text
Imports System.Collections.Generic
Imports System.DirectoryServices.AccountManagement

Imports Autodesk.Revit
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes

#End Region 'Namespaces

#Region "General Tools Class"

Partial Public Class GeneralTools

#Region "Public Variables"
    Dim GlobalSheetElementResult As ICollection(Of Element)
    Dim ListOfLinkedModelElements As IList(Of Element)
#End Region

#Region "User Tools"
    ''' <summary>
    ''' Returns the company attribute of the signed-in user's directory account, but only when the
    ''' Windows domain name matches the one checked here. Any other domain, a user that is not
    ''' found, or any directory error gives an empty string, so callers never receive Nothing.
    ''' </summary>
    Public Function GetOperatingUnit() As String
        If Environment.UserDomainName.ToUpper = "CORP" Then
            Try
                Dim CompanyName As String = ""
                ' The Using blocks dispose the directory connection and the found principal even
                ' when the lookup throws into the Catch below.
                Using UserContext As New PrincipalContext(ContextType.Domain, "corp.example")
                    Dim CurrentUserName As String = Environment.UserName
                    Using FoundUser As UserPrincipalEx = UserPrincipalEx.FindByIdentity(UserContext, IdentityType.SamAccountName, CurrentUserName)
                        If Not FoundUser Is Nothing Then CompanyName = FoundUser.company
                    End Using
                End Using
                GetOperatingUnit = CompanyName
            Catch ex As Exception
                GetOperatingUnit = ""
            End Try
        Else
            GetOperatingUnit = ""
        End If
    End Function
#End Region 'User Tools

#Region "Timing Functions"
    ''' <summary>
    ''' Returns the moment it recorded, so a caller can keep the value and compare it with a later
    ''' timestamp. Each call adds one "time: message" line to TimingTest.txt in a subfolder of the
    ''' user's Documents folder.
    ''' </summary>
    Public Function RecordTimeStampToFile(ByVal MessageToWrite As String) As Date
        RecordTimeStampToFile = DateTime.Now
        Dim AppDataPath As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        Dim RFFolderPath As String = AppDataPath & "\BradeRia Files\"
        ' CreateDirectory does nothing when the folder already exists, so this is safe to run on
        ' every call and guarantees the append below has a folder to write to.
        My.Computer.FileSystem.CreateDirectory(RFFolderPath)
        Dim TempMsgFilePath As String = RFFolderPath & "TimingTest.txt"
        AppendLineInTextFile(TempMsgFilePath, RecordTimeStampToFile & ": " & MessageToWrite)
    End Function
    ''' <summary>
    ''' Appends by reading every existing line, adding the new one at the end and rewriting the
    ''' whole file as UTF-16 (Encoding.Unicode). A failed write is swallowed, so the caller never
    ''' learns that a line was lost. The work grows with the size of the file.
    ''' </summary>
    Private Sub AppendLineInTextFile(ByVal MyFileName As String, ByVal LineToWrite As String)
        Dim FileLines As String()
        Dim ListFileLines As New List(Of String)
        If File.Exists(MyFileName) Then
            FileLines = System.IO.File.ReadAllLines(MyFileName)
            ListFileLines.AddRange(FileLines)
            Try
                ListFileLines.Insert(ListFileLines.Count, LineToWrite)
                FileLines = ListFileLines.ToArray
                Try
                    System.IO.File.WriteAllLines(MyFileName, FileLines, Encoding.Unicode)
                Catch ex As Exception
                End Try
            Catch ex As Exception
            End Try
        Else
            ListFileLines.Add(LineToWrite)
            FileLines = ListFileLines.ToArray
            Try
                System.IO.File.WriteAllLines(MyFileName, FileLines, Encoding.Unicode)
            Catch ex As Exception
            End Try
        End If
    End Sub
#End Region 'Timing Functions

#Region "Revit File Storage Tools"
    ''' <summary>
    ''' Returns a folder path ending in a backslash where project settings can be shared. When the
    ''' model's own folder exists, that folder is returned at once and no storage is read. Otherwise
    ''' the function tries the path saved in the project's extensible storage, then asks the user,
    ''' then falls back to the per-user Documents folder. The result is assigned through the
    ''' function name, so that name also serves as a working variable.
    ''' </summary>
    Public Function GetOrSetCentralSharedFilesFolderPath(ByVal MyDoc As Document) As String
        Dim ModelFilePath As String = Nothing
        ' For a workshared model the central model path is used, so every user of the project
        ' resolves the same folder. A model that is not workshared, or has no central path, uses
        ' its own PathName.
        If MyDoc.IsWorkshared Then
            If Not (MyDoc.GetWorksharingCentralModelPath Is Nothing) Then
                ModelFilePath = Autodesk.Revit.DB.ModelPathUtils.ConvertModelPathToUserVisiblePath(MyDoc.GetWorksharingCentralModelPath())
            End If
        End If
        Dim LocalModelFilePath As String = MyDoc.PathName
        Dim ModelFilePathToUse As String
        If Not (ModelFilePath = Nothing) Then
            ModelFilePathToUse = ModelFilePath
        Else
            ModelFilePathToUse = LocalModelFilePath
        End If
        Dim slashloc As Integer
        ' Finds the last forward or back slash, for example in "C:\Proj\Model.rvt" slashloc
        ' becomes 8. The code then takes CentralPath = "C:\Proj\" and ModelName = "Model.rvt", and
        ' dropping four characters from the end gives "Model".
        For i As Integer = 1 To Len(ModelFilePathToUse)
            If Mid(ModelFilePathToUse, i, 1) = "\" Or Mid(ModelFilePathToUse, i, 1) = "/" Then slashloc = i
        Next
        Dim CentralPath As String = ""
        Dim ModelName As String = ""
        If slashloc > 0 Then
            CentralPath = Mid(ModelFilePathToUse, 1, slashloc)
            ModelName = Mid(ModelFilePathToUse, slashloc + 1, Len(ModelFilePathToUse))
            ModelName = Left(ModelName, Len(ModelName) - 4)
        End If
        ' If there is no slash (for example an unsaved model with an empty PathName), CentralPath
        ' is "", Directory.Exists returns False, and the stored-path lookup runs.
        If System.IO.Directory.Exists(CentralPath) Then
            Return CentralPath
        Else
            Try
                Dim tempSchemaBuilder As Autodesk.Revit.DB.ExtensibleStorage.SchemaBuilder
                ' This schema definition (GUID, access levels, vendor id, field name and schema
                ' name) must stay identical to the one in GetAndStoreUserSelectedProjectFilesPath.
                ' Otherwise the entity written there cannot be read back here.
                tempSchemaBuilder = New Autodesk.Revit.DB.ExtensibleStorage.SchemaBuilder(New Guid("DF0080CB-DA99-40DC-9415-E53F280AA1FD"))
                tempSchemaBuilder.SetReadAccessLevel(Autodesk.Revit.DB.ExtensibleStorage.AccessLevel.Public)
                tempSchemaBuilder.SetWriteAccessLevel(Autodesk.Revit.DB.ExtensibleStorage.AccessLevel.Vendor)
                tempSchemaBuilder.SetVendorId("RUSH")
                Dim tempFieldBuilder As Autodesk.Revit.DB.ExtensibleStorage.FieldBuilder
                tempFieldBuilder = tempSchemaBuilder.AddSimpleField("RFSharedFilesPath", GetType(String))
                tempSchemaBuilder.SetSchemaName("RFProjects")
                Dim tempcSchema As Autodesk.Revit.DB.ExtensibleStorage.Schema
                tempcSchema = tempSchemaBuilder.Finish()
                Dim component As Autodesk.Revit.DB.ExtensibleStorage.Entity
                component = New Autodesk.Revit.DB.ExtensibleStorage.Entity(tempcSchema)
                Dim tempcField As Autodesk.Revit.DB.ExtensibleStorage.Field
                tempcField = tempcSchema.GetField("RFSharedFilesPath")
                ' GetEntity returns an entity whose Schema is Nothing when the project information
                ' holds no data for this schema, which is why both checks are made before the
                ' field is read.
                Dim ClaimedEntity As Autodesk.Revit.DB.ExtensibleStorage.Entity = MyDoc.ProjectInformation.GetEntity(tempcSchema)
                If (Not ClaimedEntity Is Nothing) Then
                    If (Not ClaimedEntity.Schema Is Nothing) Then
                        Try
                            GetOrSetCentralSharedFilesFolderPath = ClaimedEntity.Get(Of String)(tempcField)
                            ' Stored paths may begin with the %UserProfile% token. It is expanded
                            ' to the current user's profile folder, so a path saved by one user
                            ' resolves for another, for example "%UserProfile%\Proj" becomes
                            ' "<profile>\Proj".
                            If (GetOrSetCentralSharedFilesFolderPath.StartsWith("%UserProfile%")) Then
                                Dim strUserProfilePath As String = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
                                GetOrSetCentralSharedFilesFolderPath = GetOrSetCentralSharedFilesFolderPath.Replace("%UserProfile%", strUserProfilePath)
                            End If
                            CentralPath = GetOrSetCentralSharedFilesFolderPath
                            If Not Right(CentralPath, 1) = "\" Then CentralPath = CentralPath + "\"
                        Catch ex As Exception
                        End Try
                    End If
                End If
            Catch ex As Exception
            End Try
            ' A read that fails or finds nothing leaves the return value as Nothing. Normalising
            ' it to "" lets the single comparison below decide whether the user must be asked.
            If GetOrSetCentralSharedFilesFolderPath Is Nothing Then GetOrSetCentralSharedFilesFolderPath = ""
            If GetOrSetCentralSharedFilesFolderPath = "" Then
                ' The prompt appears only when no stored path was found and the model folder is
                ' still unreachable. A stored path is used as it is, without checking that it
                ' exists.
                If Not System.IO.Directory.Exists(CentralPath) Then
                    MsgBox("This tool cannot access the project central folder path.  Use the following dialog to select an alternate folder for storing project settings for all users on this project.", MsgBoxStyle.OkOnly, "Central Folder Not Accessible")
                    GetOrSetCentralSharedFilesFolderPath = GetAndStoreUserSelectedProjectFilesPath(MyDoc)
                    If GetOrSetCentralSharedFilesFolderPath <> "" Then
                        CentralPath = GetOrSetCentralSharedFilesFolderPath
                        If Not Right(CentralPath, 1) = "\" Then CentralPath = CentralPath + "\"
                    Else
                        ' If the dialog is cancelled, settings go to the per-user
                        ' Documents\BradeRia Files\ folder, which other users of the project do not
                        ' share.
                        Dim AppDataPath As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
                        Dim RFFolderPath As String = AppDataPath & "\BradeRia Files\"
                        My.Computer.FileSystem.CreateDirectory(RFFolderPath)
                        CentralPath = AppDataPath & "\BradeRia Files\"
                    End If
                End If
            End If
            'Convert to DFS format if needed
            If Environment.UserDomainName.ToUpper = "CORP" Then
                If CentralPath.ToLower.Contains("data1") Then
                    CentralPath = FileRoutines.ConvertNetworkProjectPathToGarnetraDFSPath(CentralPath)
                End If
            End If
            ' Only paths reached through this Else branch pass the conversion above. A model
            ' folder that exists is returned earlier exactly as it was read.
            GetOrSetCentralSharedFilesFolderPath = CentralPath
        End If
    End Function
    ''' <summary>
    ''' Lets the user pick a folder, saves it in the project's extensible storage and returns it.
    ''' Cancelling returns "" and stores nothing. The folder is returned even when storing fails, so
    ''' the caller can still use it for this session.
    ''' </summary>
    Public Function GetAndStoreUserSelectedProjectFilesPath(ByVal MyDoc As Document) As String
        Dim UserSelectedFolder As String = ""
        ' An OpenFileDialog acts as a folder picker. With CheckFileExists and ValidateNames off,
        ' the placeholder file name can be accepted inside any folder, and the folder is then
        ' taken from the directory part of that name.
        Dim fd As New System.Windows.Forms.OpenFileDialog
        fd.CheckPathExists = True
        fd.ShowReadOnly = False
        fd.ReadOnlyChecked = True
        fd.CheckFileExists = False
        fd.ValidateNames = False
        fd.FileName = "[CURRENT FOLDER]"
        fd.Filter = "Folders Only|Folders"
        fd.Title = "Set common folder path for storing project settings.  Choose one folder for all project users."
        Dim ReturnItem As System.Windows.Forms.DialogResult = fd.ShowDialog
        If ReturnItem = System.Windows.Forms.DialogResult.OK Then 'dialog returns OK (rather than CANCEL)
            Dim firstFile As System.IO.FileInfo = New System.IO.FileInfo(fd.FileName)
            Dim dInfo As System.IO.DirectoryInfo = firstFile.Directory
            UserSelectedFolder = dInfo.FullName
            'Store Central File Path using ExtensibleStorage
            Dim tempTransaction As Autodesk.Revit.DB.Transaction
            ' SetEntity changes the document, so it must run inside an open transaction. The
            ' transaction is committed even when storing failed and the message was shown.
            tempTransaction = New Autodesk.Revit.DB.Transaction(MyDoc, "StoreProjectPath")
            tempTransaction.Start()
            Try
                Dim tempSchemaBuilder As Autodesk.Revit.DB.ExtensibleStorage.SchemaBuilder
                tempSchemaBuilder = New Autodesk.Revit.DB.ExtensibleStorage.SchemaBuilder(New Guid("DF0080CB-DA99-40DC-9415-E53F280AA1FD"))
                tempSchemaBuilder.SetReadAccessLevel(Autodesk.Revit.DB.ExtensibleStorage.AccessLevel.Public)
                tempSchemaBuilder.SetWriteAccessLevel(Autodesk.Revit.DB.ExtensibleStorage.AccessLevel.Vendor)
                tempSchemaBuilder.SetVendorId("RUSH")
                Dim tempFieldBuilder As Autodesk.Revit.DB.ExtensibleStorage.FieldBuilder
                tempFieldBuilder = tempSchemaBuilder.AddSimpleField("RFSharedFilesPath", GetType(String))
                tempSchemaBuilder.SetSchemaName("RFProjects")
                Dim tempcSchema As Autodesk.Revit.DB.ExtensibleStorage.Schema
                tempcSchema = tempSchemaBuilder.Finish()
                Dim component As Autodesk.Revit.DB.ExtensibleStorage.Entity
                component = New Autodesk.Revit.DB.ExtensibleStorage.Entity(tempcSchema)
                Dim tempcField As Autodesk.Revit.DB.ExtensibleStorage.Field
                tempcField = tempcSchema.GetField("RFSharedFilesPath")
                ' A folder under the current user's profile is stored with that prefix replaced by
                ' %UserProfile%, for example "<profile>\Proj" becomes "%UserProfile%\Proj".
                ' GetOrSetCentralSharedFilesFolderPath expands the token again for whoever reads
                ' it.
                Dim strUserProfilePath As String = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
                ' The value is stored in tokenized form so it resolves per user when read back;
                ' the folder itself is returned.
                component.Set(Of String)(tempcField, If(UserSelectedFolder.StartsWith(strUserProfilePath), UserSelectedFolder.Replace(strUserProfilePath, "%UserProfile%"), UserSelectedFolder))
                MyDoc.ProjectInformation.SetEntity(component)
            Catch ex As Exception
                MsgBox("Unable to store path information.  If this is the first time running the tools, try restarting Revit to correct the issue.  If you continue to receive this message, contact support.", MsgBoxStyle.OkOnly, "Unable To Store")
            End Try
            tempTransaction.Commit()
        End If
        Return UserSelectedFolder
    End Function
#End Region

#Region "Element Classification Routines"
    ''' <summary>
    ''' Returns a family-like label for any element, never Nothing. Elements with no category get
    ''' their .NET type name. Circuits get their panel name, family instances their family name, and
    ''' other elements their type's family name. Known type names get special handling. Any
    ''' exception falls back to the type name and then to the element name.
    ''' </summary>
    Public Function GetFamilyStringFromElement(ByVal ElementToProcess As Element, _
     ByVal MyDoc As Document) As String
        If (ElementToProcess Is Nothing) Then
            Return ""
        Else
            Dim FamString As String = ""
            Try
                If ElementToProcess.Category Is Nothing Then
                    Try
                        FamString = ElementToProcess.GetType.Name
                    Catch ex As Exception
                        FamString = ElementToProcess.Name
                    End Try
                    Dim PossibleElementType As String = ""
                    Try
                        Dim tempElementType As ElementType = TryCast(ElementToProcess, ElementType)
                        If Not tempElementType Is Nothing Then
                            PossibleElementType = ""
                        End If
                    Catch ex As Exception
                        Dim noget As String = ""
                    End Try
                    If Not (PossibleElementType = "") And FamString = "ElementType" Then FamString = PossibleElementType
                ElseIf ElementToProcess.Category.Id.IntegerValue = BuiltInCategory.OST_ElectricalCircuit _
                 Or ElementToProcess.Category.Id.IntegerValue = -2008152 Then
                    Dim tempElectricalSystem As Electrical.ElectricalSystem = TryCast(ElementToProcess, _
                     Electrical.ElectricalSystem)
                    If Not tempElectricalSystem Is Nothing Then
                        FamString = tempElectricalSystem.PanelName
                    End If
                Else
                    Dim tempFamInstance As FamilyInstance = TryCast(ElementToProcess, FamilyInstance)
                    If Not tempFamInstance Is Nothing Then
                        FamString = tempFamInstance.Symbol.Family.Name
                    Else
                        'For System Families there are no FamilyInstance elements
                        Try
                            Dim tempElementType As ElementType = Nothing
                            ' An element that is itself a type is used directly. Otherwise its
                            ' type is fetched through GetTypeId, so an instance and its type give
                            ' the same family name.
                            tempElementType = TryCast(ElementToProcess, ElementType)
                            If tempElementType Is Nothing Then
                                tempElementType = ElementToProcess.Document.GetElement(ElementToProcess.GetTypeId)
                            End If
                            If Not tempElementType Is Nothing Then
                                FamString = tempElementType.FamilyName
                            Else
                                FamString = ElementToProcess.GetType.Name
                            End If
                            'Workaround for Dynamo Element Type creation bug
                            '===============================================
                            'ElementTypes Imported from Dynamo are instances rather than classes and do not return correct Family Name.
                            'Also, family name is sometimes null, resulting in System.NullReferenceException
                            If FamString.ToLower = "familysymbol" Then
                                Try
                                    Dim tempFType As FamilySymbol = TryCast(ElementToProcess, FamilySymbol)
                                    FamString = tempFType.Family.Name
                                Catch ex As Exception
                                    'Workaround for Dynamo bug
                                    Dim strTest As String = ex.Message
                                End Try
                            ElseIf FamString.ToLower = "independenttag" Then
                                Dim tempFType As FamilySymbol = TryCast(ElementToProcess.Document.GetElement(ElementToProcess.GetTypeId), FamilySymbol)
                                FamString = tempFType.Family.Name
                            ElseIf FamString.ToLower = "roomtagtype" Then
                                Try
                                    Dim tempFType As Architecture.RoomTagType = TryCast(ElementToProcess, Architecture.RoomTagType)
                                    If Not (tempFType Is Nothing) Then
                                        FamString = tempFType.FamilyName
                                    End If
                                Catch ex As Exception
                                    Dim tempText As String = ""
                                End Try
                            ElseIf FamString.ToLower = "spacetagtype" Then
                                Try
                                    Dim tempFType As Mechanical.SpaceTagType = TryCast(ElementToProcess, Mechanical.SpaceTagType)
                                    If Not (tempFType Is Nothing) Then
                                        FamString = tempFType.FamilyName
                                    End If
                                Catch ex As Exception
                                    Dim tempText As String = ""
                                End Try
                            ElseIf FamString.ToLower = "importinstance" Then
                                'Get Category String instead
                                FamString = ElementToProcess.Category.Name.ToString
                            End If
                            ' Any label containing "view" may be refined. A template view gets
                            ' "Template" appended, for example "ViewPlan" becomes
                            ' "ViewPlanTemplate". A viewport showing a legend gets "Legend"
                            ' prepended, for example "Viewport" becomes "LegendViewport".
                            If FamString.ToLower.Contains("view") Then
                                Dim tempView As View = TryCast(ElementToProcess, View)
                                If Not (tempView Is Nothing) Then
                                    Try
                                        If tempView.IsTemplate Then
                                            FamString = FamString & "Template"
                                        End If
                                    Catch ex As Exception
                                        Dim tempText As String = ex.Message
                                    End Try
                                End If
                                Dim tempViewport As Viewport = TryCast(ElementToProcess, Viewport)
                                If Not (tempViewport Is Nothing) Then
                                    Try
                                        Dim tempView2 As View = TryCast(ElementToProcess.Document.GetElement(tempViewport.ViewId), View)
                                        If tempView2.ViewType = ViewType.Legend Then
                                            FamString = "Legend" & FamString
                                        End If
                                    Catch ex As Exception
                                        Dim tempText As String = ex.Message
                                    End Try
                                End If
                            End If
                        Catch ex As Exception
                            FamString = ElementToProcess.Name
                        End Try
                    End If
                End If
            Catch ex As Exception
                Try
                    FamString = ElementToProcess.GetType.Name
                Catch ex2 As Exception
                    FamString = ElementToProcess.Name
                End Try
            End Try
            GetFamilyStringFromElement = FamString
        End If
    End Function
    ''' <summary>
    ''' Builds "[category]-&gt;family" and appends ": type" only when the type string differs from
    ''' the family name. For example, category "Doors", family "Single" and type "36in" give
    ''' "[Doors]-&gt;Single: 36in", while a family and type that are both "Wall" give
    ''' "[Walls]-&gt;Wall".
    ''' </summary>
    Public Function GetFamilyNameAndTypeString(ByVal FamilyElementToProcess As Element, _
     ByVal MyDoc As Document) As String
        If (FamilyElementToProcess Is Nothing) Then
            Return ""
        Else
            Dim strFamName As String = GetFamilyStringFromElement(FamilyElementToProcess, MyDoc)
            Dim strFamType As String = GetTypeStringFromElement(FamilyElementToProcess, MyDoc)
            Dim strOriginalFamName As String = strFamName
            strFamName = "[" & GetCategoryString(FamilyElementToProcess, MyDoc) & "]->" & strFamName
            If Not (strOriginalFamName = strFamType) Then strFamName = strFamName & ": " & strFamType
            GetFamilyNameAndTypeString = strFamName
        End If
    End Function
    ''' <summary>
    ''' Returns the element's category name, prefixed "Parent: " for subcategories and suffixed with
    ''' the view kind for plan, 3D and section views. Any category whose name contains ".dwg"
    ''' becomes "CAD Links", and an element with no category, or any error, gives "System".
    ''' </summary>
    Public Function GetCategoryString(ByVal FamilyElementToProcess As Element, _
     ByVal MyDoc As Document) As String
        If (FamilyElementToProcess Is Nothing) Then
            Return ""
        Else
            'Ignore View Name as a Type String, add View Type
            Dim ViewTypeString As String = ""
            Dim CategoryString As String
            Try
                ' The checks run from ViewPlan to View3D to ViewSection, and the first match wins.
                ' Other view kinds leave the suffix empty, so their category name is returned
                ' alone.
                Dim testIsView As View = TryCast(FamilyElementToProcess, View)
                If Not testIsView Is Nothing Then
                    Dim testIsPlan As ViewPlan = TryCast(FamilyElementToProcess, ViewPlan)
                    If Not testIsPlan Is Nothing Then
                        ViewTypeString = "Plan"
                    Else
                        Dim testIs3D As View3D = TryCast(FamilyElementToProcess, View3D)
                        If Not testIs3D Is Nothing Then
                            ViewTypeString = "3D"
                        Else
                            Dim testIsSection As ViewSection = TryCast(FamilyElementToProcess, ViewSection)
                            If Not testIsSection Is Nothing Then
                                ViewTypeString = "Section"
                            Else
                                'Keep going down list
                            End If
                        End If
                    End If
                Else
                    'Not a view
                End If
            Catch ex As Exception
                Dim tempText As String = ""
            End Try
            Try
                If FamilyElementToProcess.Category Is Nothing Then
                    CategoryString = "System"
                Else
                    Dim tempCategoryString As String = FamilyElementToProcess.Category.Name.ToString
                    If tempCategoryString.ToLower.Contains(".dwg") Then
                        tempCategoryString = "CAD Links"
                    End If
                    If Not (FamilyElementToProcess.Category.Parent Is Nothing) Then tempCategoryString = FamilyElementToProcess.Category.Parent.Name.ToString & ": " & tempCategoryString
                    ' The suffix is joined with no separator, so a plan view in the "Views"
                    ' category gives "ViewsPlan".
                    CategoryString = tempCategoryString & ViewTypeString
                End If
            Catch ex As Exception
                CategoryString = "System"
            End Try
            GetCategoryString = CategoryString
        End If
    End Function
    ''' <summary>
    ''' Works like GetCategoryString but returns only the top-level category. A subcategory gives
    ''' its parent's name, with no view suffix. For example, a subcategory "Frame" under "Doors"
    ''' gives "Doors".
    ''' </summary>
    Public Function GetMainCategoryString(ByVal FamilyElementToProcess As Element, _
     ByVal MyDoc As Document) As String
        If (FamilyElementToProcess Is Nothing) Then
            Return ""
        Else
            Dim CategoryString As String
            Try
                If FamilyElementToProcess.Category Is Nothing Then
                    CategoryString = "System"
                Else
                    Dim tempCategoryString As String = FamilyElementToProcess.Category.Name.ToString
                    If tempCategoryString.ToLower.Contains(".dwg") Then
                        tempCategoryString = "CAD Links"
                    End If
                    If Not (FamilyElementToProcess.Category.Parent Is Nothing) Then
                        tempCategoryString = FamilyElementToProcess.Category.Parent.Name.ToString
                    End If
                    CategoryString = tempCategoryString
                End If
            Catch ex As Exception
                CategoryString = "System"
            End Try
            GetMainCategoryString = CategoryString
        End If
    End Function
    ''' <summary>
    ''' Searches the categories of every open document in order and returns the first match, or
    ''' Nothing. A plain name matches a top-level category, and "Parent: Sub" matches a subcategory,
    ''' the same format GetListofCategoriesAndSubcategories produces.
    ''' </summary>
    Public Function GetCategoryFromString(ByVal CurrentCategory As String, _
     ByVal MyApp As UIApplication) As Category
        GetCategoryFromString = Nothing
        For Each doc As Document In MyApp.Application.Documents
            'Document Categories
            For Each cat As Category In doc.Settings.Categories
                Try
                    If cat.Name = CurrentCategory Then
                        GetCategoryFromString = cat
                        ' Exit Function returns the value already assigned to the function name,
                        ' so the first matching document decides the result.
                        Exit Function
                    End If
                    For Each sc As Category In cat.SubCategories
                        Try
                            If (cat.Name & ": " & sc.Name = CurrentCategory) Then
                                GetCategoryFromString = sc
                                Exit Function
                            End If
                        Catch ex As Exception
                            Dim tempText As String = ""
                        End Try
                    Next
                Catch ex As Exception
                    Dim tempText As String = ""
                End Try
            Next
        Next
    End Function
    ''' <summary>
    ''' Lists the category and subcategory names of all open documents, without duplicates, in the
    ''' order first found. Categories whose names contain ".dwg" are skipped together with their
    ''' subcategories, and subcategories appear as "Parent: Sub".
    ''' </summary>
    Public Function GetListofCategoriesAndSubcategories(ByVal MyApp As UIApplication) As List(Of String)
        GetListofCategoriesAndSubcategories = New List(Of String)
        For Each doc As Document In MyApp.Application.Documents
            'Document Categories
            For Each cat As Category In doc.Settings.Categories
                Try
                    Dim catName As String = cat.Name
                    ' Continue For moves on to the next category, so no subcategory of an imported
                    ' drawing is listed either.
                    If catName.ToLower.Contains(".dwg") Then Continue For
                    If Not GetListofCategoriesAndSubcategories.Contains(catName) Then GetListofCategoriesAndSubcategories.Add(catName)
                    For Each sc As Category In cat.SubCategories
                        Try
                            If Not GetListofCategoriesAndSubcategories.Contains(catName & ": " & sc.Name) Then _
                             GetListofCategoriesAndSubcategories.Add(catName & ": " & sc.Name)
                        Catch ex As Exception
                            Dim tempText As String = ""
                        End Try
                    Next
                Catch ex As Exception
                    Dim tempText As String = ""
                End Try
            Next
        Next
    End Function
    ''' <summary>
    ''' Keeps one line per key in a tab-separated file. A line whose first four fields equal those
    ''' of LineToWrite is replaced, and if there is no such line the new one is appended. The file
    ''' is then rewritten as UTF-16, and a missing file is created holding just this line.
    ''' </summary>
    Public Sub AddOrReplaceLineInTextFile(ByVal MyFileName As String, _
     ByVal LineToWrite As String)
        Dim FileLines As String()
        Dim ListFileLines As New List(Of String)
        If File.Exists(MyFileName) Then
            FileLines = System.IO.File.ReadAllLines(MyFileName)
            ListFileLines.AddRange(FileLines)
            Try
                Dim TypeFound As Boolean = False
                For k As Integer = 0 To ListFileLines.Count - 1
                    Try
                        If ListFileLines(k).Trim = "" Then Continue For
                        ' For example, "A\tB\tC\tD\t5" replaces an existing "A\tB\tC\tD\t3" but
                        ' not "A\tB\tC\tE\t3". A line with fewer than four fields throws when
                        ' indexed, is reported in a dialog and is kept unchanged.
                        Dim ArrayItems() As String = ListFileLines(k).Split(vbTab)
                        Dim ArrayItemsToWrite As String() = LineToWrite.Split(vbTab)
                        If ArrayItems(0) = ArrayItemsToWrite(0) _
                         And ArrayItems(1) = ArrayItemsToWrite(1) _
                         And ArrayItems(2) = ArrayItemsToWrite(2) _
                         And ArrayItems(3) = ArrayItemsToWrite(3) _
                         Then
                            ListFileLines(k) = LineToWrite
                            TypeFound = True
                            ' Only the first matching line is replaced, so duplicate keys that are
                            ' already in the file stay as they are.
                            Exit For
                        End If
                    Catch ex As Exception
                        TaskDialog.Show("Read Error", "Error reading line " & CStr(k + 1) & " of file: " & MyFileName & " .  This line will be skipped." & vbCrLf & vbCrLf & _
                         "Contents of entry with error: " & ListFileLines(k) & vbCrLf & vbCrLf & ex.Message)
                    End Try
                Next
                ' Inserting at Count appends the line, so a new key always goes to the end of the
                ' file.
                If Not TypeFound Then ListFileLines.Insert(ListFileLines.Count, LineToWrite)
                FileLines = ListFileLines.ToArray
                Try
                    System.IO.File.WriteAllLines(MyFileName, FileLines, Encoding.Unicode)
                Catch ex As Exception
                    TaskDialog.Show("Unable to Write History File", "Unable to Write History File for this Project.  Folder may be read-only.")
                End Try
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Read Error")
            End Try
        Else
            ListFileLines.Add(LineToWrite)
            FileLines = ListFileLines.ToArray
            Try
                System.IO.File.WriteAllLines(MyFileName, FileLines, Encoding.Unicode)
            Catch ex As Exception
                TaskDialog.Show("Unable to Write History File", "Unable to Write History File for this Project.  Folder may be read-only.")
            End Try
        End If
    End Sub
#End Region 'Element Classification Routines

End Class

#End Region 'General Tools Class
