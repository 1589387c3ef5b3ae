' Imports a CSV file of per-element values into the open Revit model inside one transaction.
' WriteParamFromCSV parses the rows into AllParametersFromExcel, then builds the list of elements
' to change. For each element whose id matches a row, it writes that row's column values to the
' parameters named in the header. If a parameter is missing and the user picked it for creation,
' BindSharedParam and the GetOrCreate helpers add it as a text shared parameter bound to the
' element's category, and the write is tried once more. Problems gathered along the way are shown
' in an ErrorViewer after the commit; cancelling rolls everything back.
Imports System.ComponentModel
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Events
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports System.IO
Imports System.Environment
Imports System.Text.RegularExpressions

Partial Public Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One entry per CSV data row: column 0 goes in Value1ToMatch, column 1 in Value2ToMatch, and
    ''' columns 2 onward are joined into ValuesToWrite. The array grows one slot per row through
    ''' ReDim Preserve.
    ''' </summary>
    Private AllParametersFromExcel() As XLParameterInfo

    Private Sub WriteParamFromCSV()
        Dim MyFileName As String
        If MyDoc.IsWorkshared = True Then
            If MyDoc.GetWorksharingCentralModelPath() IsNot Nothing Then
                MyFileName = ModelPathUtils.ConvertModelPathToUserVisiblePath(MyDoc.GetWorksharingCentralModelPath())
            End If
        End If
        If MyFileName = Nothing Then
            MyFileName = MyDoc.PathName
        End If

        Dim ElementCircuitName As String = ""
        Dim ElementTypeName As String = ""
        Dim ElementFamilyName As String = ""
        Dim ProblemString As String = ""
        ' Holds up to 10001 messages: unreadable rows, write problems and per-element failures.
        ' They are listed to the user after a successful commit.
        Dim SkippingItemStrings(10000) As String
        Dim SkippingItemsCounter As Integer = 0
        Dim i As Integer
        ' All element creation, parameter creation and value writes share this one transaction. It
        ' is committed or rolled back near the end of the method.
        Dim t As Transaction = New Transaction(MyDoc, "Parameter Transformer")
        t.Start()
        ExcelCancelButton.Visible = True
        HasCancelled = False
        FinishedLabel.Visible = True
        FinishedLabel.Text = "Please Wait...Analyzing CSV File"
        Dim ParamCounter As Integer = 0
        ' Both arrays are rebuilt with ReDim Preserve while parsing, so clearing them here keeps
        ' rows and names from an earlier import out of this run.
        Erase AllParametersFromExcel
        Erase ParameterNamesToWrite

        Try
        ' HasFieldsEnclosedInQuotes lets a quoted field contain commas without being split into
        ' two columns.
        Using parser As New Microsoft.VisualBasic.FileIO.TextFieldParser(MyFilePath)
            parser.TextFieldType = FileIO.FieldType.Delimited
            parser.SetDelimiters(",")
            parser.HasFieldsEnclosedInQuotes = True
            Dim FirstLine As Boolean = True
            While Not parser.EndOfData
                Try
                    'Processing row
                    Dim CurrentRow = parser.ReadFields()
                    ' The header row fixes the column meaning: column 0 must read ElementID in any
                    ' case, column 1 is not stored as a name, and columns 2 onward are the
                    ' parameter names to write.
                    If FirstLine = True Then 'figure out parameter names that we're writing to and reading from
                        If CurrentRow.Count > 0 Then
                            ParameterNameToMatch1 = CurrentRow(0)
                            If ParameterNameToMatch1.ToLower <> "elementid" Then
                                MsgBox("ElementID column missing from .csv.  Please select a valid .csv file for import.", vbOKOnly, "Invalid .csv file")
                                ExcelCancelButton.Visible = False
                                ProgressBar1.Visible = False
                                ProgressBar1.Value = 0
                                Refresh()
                                ' Nothing has been written yet, so rolling back and leaving here
                                ' leaves the model unchanged.
                                t.RollBack()
                                Exit Sub
                            End If
                            ParameterNameToMatch2 = ""
                            Dim ParamCount As Integer = 0
                            If CurrentRow.Count > 2 Then
                                ' Header "ElementID,File,Mark,Comments" gives
                                ' ParameterNamesToWrite = {"Mark","Comments"}. Index j in that
                                ' array lines up with the j-th value field of each data row.
                                For PCounter = 2 To CurrentRow.Count - 1
                                    ReDim Preserve ParameterNamesToWrite(ParamCount)
                                    ParameterNamesToWrite(ParamCount) = CurrentRow(PCounter)
                                    ParamCount += 1
                                Next
                            End If
                            FirstLine = False
                        End If
                    Else 'populate parameter array with list of values
                        Try
                            ReDim Preserve AllParametersFromExcel(ParamCounter)
                            AllParametersFromExcel(ParamCounter).Value1ToMatch = Nothing
                            AllParametersFromExcel(ParamCounter).Value2ToMatch = Nothing
                            ' Pumping messages every 10 rows keeps the form responsive and lets a
                            ' click on ExcelCancelButton set HasCancelled while parsing.
                            If ParamCounter Mod 10 = 0 Then
                                System.Windows.Forms.Application.DoEvents()
                            End If
                            If HasCancelled = True Then
                                Exit While
                            Else
                                ReDim Preserve AllParametersFromExcel(ParamCounter)
                                AllParametersFromExcel(ParamCounter).Value1ToMatch = CurrentRow(0)
                                AllParametersFromExcel(ParamCounter).Value2ToMatch = CurrentRow(1)
                                AllParametersFromExcel(ParamCounter).ValuesToWrite = ""
                                If CurrentRow.Count > 2 Then
                                    For pCounter2 = 2 To CurrentRow.Count - 1
                                        ' Each value is followed by the "|"+Tab separator. Row
                                        ' "123,<A.rvt>,X,Y" gives ValuesToWrite "X|\tY|\t", which
                                        ' GetSpecificValueFromString splits back by index.
                                        AllParametersFromExcel(ParamCounter).ValuesToWrite = AllParametersFromExcel(ParamCounter).ValuesToWrite & CurrentRow(pCounter2) & "|" & vbTab
                                    Next
                                End If
                                ParamCounter += 1
                            End If
                        Catch ex As Exception
                            MsgBox(ex.Message)
                        End Try
                    End If
                Catch ex As Microsoft.VisualBasic.FileIO.MalformedLineException
                    Dim ToBla As String = ""
                    ' Unreadable lines are recorded instead of stopping the import, up to the size
                    ' of the message array.
                    If SkippingItemsCounter <= 10000 Then
                        SkippingItemStrings(SkippingItemsCounter) = "Row could not be read: " & ex.Message
                        SkippingItemsCounter += 1
                    End If
                End Try
            End While
        End Using
        Catch
            ' A failure outside the per-row handlers, such as the file being unreadable, undoes
            ' the transaction and passes the exception to the caller.
            t.RollBack()
            t.Dispose()
            Throw
        End Try

        FinishedLabel.Visible = False
        FinishedLabel.Text = "Finished!"
        ProgressBar1.Visible = True
        Activate()

        Dim NamesOfParameterstoCreate() As String = Nothing
        ' The selector dialog lets the user choose which header names may be created as new
        ' parameters when an element lacks them.
        If EnableParamCreateCheckBox.Checked = True Then
            'Run Parameter Creation Form
            Dim p As New ParameterToCreateSelector(ParameterNamesToWrite)
            p.ShowDialog()
            NamesOfParameterstoCreate = p.NamesToCreate
        End If

        ProgressBar1.Value = 0
        ProgressBar1.Refresh()
        Dim ParameterNamesAdded() As String


        Dim ParameterAddedCounter As Integer = 0
        Try
            ' Collects the sheet elements, excluding sheet types, because the class filter is
            ' inverted. The result is stored in GlobalSheetElementResult.
            GlobalSheetElementResult = New FilteredElementCollector(MyDoc).
                WherePasses(New LogicalAndFilter(New ElementCategoryFilter(BuiltInCategory.OST_Sheets), New ElementClassFilter(GetType(ElementType), True))).ToElements
            Dim ElementList As New List(Of Element)
            ' When checked, the elements come from the ids in the CSV itself instead of the
            ' preselected ElementsToModifyList.
            If ImportDataNotInFilterCheckBox.Checked = True Then
                If UCase(ParameterNameToMatch1) = "ELEMENTID" Then
                    ' A non-empty first column in the first slot is taken to mean the file has
                    ' data rows.
                    If AllParametersFromExcel(0).Value1ToMatch IsNot Nothing Then
                        For ic = 0 To AllParametersFromExcel.Length - 1
                            ' A "<new>" id asks CreateElementFromDataImport for a new element. The
                            ' row's id is then replaced with the new id, so the write pass below
                            ' matches that element.
                            If AllParametersFromExcel(ic).Value1ToMatch.ToLower = "<new>" Then
                                Dim newID As ElementId = CreateElementFromDataImport(AllParametersFromExcel(ic), ParameterNamesToWrite)
                                If newID IsNot Nothing Then
                                    Dim newEL As Element = MyDoc.GetElement(newID)
                                    If newEL IsNot Nothing Then
                                        AllParametersFromExcel(ic).Value1ToMatch = newID.ToString
                                    End If
                                End If
                            End If
                            If AllParametersFromExcel(ic).Value2ToMatch.StartsWith("<") = True Then
                                ' The first and last characters are stripped, so "<Model.rvt>"
                                ' becomes "Model.rvt". That name is compared with the open model's
                                ' file name through ExtractFilename.
                                Dim excelFileName As String = AllParametersFromExcel(ic).Value2ToMatch.Substring(1, AllParametersFromExcel(ic).Value2ToMatch.Length - 2)
                                If ExtractFilename(MyFileName) <> ExtractFilename(excelFileName) Then
                                    Continue For
                                End If
                            End If
                            Try
                                Dim outIntegerValue As Integer
                                ' Ids that do not parse as integers are passed over here, and ids
                                ' with no element in the model add nothing to the list.
                                If Integer.TryParse(AllParametersFromExcel(ic).Value1ToMatch, outIntegerValue) = True Then
                                    Dim IDtoGet As New ElementId(CInt(AllParametersFromExcel(ic).Value1ToMatch))
                                    Dim matchedElement As Element = MyDoc.GetElement(IDtoGet)
                                    If matchedElement IsNot Nothing Then
                                        ElementList.Add(matchedElement)
                                    End If
                                End If
                            Catch ex As Exception

                            End Try
                        Next
                    Else
                        MsgBox("Excel file does not contain data to be imported.", vbOKOnly, "Missing_Data")
                    End If
                ElseIf UCase(ParameterNameToMatch2) = "ELEMENTID" Then
                    If AllParametersFromExcel(0).Value1ToMatch IsNot Nothing Then
                        For ic = 0 To AllParametersFromExcel.Length - 1
                            ' In this branch each row's column 1 is read as the element id.
                            Dim IDtoGet As New ElementId(CInt(AllParametersFromExcel(ic).Value2ToMatch))
                            Dim matchedElement As Element = MyDoc.GetElement(IDtoGet)
                            ElementList.Add(matchedElement)
                        Next
                    End If
                Else
                    'Collect all elements for which to check
                    Dim collector As FilteredElementCollector
                    ' Every non-type element in the document becomes a candidate, and matching
                    ' happens later against the rows.
                    collector = New FilteredElementCollector(MyDoc)
                    Dim element_list As ICollection(Of Element) = collector.WhereElementIsNotElementType().ToElements()
                    For Each elem As Element In element_list
                        ElementList.Add(elem)
                    Next
                End If
            Else
                ElementList = ElementsToModifyList
            End If
            ' The bar advances once per element, so its maximum is the element count.
            ProgressBar1.Maximum = ElementList.Count
            For Each CircuitItem As Element In ElementList
                If HasCancelled = True Then
                    Exit For
                Else
                    ElementCircuitName = CircuitItem.Name
                    ProgressBar1.Value = ProgressBar1.Value + 1
                    ' Every 10 elements the bar is repainted and messages are pumped, so the
                    ' cancel check at the top of the loop can see a click.
                    If ProgressBar1.Value Mod 10 = 0 Then
                        ProgressBar1.Refresh()
                        System.Windows.Forms.Application.DoEvents()
                    End If
                    ElementTypeName = GetTypeStringFromElement(CircuitItem, MyDoc)
                    ElementFamilyName = GetFamilyStringFromElement(CircuitItem, MyDoc)

                    If AllParametersFromExcel(0).Value1ToMatch Is Nothing Then
                        MsgBox("Excel file does not contain data to be imported.", vbOKOnly, "Missing Data")
                        Exit For
                    Else
                        ' The rows are scanned in file order for each element. Only the first row
                        ' that matches is applied, because of the Exit For after the writes.
                        For i = 0 To AllParametersFromExcel.Length - 1
                            Try
                                Dim CircuitIDToMatch As String
                                Dim ReferenceLevelToMatch As String
                                If UCase(ParameterNameToMatch1) = "ELEMENTID" Then
                                    ' With ElementID as the key, the element's integer id as text
                                    ' is compared with column 0. For any other key name, that
                                    ' parameter's value is read instead.
                                    CircuitIDToMatch = CircuitItem.Id.IntegerValue.ToString
                                Else
                                    CircuitIDToMatch = GetParameterValuebyName(CircuitItem, ParameterNameToMatch1, MyDoc, "Either", False)
                                End If
                                If ParameterNameToMatch2 <> "" Then
                                    If UCase(ParameterNameToMatch2) = "ELEMENTID" Then
                                        ReferenceLevelToMatch = CircuitItem.Id.IntegerValue.ToString
                                    Else
                                        ReferenceLevelToMatch = GetParameterValuebyName(CircuitItem, ParameterNameToMatch2, MyDoc, "Either", False)
                                    End If
                                Else
                                    ReferenceLevelToMatch = ""
                                End If
                                ' The same file-tag filter as in list building: a row tagged for
                                ' another model is skipped for every element.
                                If AllParametersFromExcel(i).Value2ToMatch.StartsWith("<") = True Then
                                    Dim excelFileName As String = AllParametersFromExcel(i).Value2ToMatch.Substring(1, AllParametersFromExcel(i).Value2ToMatch.Length - 2)
                                    If ExtractFilename(MyFileName) <> ExtractFilename(excelFileName) Then
                                        Continue For
                                    End If
                                End If
                                ' Case is ignored on both sides. When no second key name is set,
                                ' column 0 alone decides the match.
                                If UCase(AllParametersFromExcel(i).Value1ToMatch) = UCase(CircuitIDToMatch) And (ParameterNameToMatch2 = "" Or UCase(AllParametersFromExcel(i).Value2ToMatch) = UCase(ReferenceLevelToMatch)) Then
                                    'Set values on parameters for this circuit
                                    Dim MustWrite As Boolean = True
                                    For j = 0 To ParameterNamesToWrite.Length - 1
                                        ' Picks the j-th value from the joined string. A row with
                                        ' fewer values than header names yields "" for the missing
                                        ' ones.
                                        Dim ValueToWrite As String = GetSpecificValueFromString(AllParametersFromExcel(i).ValuesToWrite, j, "|" & vbTab)
                                        Dim RetriedWrite As Boolean = False
errorTest:
                                        ' A non-empty result describes a problem. One specific
                                        ' message marks a parameter that the element does not
                                        ' have, and that message starts the create-and-retry path.
                                        ProblemString = WriteElementParameters(CircuitItem, "Both", MustWrite, ParameterNamesToWrite(j), ValueToWrite, t, MyDoc, i)
                                        ' RetriedWrite limits the create-and-retry path to once
                                        ' per parameter per element. A second failure falls
                                        ' through and is recorded.
                                        If ProblemString = "Parameter matching criteria could not be found on one or more elements." AndAlso RetriedWrite = False Then
                                            Dim NameOfProblemParam As String = ParameterNamesToWrite(j)
                                            Dim MustCreate As Boolean = False
                                            'check if this parameter is in the list of parameters to create
                                            If NamesOfParameterstoCreate IsNot Nothing Then
                                                For Each ParamName As String In NamesOfParameterstoCreate
                                                    If ParamName = NameOfProblemParam Then
                                                        MustCreate = True
                                                    End If
                                                Next
                                            End If

                                            If MustCreate = True Then
                                                'create the parameter
                                                Dim app As Application = MyDoc.Application

                                                Dim activeCategory As Category = CircuitItem.Category

                                                Dim originalPath As String = app.SharedParametersFilename
                                                ' GetTempFileName creates an empty file at the base
                                                ' path. A second empty file with ".txt" added is
                                                ' created for Revit to use, and both are deleted
                                                ' after binding.
                                                Dim tempBaseForShared As String = Path.GetTempFileName()
                                                Dim tempFileForShared As String = tempBaseForShared & ".txt"

                                                Using fileStream As FileStream = File.Create(tempFileForShared)
                                                    'empty temp file created
                                                End Using
                                                'set shared params path to point to empty temp file
                                                app.SharedParametersFilename = tempFileForShared

                                                Dim textTypeId As ForgeTypeId = SpecTypeId.[String].Text
                                                'Add the parameter to the current model as an instance binding on the element's category
                                                Dim paramsWereCreated As Boolean = BindSharedParam(MyDoc, activeCategory, NameOfProblemParam, "GARRILOR Params Group", textTypeId, True, True)

                                                'Set shared params file path back to what it was
                                                app.SharedParametersFilename = originalPath
                                                File.Delete(tempFileForShared)
                                                File.Delete(tempBaseForShared)

                                                If paramsWereCreated = False Then
                                                    ' Continue For moves to the next parameter column
                                                    ' for this element without recording a problem.
                                                    Continue For 'exit loop and go to next index value
                                                End If
                                                'Redo calling function to WriteElementParameters
                                                ProblemString = ""
                                                ' Each created name is kept once so that the final
                                                ' message lists it only once, even if many elements
                                                ' needed it.
                                                If ParameterNamesAdded IsNot Nothing AndAlso Array.IndexOf(ParameterNamesAdded, NameOfProblemParam) > -1 Then

                                                Else
                                                    ReDim Preserve ParameterNamesAdded(ParameterAddedCounter)
                                                    ParameterNamesAdded(ParameterAddedCounter) = NameOfProblemParam
                                                    ParameterAddedCounter += 1
                                                End If
                                                RetriedWrite = True
                                                ' Jumps back to repeat the write, now that the
                                                ' parameter exists on the category.
                                                GoTo errorTest
                                            Else
                                                ' A missing parameter the user did not choose to
                                                ' create is skipped silently for this element.
                                                Continue For
                                            End If
                                        End If
                                        If ProblemString <> "" Then
                                            'test if the problem is already listed
                                            Dim AlreadyExists As Boolean = False
                                            If SkippingItemsCounter > 0 Then
                                                ' Duplicate messages are dropped, so a problem
                                                ' repeated on thousands of elements shows once in
                                                ' the viewer.
                                                For SkipCounter = 0 To SkippingItemsCounter
                                                    If SkippingItemStrings(SkipCounter) = ProblemString Then
                                                        AlreadyExists = True
                                                    End If
                                                Next
                                            End If
                                            If AlreadyExists = False Then
                                                SkippingItemStrings(SkippingItemsCounter) = ProblemString
                                                SkippingItemsCounter += 1
                                            End If
                                        End If
                                    Next


                                    Exit For
                                End If
                            Catch ex As Exception
                                ' Any other failure while matching or writing is recorded with the
                                ' element's id, family and type. The inner Try keeps a failure in
                                ' recording from stopping the element loop.
                                Try
                                    ProblemString = "ElementID: " & CircuitItem.Id.IntegerValue.ToString & " Family: " & ElementFamilyName & " Type: " & ElementTypeName
                                    SkippingItemStrings(SkippingItemsCounter) = ProblemString
                                    SkippingItemsCounter += 1
                                Catch ex2 As Exception

                                End Try
                            End Try
                        Next
                    End If
                End If


            Next
        Catch ex As Exception
            ' Reports the element that was being processed when the list building or writing
            ' failed. The transaction is still committed or rolled back below.
            MsgBox("Failed to write parameters.  Failure on element: " & ElementCircuitName & ControlChars.NewLine & "Error: " & ex.ToString)
        End Try

        ExcelCancelButton.Visible = False
        ProgressBar1.Visible = False
        ProgressBar1.Value = 0
        Refresh()
        ' Cancelling discards every write, new element and new parameter binding made in this run.
        ' Otherwise everything is committed together.
        If HasCancelled = True Then
            MsgBox("User Cancelled.", vbOKOnly, "User Cancelled")
            HasCancelled = False
            t.RollBack()
        Else
            t.Commit()
            FinishedLabel.Visible = True
            'display a list of warnings and missing entities:
            Try
                If SkippingItemsCounter > 0 Then
                    Dim MyErrorViewer As New ErrorViewer
                    For Counter = 0 To SkippingItemsCounter - 1
                        MyErrorViewer.CircuitsListBox.Items.Add(SkippingItemStrings(Counter))
                    Next
                    MyErrorViewer.ShowDialog()
                End If
            Catch ex As Exception
                MsgBox("Unable to display list of errors.")
            End Try

            ' ParameterNamesAdded is set only when at least one parameter was bound, so this
            ' message and the list refresh happen only then.
            If ParameterNamesAdded IsNot Nothing Then
                Dim AllParamsString As String = ""
                For Each ParamName As String In ParameterNamesAdded
                    If AllParamsString = "" Then
                        AllParamsString = ParamName
                    Else
                        AllParamsString = AllParamsString & ", " & ParamName
                    End If
                Next
                MsgBox("Finished writing parameters." & vbNewLine & vbNewLine & "The following parameters did not exist for one or more elements, so they were created as project shared parameters and filled in with the specified values:" & vbNewLine & AllParamsString, vbOKOnly, "Parameter Transformer Import/Export")
                RefreshItemList()
            Else
                MsgBox("Finished writing parameters.", vbOKOnly, "Parameter Transformer Import/Export")
            End If
        End If
        ExcelCancelButton.Visible = False
        ProgressBar1.Visible = False
        ProgressBar1.Refresh()
        Refresh()
    End Sub

    ''' <summary>
    ''' Binds a shared parameter to a category, reusing an existing binding with the same name when
    ''' one exists. It returns True when the binding ends up in place and False on any mismatch or
    ''' exception.
    ''' </summary>
    Shared Function BindSharedParam(ByVal doc As Document, ByVal cat As Category, ByVal paramName As String, ByVal grpName As String, ByVal paramType As ForgeTypeId, ByVal visible As Boolean, ByVal instanceBinding As Boolean) As Boolean
        Try
            Dim app As Application = doc.Application
            Dim catSet As CategorySet = app.Create.NewCategorySet()
            Dim rDef As Definition = Nothing
            ' Bindings are scanned by definition name, ignoring case, to find a parameter that is
            ' already bound to the model under this name.
            Dim bindingIterator As DefinitionBindingMapIterator = CType(doc.ParameterBindings, DefinitionBindingMap).ForwardIterator()
            While bindingIterator.MoveNext()
                Dim def As Definition = bindingIterator.Key
                Dim elemBinding As ElementBinding = CType(bindingIterator.Current, ElementBinding)
                If paramName.Equals(def.Name, StringComparison.CurrentCultureIgnoreCase) Then
                    ' If parameter already exists, we will not add to doc, rather we modify to add catagory
                    rDef = def
                    ' Already bound to the target category: the existing binding counts as success
                    ' only if both its data type and its instance/type kind match the request.
                    If elemBinding.Categories.Contains(cat) Then
                        If paramType <> def.GetDataType() Then
                            Return False
                        End If

                        If instanceBinding Then
                            If elemBinding.[GetType]() <> GetType(Autodesk.Revit.DB.InstanceBinding) Then
                                Return False
                            End If
                        Else
                            If elemBinding.[GetType]() <> GetType(TypeBinding) Then
                                Return False
                            End If
                        End If

                        Return True
                    Else
                        ' Bound, but not to this category: its current categories are copied so
                        ' that rebinding adds the new category without dropping the old ones.
                        For Each bicat As Category In elemBinding.Categories
                            catSet.Insert(bicat)
                        Next
                    End If
                End If
            End While
            Dim defFile As DefinitionFile = GetOrCreateSharedParamsFile(app)
            Dim defGrp As DefinitionGroup = GetOrCreateSharedParamsGroup(defFile, grpName)
            Dim newRdef As Definition
            If rDef Is Nothing Then
                ' A new definition is made in the shared parameter file only when the model has no
                ' binding with this name. Otherwise the existing definition is rebound.
                newRdef = GetOrCreateSharedParamDefinition(defGrp, paramType, paramName, visible)
            Else
                newRdef = rDef
            End If
            catSet.Insert(cat)
            Dim newIB As Binding = Nothing
            If instanceBinding Then
                newIB = app.Create.NewInstanceBinding(catSet)
            Else
                ' Only instance bindings are built, so newIB stays Nothing on the type-binding
                ' path.
                MsgBox("This program was not written to handle 'type parameter' binding")
            End If

            ' Insert returns False when the definition is already bound. ReInsert then replaces
            ' that binding with the widened category set.
            If doc.ParameterBindings.Insert(newRdef, newIB) Then
                Return True
            ElseIf doc.ParameterBindings.ReInsert(newRdef, newIB) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Returns the open shared parameter file. If no path is set, it first creates
    ''' MyRevitSharedParams.txt under My Documents and points Revit at it. On failure it shows an
    ''' error and returns Nothing.
    ''' </summary>
    Public Shared Function GetOrCreateSharedParamsFile(ByVal app As Application) As DefinitionFile
        Dim sharedParamsFilename As String = String.Empty
        Try
            sharedParamsFilename = app.SharedParametersFilename
            If String.Empty = sharedParamsFilename Then
                sharedParamsFilename = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\MyRevitSharedParams.txt"
                Dim writer As StreamWriter = New StreamWriter(sharedParamsFilename)
                writer.Close()
                app.SharedParametersFilename = sharedParamsFilename
            End If
            Return app.OpenSharedParameterFile()
        Catch ex As Exception
            MessageBox.Show("ERROR: Failed to get or create Shared Params File: " + ex.Message)
            Return Nothing
        End Try
    End Function


    Public Shared Function GetOrCreateSharedParamsGroup(ByVal defFile As DefinitionFile, ByVal grpName As String) As DefinitionGroup
        Try
            ' A missing group comes back as Nothing and is then created, so repeated calls with
            ' the same name reuse one group.
            Dim defGrp As DefinitionGroup = defFile.Groups(grpName)

            If defGrp Is Nothing Then defGrp = defFile.Groups.Create(grpName)

            Return defGrp
        Catch ex As Exception
            MessageBox.Show(String.Format("ERROR: Failed to get or create Shared Params Group: {0}", ex.Message))
            Return Nothing
        End Try
    End Function

    Public Shared Function GetOrCreateSharedParamDefinition(ByVal defGrp As DefinitionGroup, ByVal parType As ForgeTypeId, ByVal parName As String, ByVal visible As Boolean) As Definition
        Try
            ' The definition is looked up by name inside the group and created only if absent. Its
            ' Visible flag comes from the caller only on creation.
            Dim paramDef As Definition = defGrp.Definitions(parName)

            If paramDef Is Nothing Then
                Dim paramOptions As ExternalDefinitionCreationOptions = New ExternalDefinitionCreationOptions(parName, parType)
                paramOptions.Visible = visible
                paramDef = defGrp.Definitions.Create(paramOptions)
            End If

            Return paramDef
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(String.Format("ERROR: Failed to get or create Shared Params Definition: {0}", ex.Message))
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Returns the field at MyIndex after splitting on Delimiter, or "" when the index is out of
    ''' range. For example, ("X|\tY|\t", 1, "|"+Tab) splits into {"X","Y",""} and returns "Y".
    ''' </summary>
    Function GetSpecificValueFromString(StringToParse As String, MyIndex As Integer, Delimiter As String)
        Dim CodeToLoad As String = ""
        Dim MyLimitingStrings() As String

        MyLimitingStrings = StringToParse.Split(New String() {Delimiter}, StringSplitOptions.None)
        Try
            CodeToLoad = MyLimitingStrings(MyIndex)
        Catch ex As Exception
        End Try
        Return CodeToLoad
    End Function

    ''' <summary>
    ''' Turns a 1-based column number into spreadsheet letters. 1 gives "A", 27 gives "AA" (26/26=1
    ''' gives "A", 26 Mod 26=0 gives "A"), 702 gives "ZZ", and 703 gives "AAA".
    ''' </summary>
    Function ColumnLetter(ColumnNumber As Integer) As String
        If ColumnNumber > 702 Then
            Return Chr((Int((ColumnNumber - 703) / 676) Mod 26) + 65) & Chr((Int((ColumnNumber - 27) / 26) Mod 26) + 65) & Chr(((ColumnNumber - 1) Mod 26) + 65)
        ElseIf ColumnNumber > 26 Then
            Return Chr(Int((ColumnNumber - 1) / 26) + 64) & Chr(((ColumnNumber - 1) Mod 26) + 65)
        Else
            Return Chr(ColumnNumber + 64)
        End If
    End Function

End Class
