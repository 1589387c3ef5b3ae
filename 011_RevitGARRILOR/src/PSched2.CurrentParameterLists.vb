Imports System.DirectoryServices
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Security.Permissions
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic
Imports Autodesk.Revit.DB

Partial Public Class PSched2
    Inherits System.Windows.Forms.Form

    ' Excel Variables

    Private Function GetTypeParameterSetIterator(CurrentElem As Element) As ParameterSetIterator
        Try
            Dim MyFamInstance As FamilyInstance = TryCast(CurrentElem, FamilyInstance)
            If MyFamInstance IsNot Nothing Then
                ' A family instance gives its type through Symbol. Other elements go through
                ' GetTypeId, and an element without a type gives no element from GetElement.
                Return DirectCast(MyFamInstance.Symbol.Parameters.GetEnumerator(), ParameterSetIterator)
            Else
                Dim ElemTypeID As ElementId = CurrentElem.GetTypeId()
                If ElemTypeID IsNot Nothing Then
                    Dim MyElemType As Element = MyDoc.GetElement(ElemTypeID)
                    If MyElemType IsNot Nothing Then
                        Return DirectCast(MyElemType.Parameters.GetEnumerator(), ParameterSetIterator)
                    End If
                End If
            End If
        Catch ex As Exception
            Dim strDum = ""
        End Try

        ' Nothing is returned for an untyped element or on any error, so callers must check for it
        ' before iterating.
        Return Nothing
    End Function


    Private Sub GetCurrentParameterListFromCurrentDoc()
        CurrentParameterList.Clear()
        Me.NoFoundParametersLabel.Visible = False
        Dim elemIDsSelectedAtStart As Collections.Generic.ICollection(Of ElementId) = Nothing
        Dim TempTransaction As Transaction = Nothing
        Try
            Dim currentApplication As Autodesk.Revit.ApplicationServices.Application = MyDoc.Application
            If MyDoc.IsFamilyDocument Then
                ' First collect the existing shared and project parameters:
                Dim myIterator1 As FamilyParameterSetIterator = DirectCast(MyDoc.FamilyManager.Parameters.GetEnumerator(), FamilyParameterSetIterator)
                While (myIterator1.MoveNext())
                    Dim currentFamParameter As FamilyParameter = CType(myIterator1.Current, FamilyParameter)
                    Try
                        Dim AddedParamInfo As ParameterInfo = SetParamInfoFromFamilyParam(currentFamParameter)
                        If AddedParamInfo.DataType Is Nothing Then AddedParamInfo.DataType = ""
                        'So this one is a parameter only defined in the family design (and so not) in current Revit nor a shared parameter file
                        CurrentParameterList.Add(AddedParamInfo)
                    Catch ex As Exception
                        Dim strDum As String = ""
                    End Try
                End While
            Else
                'Project and type/instance params only
                'Revit project params are strictly instance (element) -based; so no need to check for type
                'look for project level param on Rooms category as example, then look at view levels of project param
                'select element id's we want to restore once done with the reading of the element id' project parameters
                elemIDsSelectedAtStart = MyUIDoc.Selection.GetElementIds()

                'also need to be sure if we do not have project parameters outside the Revit Autodesk delivered bult-in ones
                TempTransaction = New Transaction(MyDoc, "TempParameter")
                ' Everything done inside this transaction is undone by the RollBack further down,
                ' so the temporary wall and the changed bindings never stay in the project. The
                ' loops between must not commit.
                TempTransaction.Start()
                Dim CurrentProjectParameter As Autodesk.Revit.DB.Definition = Nothing

                Dim myIterator As DefinitionBindingMapIterator = MyDoc.ParameterBindings.ForwardIterator()

                'Loop through the definitions in the binding map looking for definitions
                'bound to the elements with the required category:
                'Pick up an abritrary element of type level to populate the category filter below
                'Here, the "ElemSet" variable will be better named if we ever do this processing of the project params in Revit using this fnt
                Dim ElemSet As ElementSet = GetElementSetFromCategory(BuiltInCategory.OST_Levels, MyDoc)
                Dim DefaultLevel As Level = Nothing
                For Each CurrentElem As Element In ElemSet
                    DefaultLevel = TryCast(CurrentElem, Level)
                    Exit For
                Next

                'Revit api no longer supports creation of project parameters directly to the binding map BUT you can programmatically apply/run current UI approach
                'First, create an invisible wall on the same level as the the above element in case there are no text elements in the Revit project yet. Text elements will give us the right levels and a target element in the API transaction
                Dim StartPoint As New XYZ(0.0, 0.0, 0.0)
                Dim EndPoint As New XYZ(5.0, 0.0, 0.0)
                Dim AppCreate As Autodesk.Revit.Creation.Application = MyDoc.Application.Create
                ' This needs at least one level in the project. With none, DefaultLevel stays
                ' Nothing, and this line throws into the outer Catch, which rolls back and shows
                ' the message.
                Dim invisibleWall As Wall = Wall.Create(MyDoc, Line.CreateBound(StartPoint, EndPoint), DefaultLevel.Id, False)

                Dim bindingScopeNamesCollected As New List(Of String)
                While (myIterator.MoveNext())
                    CurrentProjectParameter = myIterator.Key
                    If Not bindingScopeNamesCollected.Contains(CurrentProjectParameter.Name) Then
                        Dim CurrentBinding As Binding = myIterator.Current
                        Dim CurrentElemBinding As ElementBinding = DirectCast(myIterator.Current, ElementBinding)
                        ' A binding that already covers the wall category is left alone, because
                        ' its parameter already shows on the wall. Any other binding is re-bound
                        ' to the wall category only, so its parameter appears on the temporary
                        ' wall.
                        If Not CurrentElemBinding.Categories.Contains(invisibleWall.Category) Then
                            'Just finessing: If this category condition is met, we are hit from the above transaction parameter creation
                            'However, this indicates a SECOND parameter added with same name - Then "check category" step won't work, so we just just add below via GUID again (which fill in the actual valueset of created parameter)
                            Dim myCategory As Category
                            Dim colcats As CategorySet = currentApplication.Create.NewCategorySet()
                            'Since we are dealing with visible, parameter-based level elements mService request is below
                            'Note even though we are dealing with levels in a model, this fnt is intended to work only with ther project level parameters so categories are never checked  against other than level
                            myCategory = invisibleWall.Category
                            colcats.Insert(myCategory)
                            'Note we are only collecting names of parameters once even if they are added or not  - just so we avoid duplicating project parameters of the same name already found in project
                            bindingScopeNamesCollected.Add(CurrentProjectParameter.Name)
                            If TypeOf (CurrentBinding) Is InstanceBinding Then
                                Dim instanceBind As InstanceBinding = Nothing
                                instanceBind = currentApplication.Create.NewInstanceBinding(colcats)
                                ' ReInsert replaces the categories of the existing binding with
                                ' the wall category alone. The project's real categories come back
                                ' only through the RollBack.
                                MyDoc.ParameterBindings.ReInsert(CurrentProjectParameter, instanceBind)
                                'reset big iterater AFTER a successul ReInsert or you will crash with your project parameter as being "changed" when it wasn't
                                myIterator.Reset()
                            Else
                                Dim typeBind As TypeBinding = Nothing
                                typeBind = currentApplication.Create.NewTypeBinding(colcats)
                                MyDoc.ParameterBindings.ReInsert(CurrentProjectParameter, typeBind)
                                'reset big iterater AFTER a successul ReInsert or you will crash with your project parameter as being "changed" when it wasn't
                                myIterator.Reset()
                            End If
                        End If
                    End If
                End While
                Dim ParameterSetFromFoundElement As ParameterSet
                'Here, try getting parameters from the invisible wall above - this wall holds the project data for project parameters present
                Dim ParameterSetIter2 As DefinitionBindingMapIterator = MyDoc.ParameterBindings.ForwardIterator()
                While ParameterSetIter2.MoveNext()
                    'Hit from checking if project parameter exists or not in currently open project
                    Try
                        Dim key As Definition = ParameterSetIter2.Key
                        Dim CurrentParameterName As String
                        Dim ParameterSetIterator As ParameterSetIterator = invisibleWall.Parameters.GetEnumerator
                        While ParameterSetIterator.MoveNext()
                            'Hit for events: a) project param is NOT a child of Category named_BuiltInCategory pick category of levels for any given revit version "ParameterSet"
                            'Get parametersin instance of elem - might need to find a type as well
                            Dim CurrentParameter As Parameter = ParameterSetIterator.Current
                            ' The match is by name only, so a built-in wall parameter with the
                            ' same name as a project parameter is also taken. Only the first
                            ' instance match is kept.
                            If CurrentParameter.Definition.Name = key.Name Then
                                Try
                                    ' The instance or type label comes from where the parameter
                                    ' was found, either the wall or its type, and not from the
                                    ' binding kind.
                                    Dim AddedParamInfo As ParameterInfo = SetParamInfoFromProjectParam(CurrentParameter, "Instance")
                                    'So this one is a parameter already defined in current Revit OR a shared parameter file
                                    CurrentParameterList.Add(AddedParamInfo)
                                    Exit While
                                Catch ex As Exception
                                    CurrentParameterName = CurrentParameter.Definition.Name
                                End Try
                            End If
                        End While
                        'Project parameters must be added manually added as instance OR Type - typically "type" is wher eawefre speccing an item - but we can get both
                        ParameterSetFromFoundElement = MyDoc.GetElement(invisibleWall.GetTypeId()).Parameters
                        Dim ParameterIter3 As ParameterSetIterator = DirectCast(ParameterSetFromFoundElement.GetEnumerator(), ParameterSetIterator)
                        If ParameterIter3 IsNot Nothing Then
                            ' Unlike the instance loop, this loop does not stop at the first
                            ' match, so every type parameter with this name is added.
                            While (ParameterIter3.MoveNext())
                                Dim CurrentParameter As Parameter = ParameterIter3.Current
                                If CurrentParameter.Definition.Name = key.Name Then
                                    Try
                                        Dim AddedParamInfo As ParameterInfo = SetParamInfoFromProjectParam(CurrentParameter, "Type")
                                        CurrentParameterList.Add(AddedParamInfo)
                                    Catch ex As Exception
                                        CurrentParameterName = CurrentParameter.Definition.Name
                                    End Try
                                End If
                            End While
                        End If
                    Catch ex As Exception
                        Dim ErrMsg As String = ""
                    End Try
                End While
                ' The selection is restored only after the RollBack, because the rollback leaves
                ' Revit without its screen refresh.
                TempTransaction.RollBack()
                'Note Revit has lost its screen refresh, so restore selected elements
                MyUIDoc.Selection.SetElementIds(elemIDsSelectedAtStart)
            End If
        Catch ex As Exception
            If TempTransaction IsNot Nothing AndAlso TempTransaction.HasStarted() AndAlso Not TempTransaction.HasEnded() Then
                TempTransaction.RollBack()
                MyUIDoc.Selection.SetElementIds(elemIDsSelectedAtStart)
            End If
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Function SetParamInfoFromFamilyParam(currentParam As Autodesk.Revit.DB.FamilyParameter) As ParameterInfo

        Dim CurrentParamInfo As ParameterInfo
        'GUID
        Try
            ' A family parameter that is not shared throws on GUID, and is marked "<Not Shared>"
            ' instead of being skipped.
            CurrentParamInfo.GUID = currentParam.GUID.ToString
        Catch ex As Exception
            CurrentParamInfo.GUID = "<Not Shared>"
        End Try
        'DataType
        Dim ForgeDataType As ForgeTypeId = currentParam.Definition.GetDataType()
        Dim DataTypeString As String = GetDataTypeStringFromForgeTypeID(ForgeDataType)
        If DataTypeString Is Nothing Then
            DataTypeString = ""
        End If
        CurrentParamInfo.DataType = DataTypeString

        'GroupName - later version of Revit group names looked up (returned) from localized resources
        'GroupName
        CurrentParamInfo.GroupName = ""  'Localized name of parameter group in current Revit version

        'GroupNumber
        CurrentParamInfo.GroupNumber = "" 'Unlocalized name of parameter 'varies w Revit version (but if Invalid below, empty in sched params)

        'GroupUnder
        Dim FamilyParameterGroupName As String = currentParam.Definition.ParameterGroup.ToString
        ' ParameterGroup.ToString gives the enum name. Five names are mapped by hand, and all
        ' others lose "PG_", so "PG_CONSTRAINTS" becomes "CONSTRAINTS". Replace removes every
        ' "PG_" in the name, not just the prefix. The same mapping sits in
        ' SetParamInfoFromProjectParam and must be kept in step.
        If FamilyParameterGroupName.ToUpper = "INVALID" Then
            FamilyParameterGroupName = "OTHER"
        ElseIf FamilyParameterGroupName.ToUpper = "PG_AELECTRICAL" Then
            FamilyParameterGroupName = "ELECTRICAL"
        ElseIf FamilyParameterGroupName.ToUpper = "PG_ELECTRICAL" Then
            FamilyParameterGroupName = "ELECTRICAL_ENGINEERING"
        ElseIf FamilyParameterGroupName.ToUpper = "PG_GEOMETRY" Then
            FamilyParameterGroupName = "DIMENSIONS"
        ElseIf FamilyParameterGroupName.ToUpper = "PG_COUPLER_ARRAY" Then
            FamilyParameterGroupName = "SET"
        Else
            FamilyParameterGroupName = FamilyParameterGroupName.Replace("PG_", "")
        End If
        CurrentParamInfo.GroupUnder = FamilyParameterGroupName

        'InstanceOrType
        If currentParam.IsInstance Then
            CurrentParamInfo.InstanceOrType = "Instance"
        Else
            CurrentParamInfo.InstanceOrType = "Type"
        End If

        'Name
        CurrentParamInfo.Name = currentParam.Definition.Name

        'Source
        CurrentParamInfo.Source = MyDoc.Title

        'TemplateName; leave blank because Revit only applied now
        CurrentParamInfo.TemplateName = ""

        'Visible;  for any shared paramcan we always set visible as this info is used in views only - not datasets
        CurrentParamInfo.Visible = "1"

        'MapToElecConnector; Leave false bec not used for shared parameters; use existing connector map routine instead
        CurrentParamInfo.MapToElecConnector = "0"

        'Data
        CurrentParamInfo.Data = ""

        'Formula
        CurrentParamInfo.Formula = currentParam.Formula
        ' In VB, Nothing compares equal to "", so the value is also read when Formula is Nothing.
        ' A parameter driven by a formula keeps Data empty.
        If CurrentParamInfo.Formula = "" Then
            CurrentParamInfo.Data = ReturnFamilyParameterValue(currentParam, MyDoc)
        End If

        'SortOrder,
        CurrentParamInfo.SortOrder = ""

        'UserModifiable
        If Not currentParam.UserModifiable Then
            CurrentParamInfo.UserModifiable = "0"
        Else
            CurrentParamInfo.UserModifiable = "1"
        End If

        Return CurrentParamInfo
    End Function

    Private Function SetParamInfoFromProjectParam(currentParam As Autodesk.Revit.DB.Parameter, TypeOrInstanceString As String) As ParameterInfo

        Dim CurrentParamInfo As ParameterInfo
        'GUID
        If currentParam.IsShared Then
            CurrentParamInfo.GUID = currentParam.GUID.ToString
        Else
            CurrentParamInfo.GUID = "<Not Shared>"
        End If

        'DataType
        Dim ForgeDataType As ForgeTypeId = currentParam.Definition.GetDataType()
        Dim DataTypeString As String = GetDataTypeStringFromForgeTypeID(ForgeDataType)
        CurrentParamInfo.DataType = DataTypeString

        'GroupName
        CurrentParamInfo.GroupName = ""  'Localized name of parameter group in current Revit version

        'GroupNumber
        CurrentParamInfo.GroupNumber = "" 'Unlocalized name of parameter 'varies w Revit version (but if Invalid below, empty in sched params)

        'GroupUnder
        Dim ProjectParameterGroupName As String = currentParam.Definition.ParameterGroup.ToString
        ' This is the same group-name mapping as in SetParamInfoFromFamilyParam. Keep both in
        ' step.
        If ProjectParameterGroupName.ToUpper = "INVALID" Then
            ProjectParameterGroupName = "OTHER"
        ElseIf ProjectParameterGroupName.ToUpper = "PG_AELECTRICAL" Then
            ProjectParameterGroupName = "ELECTRICAL"
        ElseIf ProjectParameterGroupName.ToUpper = "PG_ELECTRICAL" Then
            ProjectParameterGroupName = "ELECTRICAL_ENGINEERING"
        ElseIf ProjectParameterGroupName.ToUpper = "PG_GEOMETRY" Then
            ProjectParameterGroupName = "DIMENSIONS"
        ElseIf ProjectParameterGroupName.ToUpper = "PG_COUPLER_ARRAY" Then
            ProjectParameterGroupName = "SET"
        Else
            ProjectParameterGroupName = ProjectParameterGroupName.Replace("PG_", "")
        End If
        CurrentParamInfo.GroupUnder = ProjectParameterGroupName

        'InstanceOrType
        CurrentParamInfo.InstanceOrType = TypeOrInstanceString

        'Name
        CurrentParamInfo.Name = currentParam.Definition.Name

        'Source
        CurrentParamInfo.Source = MyDoc.Title

        'TemplateName; leave blank because Revit only applied now
        CurrentParamInfo.TemplateName = ""

        'Visible;  for any shared paramcan we always set visible as this info is used in views only - not datasets
        CurrentParamInfo.Visible = "1"

        'MapToElecConnector; Leave false bec not used for shared parameters; use existing connector map routine instead
        CurrentParamInfo.MapToElecConnector = "0"

        'Data
        CurrentParamInfo.Data = ""

        'Formula
        CurrentParamInfo.Formula = ""

        'SortOrder,
        CurrentParamInfo.SortOrder = ""

        'UserModifiable
        If Not currentParam.UserModifiable Then
            CurrentParamInfo.UserModifiable = "0"
        Else
            CurrentParamInfo.UserModifiable = "1"
        End If

        Return CurrentParamInfo
    End Function

    ''' <summary>
    ''' This works on the document passed in, which hides the form's MyDoc field inside this
    ''' function.
    ''' </summary>
    Public Function GetElementSetFromCategory(CategoryToFilter As BuiltInCategory, MyDoc As Autodesk.Revit.DB.Document) As ElementSet
        Dim CurrentElem As Element
        Dim FoundElements As ICollection(Of Element)
        Dim FoundElementSet As New ElementSet
        FoundElementSet.Clear()
        Dim Collector As New FilteredElementCollector(MyDoc)
        Dim CategoryFilter As New ElementCategoryFilter(CategoryToFilter)
        ' The True argument inverts the class filter, so element types are excluded and only
        ' placed elements of the category are returned.
        Dim NotTypeFilter As New ElementClassFilter(GetType(ElementType), True)
        Dim CategoryAndNotTypeFilter As New LogicalAndFilter(CategoryFilter, NotTypeFilter)
        FoundElements = Collector.WherePasses(CategoryAndNotTypeFilter).ToElements()
        For Each CurrentElem In FoundElements
            If CurrentElem.Category.Id.IntegerValue = CInt(CategoryToFilter) Then
                FoundElementSet.Insert(CurrentElem)
            End If
        Next
        Return FoundElementSet
    End Function

    Private Sub SPFileRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles SPFileRadioButton.CheckedChanged
        If SPFileRadioButton.Checked Then
            RenameButton.Visible = False
            DeleteTemplateButton.Visible = False
            RefreshVisibilityFromRadionSelection()
            If Not SPFilePathBox.Text = "" Then
                GetCurrentParameterListFromSPFile(SPFilePathBox.Text)
                FillListFromCurrentParameterList()
            Else
                CurrentParameterList.Clear()
                Me.NoFoundParametersLabel.Visible = False
                'No shared parameter file, get default empty text but use SP as default
                SPFilePathBox.Text = MyDoc.Application.SharedParametersFilename.ToLower

                FillListFromCurrentParameterList()
            End If
        End If
    End Sub

    Private Sub GetCurrentParameterListFromSPFile(SPFileName As String)
        Dim OldSharedParameterFileName As String = MyApp.Application.SharedParametersFilename
        ' OpenSharedParameterFile reads whichever file the application points at, so the path is
        ' switched for the read. The user's own setting is put back on every shown exit, both the
        ' missing-file exit and the normal exit. Errors inside are swallowed so the restore always
        ' runs.
        MyApp.Application.SharedParametersFilename = SPFileName
        ' Ensure that the definition groups exist.
        If Not File.Exists(SPFileName) Then
            MsgBox("Cannot locate shared parameter file at: " & SPFileName)
            MyApp.Application.SharedParametersFilename = OldSharedParameterFileName
            Exit Sub
        End If
        Dim myDefinitionFile As DefinitionFile
        Dim AddedParamInfo As ParameterInfo
        Try
            myDefinitionFile = MyApp.Application.OpenSharedParameterFile()
            ' The list is cleared only after the file opened. If the open throws, the previous
            ' list stays. A failure part way through the groups leaves a partial list.
            CurrentParameterList.Clear()
            Me.NoFoundParametersLabel.Visible = False
            For Each myDefinitionGroup As Autodesk.Revit.DB.DefinitionGroup In myDefinitionFile.Groups
                For Each myDefinition As ExternalDefinition In myDefinitionGroup.Definitions
                    AddedParamInfo.GUID = myDefinition.GUID.ToString
                    Dim ForgeDataType As ForgeTypeId = myDefinition.GetDataType()
                    Dim DataTypeString As String = GetDataTypeStringFromForgeTypeID(ForgeDataType)
                    AddedParamInfo.DataType = DataTypeString
                    AddedParamInfo.GroupName = myDefinitionGroup.Name
                    ' Unlike the document readers, which leave GroupNumber empty, here it holds
                    ' the definition's ParameterGroup enum name.
                    AddedParamInfo.GroupNumber = myDefinition.ParameterGroup.ToString
                    AddedParamInfo.GroupUnder = ""
                    ' A shared parameter file carries no instance or type binding, so every entry
                    ' is listed as "Instance".
                    AddedParamInfo.InstanceOrType = "Instance"
                    AddedParamInfo.Name = myDefinition.Name
                    AddedParamInfo.Source = SPFileName
                    AddedParamInfo.TemplateName = ""
                    If myDefinition.Visible Then
                        AddedParamInfo.Visible = "1"
                    Else
                        AddedParamInfo.Visible = "0"
                    End If

                    AddedParamInfo.MapToElecConnector = "0"
                    AddedParamInfo.Data = ""
                    AddedParamInfo.Formula = ""
                    AddedParamInfo.SortOrder = "" 'No intrinsic sort attr in shared param file - must use template
                    AddedParamInfo.Tooltip = myDefinition.Description

                    If Not myDefinition.UserModifiable Then
                        AddedParamInfo.UserModifiable = "0"
                    Else
                        AddedParamInfo.UserModifiable = "1"
                    End If

                    CurrentParameterList.Add(AddedParamInfo)
                Next
            Next
        Catch ex As Exception
            Dim ErrMsg As String = ""
        End Try
        MyApp.Application.SharedParametersFilename = OldSharedParameterFileName
    End Sub

    Private Function GetDataTypeStringFromForgeTypeID(ReceivedForgeTypeID As ForgeTypeId) As String
        Dim DataTypeString As String = ""
        ' An unknown data type gives "" and never Nothing, so callers can compare the result with
        ' strings directly.
        If ForgeDataTypeToNameDictionary.ContainsKey(ReceivedForgeTypeID) Then
            DataTypeString = ForgeDataTypeToNameDictionary.Item(ReceivedForgeTypeID)
        End If
        Return DataTypeString
    End Function

    Private Sub SPBrowseButton_Click(sender As Object, e As EventArgs) Handles SPBrowseButton.Click
        ' This makes sure the default folder exists before it is used as the dialog's start
        ' directory. It does nothing if the folder is already there.
        My.Computer.FileSystem.CreateDirectory(BradeRiaFilesPath)
        Dim dir As String

        If Not SPFilePathBox.Text = "" Then
            Dim AFI As New System.IO.FileInfo(SPFilePathBox.Text)
            dir = AFI.DirectoryName
        Else
            dir = BradeRiaFilesPath
        End If
        Dim openFileDialog1 As New OpenFileDialog
        openFileDialog1.InitialDirectory = dir
        openFileDialog1.Filter = "Text|*.txt|All files (*.*)|*.*"
        Dim returnValue As DialogResult
        returnValue = openFileDialog1.ShowDialog()
        If returnValue = Windows.Forms.DialogResult.OK Then
            Try
                ' DoneInitializing is False only while the path box text is set, so handlers that
                ' test it ignore this change. The list is then read once, explicitly, below.
                DoneInitializing = False
                'Load file into  browse panel and change list and template name
                SPFilePathBox.Text = openFileDialog1.FileName
                DoneInitializing = True
                If Not SPFilesListFromCurrentSession.Contains(openFileDialog1.FileName) Then
                    SPFilesListFromCurrentSession.Add(openFileDialog1.FileName)
                End If
                'Is a duplicate
                Dim HasDuplicate As Boolean = False
                ' Paths are compared without case, so the same file picked with different casing
                ' is not added twice to the dropdown. The session list check above is
                ' case-sensitive.
                For Each Item In SPFilePathBox.Items
                    Dim SPItem As String = CStr(Item)
                    If SPItem.ToLower = openFileDialog1.FileName.ToLower Then
                        HasDuplicate = True
                        Exit For
                    End If
                Next
                If Not HasDuplicate Then
                    SPFilePathBox.Items.Add(openFileDialog1.FileName)
                End If
                GetCurrentParameterListFromSPFile(SPFilePathBox.Text)
                FillListFromCurrentParameterList() 'fills what the user sees with what was just read from file
            Catch ex As Exception
                MsgBox("Cannot load File: " & openFileDialog1.FileName & vbCrLf & "Error: " & ex.ToString())
            End Try
        End If
    End Sub

    Protected Overridable Function IsFileLocked(file As FileInfo) As Boolean
        Dim stream As FileStream = Nothing
        Try
            ' Opening the file for exclusive read and write fails with an IOException while
            ' another process holds it. Only IOException counts as locked. Any other exception
            ' from Open is not caught here and reaches the caller.
            stream = file.Open(FileMode.Open, FileAccess.ReadWrite, FileShare.None)
        Catch ex As IOException
            'the file is unavailable because it is:
            '          still being written to
            '          or being processed by another thread
            '          or does not exist (has already been processed)
            Dim strDum As String = ""
            Return True
        Finally
            If stream IsNot Nothing Then
                stream.Close()
            End If
        End Try
        ' File is not locked
        Return False
    End Function

    Private Sub InitializeExcel(strXlsFile As String, VisibleMode As Boolean)
        '*****************************************************************************************************************************
        '* InitializeExcel
        '*
        '* Opens the static Excel.Application object and initializes the useful references like the active workbook and worksheet.
        '* An error is thrown if the file can not be found.
        '*****************************************************************************************************************************

        Dim RevitDBPath As String
        ' Open Excel and bind to the file if it exists.

        ' Open the excel application
        If File.Exists(strXlsFile) Then
            Dim MyFileToTest As New FileInfo(strXlsFile)
            Try
                ' Check whether the file is already open by another application.
                Dim IsCurrentlyOpen As Boolean = IsFileLocked(MyFileToTest)
                If IsCurrentlyOpen Then
                    ' A locked workbook is taken as already open in Excel. BindToMoniker attaches
                    ' to that running workbook, and its Parent gives the Excel instance. Any
                    ' failure falls back to a new Excel instance opening the file.
                    mExcelWorkbook = DirectCast(Marshal.BindToMoniker(strXlsFile), Excel.Workbook)
                    mExcelApplication = DirectCast(mExcelWorkbook.Parent, Excel.Application)
                Else
                    mExcelApplication = DirectCast(CreateObject("Excel.Application"), Excel.Application)
                    mExcelWorkbook = mExcelApplication.Workbooks.Open(strXlsFile)
                End If
            Catch ex As Exception
                mExcelApplication = DirectCast(CreateObject("Excel.Application"), Excel.Application)
                mExcelWorkbook = mExcelApplication.Workbooks.Open(strXlsFile)
            End Try
        Else
            ' Show the message if the file does not exist.  Then exit.
            MsgBox("Could not locate file: " & strXlsFile, MsgBoxStyle.OkOnly, "Missing File")
            Exit Sub
        End If

        ' Store a reference to the active workbook and worksheet
        Do
            ' This repeats for as long as the user answers OK. Cancel leaves mExcelWorksheet as
            ' Nothing, which is how callers see that Excel could not be reached.
            Try
                mExcelWorkbook.Activate()
                ' The Excel application is always made visible. Only the workbook's windows follow
                ' VisibleMode.
                mExcelApplication.Visible = True
                Try
                    Dim wnd As Excel.Window
                    For Each wnd In mExcelWorkbook.Windows
                        wnd.Visible = VisibleMode
                    Next
                Catch ex As Exception
                    RevitDBPath = ""
                End Try
                ' ScreenUpdating stays off after this Sub returns. It is not switched back on
                ' here.
                mExcelApplication.ScreenUpdating = False
            Catch ex2 As Exception
                If Windows.Forms.MessageBox.Show("Unable to communicate with Excel worksheet.  " & _
                                          "Verify that any Excel dialog boxes are closed or manually open the excel file then click OK to continue." & vbCrLf & vbCrLf & "Error result: " + ex2.Message, "Excel Not Ready", _
                                               MessageBoxButtons.OKCancel, MessageBoxIcon.Question, _
                                               MessageBoxDefaultButton.Button1) = System.Windows.Forms.DialogResult.OK Then
                    Continue Do
                Else
                    mExcelWorksheet = Nothing
                    Exit Sub
                End If
            End Try
            Exit Do
        Loop

        mExcelWorksheet = Nothing
        Dim ActiveSheet As Microsoft.Office.Interop.Excel.Worksheet
        ' Sheet names are unique within a workbook, so at most one sheet can match "Sheet1".
        For Each ActiveSheet In mExcelWorkbook.Worksheets
            If ActiveSheet.Name = "Sheet1" Then
                mExcelWorksheet = ActiveSheet
            End If
        Next
        ' But if no Sheet1 then just take first available
        If mExcelWorksheet Is Nothing Then
            Dim sheet1 As Microsoft.Office.Interop.Excel.Worksheet
            For Each sheet1 In mExcelWorkbook.Worksheets
                mExcelWorksheet = sheet1
                Exit For
            Next
        End If
    End Sub

    Private Sub ScheduleTemplatesRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles ScheduleTemplatesRadioButton.CheckedChanged
        ' Changes raised while the form is still being set up, or while the browse handler sets
        ' the path box, are ignored.
        If Not DoneInitializing Then Exit Sub
        If ScheduleTemplatesRadioButton.Checked Then
            RenameButton.Visible = True
            DeleteTemplateButton.Visible = True
            RefreshVisibilityFromRadionSelection()
            ' The template is read again only when the chosen file differs from the one last read.
            ' Otherwise the current selection is applied again, and the first entry is picked when
            ' nothing is selected. An empty list leaves nothing selected.
            If Not LastReadTemplateFile = MyTemplatesFilePath Then
                'File path changed, so must read the file selected from the dropdown
                If MyTemplatesFilePath.EndsWith("xlsx", StringComparison.OrdinalIgnoreCase) Then
                    ReadExcelTemplateToArray()
                Else
                    ReadTextTemplateToArray()
                End If

            Else
                'file has not changed
                'but here, only grab a selection if there is one
                If ScheduleTypeListBox.Items.Count > 0 Then
                    If Not ScheduleTypeListBox.SelectedIndex < 0 Then
                        'Need block below because template to parameter data completion is done immediately by user action
                        ScheduleTypeListBox.SetSelected(ScheduleTypeListBox.SelectedIndex, True)
                    Else
                        ScheduleTypeListBox.SetSelected(0, True)
                    End If
                End If

            End If
        End If
    End Sub

End Class
