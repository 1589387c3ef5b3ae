' Lets the user pick shared parameters and apply them to the open document. A drop-down of shared
' parameter file paths fills a source grid from CurrentParameterList. The add, remove and clear
' handlers change SelectedParameterList and then redraw the selected grid from it with
' TransferSelectedListToSelectedGrid. Applying in a project writes the selected parameters to a
' new temporary text file and makes that file the application's shared parameters file. Each
' parameter is then bound inside a transaction, and the previous shared parameters file path is
' restored in a Finally block. Family documents go to SetFamilyDocumentParameters instead.
Imports System.IO
Imports Autodesk.Revit.DB

Partial Public Class PSched2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Widens the drop-down so the longest path fits. Each item is measured in the box's font, and
    ''' the result is kept only if it is larger than the width found so far, so the width never
    ''' shrinks below the current DropDownWidth.
    ''' </summary>
    Private Sub SPFilePathBox_DropDown(sender As Object, e As EventArgs) Handles SPFilePathBox.DropDown
        Dim MaxWidth As Integer = SPFilePathBox.DropDownWidth
        Dim g As Graphics = SPFilePathBox.CreateGraphics()
        Dim f As Font = SPFilePathBox.Font
        ' The scroll bar width is added only when the list will scroll. For example, 20 items with
        ' MaxDropDownItems = 8 adds SystemInformation.VerticalScrollBarWidth to every measured
        ' width, while 5 items adds 0.
        Dim vertScrollBarWidth As Integer = If(SPFilePathBox.Items.Count > SPFilePathBox.MaxDropDownItems, SystemInformation.VerticalScrollBarWidth, 0)
        Dim itemWidth As Integer
        Dim Item As String
        For Each Item In SPFilePathBox.Items
            itemWidth = CInt(g.MeasureString(Item, f).Width) + vertScrollBarWidth
            If MaxWidth < itemWidth Then
                MaxWidth = itemWidth
            End If
        Next
        ' The Graphics object from CreateGraphics is released before the new width is applied.
        g.Dispose()
        SPFilePathBox.DropDownWidth = MaxWidth
    End Sub

    Private Sub SPFilePathBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SPFilePathBox.SelectedIndexChanged
        ' Change events raised while the form is still filling its controls are ignored, so
        ' setting up the initial file list does not trigger a reload.
        If DoneInitializing = False Then Exit Sub
        ' Loads CurrentParameterList from the chosen file first, because the grid fill on the next
        ' line reads that list.
        GetCurrentParameterListFromSPFile(SPFilePathBox.Text)
        FillListFromCurrentParameterList()
    End Sub

    Private Sub AddToListButton_Click(sender As Object, e As EventArgs) Handles AddToListButton.Click
        ' Appends the chosen source rows to the existing selection without clearing it or marking
        ' rows for deletion, then redraws the selected grid without highlighting its rows.
        TransferSelectedCurrentParamsToSelectedParamsList(False, False)
        TransferSelectedListToSelectedGrid(False)

    End Sub
    ''' <summary>
    ''' Adds the rows selected in SPListDataGrid to SelectedParameterList by finding the matching
    ''' items in CurrentParameterList. Cell 0 holds the name and cell 2 the GUID. EraseFirst clears
    ''' the list first. MarkAsDelete sets ParamToReplace to the "*Delete This Parameter*" marker on
    ''' the items added.
    ''' </summary>
    Private Sub TransferSelectedCurrentParamsToSelectedParamsList(ByVal EraseFirst As Boolean, ByVal MarkAsDelete As Boolean)
        If EraseFirst Then SelectedParameterList.Clear()
        Dim CurrentCount As Integer = Me.SPListDataGrid.SelectedRows.Count
        ' When no rows are selected, nothing is added, but with EraseFirst the list has already
        ' been emptied at this point.
        If CurrentCount = 0 Then Exit Sub
        For i = CurrentCount - 1 To 0 Step -1
            Dim row As DataGridViewRow = Me.SPListDataGrid.SelectedRows(i)
            Dim strGUID As String = row.Cells(2).Value.ToString
            Dim strName As String = row.Cells(0).Value.ToString
            ' Rows without a shared GUID are matched by name, not by GUID. If no item in
            ' CurrentParameterList has that name, the row falls through to the GUID search below,
            ' using "<Not Shared>" as the GUID.
            If strGUID = "<Not Shared>" Then
                'find it in current list where name is same
                'if found, make paramtoreplace the name and change name and guid
                For Each ItemInList In SelectedParameterList
                    ' A name already in the selected list skips the row, so the same unshared
                    ' parameter is not added twice.
                    If strName = ItemInList.Name Then GoTo NextRow
                Next


                For Each ItemInList In CurrentParameterList
                    If ItemInList.Name = strName Then
                        ' Setting UserModifiable to "1" makes CBool give True when
                        ' GetNewGUIDForParamInfo creates the new definition.
                        ItemInList.UserModifiable = "1" 'not allowed if doesn't exist already.
                        If MarkAsDelete Then
                            ItemInList.ParamToReplace = "*Delete This Parameter*"
                        Else
                            ' Without the delete mark, the item points ParamToReplace at the
                            ' parameter's own name and gets a newly generated shared GUID. If
                            ' generation fails, the GUID is "".
                            ItemInList.ParamToReplace = strName
                            ItemInList.GUID = GetNewGUIDForParamInfo(ItemInList)
                        End If
                        SelectedParameterList.Add(ItemInList)
                        ' Jumps past the GUID search, since the unshared row has already been
                        ' handled.
                        GoTo NextRow
                    End If
                Next
            End If

            For Each ItemInList In CurrentParameterList
                ' Only the first GUID match is used (in template mode, the first of the selected
                ' template), and a GUID already in the selected list is never added twice.
                If ItemInList.GUID = strGUID AndAlso (Not ScheduleTemplatesRadioButton.Checked OrElse ItemInList.TemplateName = ScheduleTypeListBox.SelectedItem.ToString) Then
                    'make sure GUID hasn't already been added.
                    Dim GUIDAlreadyAdded As Boolean = False
                    ' Linear check against the items already selected. It keeps a GUID unique in
                    ' SelectedParameterList even when the same GUID appears in several source
                    ' rows.
                    For Each ItemInSelectedList In SelectedParameterList
                        If ItemInList.GUID = ItemInSelectedList.GUID Then
                            GUIDAlreadyAdded = True
                            Exit For
                        End If
                    Next
                    If GUIDAlreadyAdded = False Then
                        If MarkAsDelete = True Then ItemInList.ParamToReplace = "*Delete This Parameter*"

                        If ScheduleTemplatesRadioButton.Checked Then
                            If ItemInList.TemplateName = ScheduleTypeListBox.SelectedItem.ToString Then SelectedParameterList.Add(ItemInList)
                        Else
                            SelectedParameterList.Add(ItemInList)
                        End If

                    End If
                    ' Stops at the first GUID match even when that match was a duplicate and was
                    ' not added.
                    Exit For
                End If
            Next
' Target for the GoTo jumps above. Each row that jumps here moves on to the next lower selected
' index.
NextRow:
        Next

    End Sub

    ''' <summary>
    ''' Gets a shared-parameter GUID from Revit by defining the parameter in a throwaway file.
    ''' Path.GetTempFileName creates an empty file, and File.Create makes a second empty file at
    ''' that path plus ".txt". The Finally block deletes both files. The application's
    ''' SharedParametersFilename is saved first and put back on every path out. The function returns
    ''' "" when no ExternalDefinition is produced, or after an exception has been shown in a message
    ''' box.
    ''' </summary>
    Private Function GetNewGUIDForParamInfo(ByVal TempParamInfo As ParameterInfo) As String
        Dim strFilePath As String
        Dim strTempBasePath As String = Path.GetTempFileName
        strFilePath = strTempBasePath & ".txt"
        Using MyOutputFile As FileStream = File.Create(strFilePath)

        End Using

        Dim App As Autodesk.Revit.ApplicationServices.Application = MyDoc.Application
        Dim CurrentSharedFieldsFilePath As String = App.SharedParametersFilename
        Try
            Dim TempDefFile As DefinitionFile = CreateOrAppendSharedParamsFile(App, strFilePath)

            Dim strName As String = TempParamInfo.Name
            Dim blnVisible As Boolean
            ' Only the exact string "0" hides the parameter. Any other value, including "", makes
            ' it visible.
            If TempParamInfo.Visible = "0" Then
                blnVisible = False
            Else
                blnVisible = True
            End If
            Dim strDataType As String = TempParamInfo.DataType
            Dim paramType As ForgeTypeId = ReturnParameterTypeFromName(strDataType)
            Dim strGroupName As String = TempParamInfo.GroupName
            ' An empty group name falls back to "Exported Parameters", the same default the apply
            ' methods use.
            If strGroupName = "" Then strGroupName = "Exported Parameters"
            Dim MyDefGroup As DefinitionGroup = GetOrCreateSharedParamsGroup(TempDefFile, strGroupName)
            'now create the parameter in the group
            Dim Temp2Def As Definition = GetOrCreateSharedParamDefinition(
                MyDefGroup, paramType, strName, blnVisible, TempParamInfo.Tooltip, CBool(TempParamInfo.UserModifiable))
            ' Only an ExternalDefinition carries a GUID. Any other result, or Nothing, makes the
            ' function return "".
            Dim tempdef As ExternalDefinition = TryCast(Temp2Def, ExternalDefinition)
            If Not tempdef Is Nothing Then
                App.SharedParametersFilename = CurrentSharedFieldsFilePath
                GetNewGUIDForParamInfo = tempdef.GUID.ToString
            Else
                App.SharedParametersFilename = CurrentSharedFieldsFilePath
                GetNewGUIDForParamInfo = ""
            End If
        Catch ex As Exception
            App.SharedParametersFilename = CurrentSharedFieldsFilePath
            MsgBox(ex.Message)
            Return ""
        Finally
            ' Finally also runs after the Return "" in the Catch block, so both temporary files
            ' are removed on failure too.
            DeleteTempFile(strTempBasePath)
            DeleteTempFile(strFilePath)
        End Try
    End Function

    ''' <summary>
    ''' Deletes a file on a best-effort basis. An empty or Nothing path is skipped, and IO or access
    ''' errors are ignored so that cleanup in the Finally blocks does not throw over the real
    ''' result.
    ''' </summary>
    Private Sub DeleteTempFile(ByVal FilePath As String)
        If String.IsNullOrEmpty(FilePath) Then Exit Sub
        Try
            File.Delete(FilePath)
        Catch ex As IOException
        Catch ex As UnauthorizedAccessException
        End Try
    End Sub

    ''' <summary>
    ''' Redraws SelectedParamsDataGrid from SelectedParameterList. It rebuilds the ParamToReplace
    ''' choices: a blank entry, the delete marker, and, in a family document, every family parameter
    ''' name. Each item's ParamToReplace and upper-cased GroupUnder are then added to their combo
    ''' columns when missing, so every cell value is one of its column's items. HighlightAll selects
    ''' all rows afterwards.
    ''' </summary>
    Private Sub TransferSelectedListToSelectedGrid(ByVal HighlightAll As Boolean)
        ' Paired with SetDataGridViewsBackToDynamic at the end of the method. Any new early exit
        ' between the two calls would skip the second one.
        SetDataGridViewstoStaticTemprorarily()
        Me.SelectedParamsDataGrid.Rows.Clear()
        'fill the dropdown list for Param to Replace on selected list
        Dim ParamToReplaceColumn As DataGridViewComboBoxColumn = TryCast(Me.SelectedParamsDataGrid.Columns("ParamParamToReplace"), DataGridViewComboBoxColumn)
        If MyDoc.IsFamilyDocument = True Then
            Dim itparams As FamilyParameterSetIterator = CType(MyDoc.FamilyManager.Parameters.GetEnumerator(), FamilyParameterSetIterator)
            If Not ParamToReplaceColumn Is Nothing Then
                ParamToReplaceColumn.Items.Clear()
                ParamToReplaceColumn.Items.Add("")
                ParamToReplaceColumn.Items.Add("*Delete This Parameter*")
                Do While itparams.MoveNext()
                    Dim familyparam As FamilyParameter = CType(itparams.Current, FamilyParameter)
                    Try
                        ParamToReplaceColumn.Items.Add(familyparam.Definition.Name)
                    Catch ex As Exception
                        ' A family parameter whose definition name cannot be read is left out of
                        ' the choices, and the loop continues.
                        Dim exit1 As String = ""
                    End Try
                Loop
            End If
        Else
            If Not ParamToReplaceColumn Is Nothing Then
                ParamToReplaceColumn.Items.Clear()
                ParamToReplaceColumn.Items.Add("")
                ParamToReplaceColumn.Items.Add("*Delete This Parameter*")
            End If
        End If

        For Each ItemInList In SelectedParameterList
            ' Nothing becomes "" so the Contains check and the combo cell treat it as the blank
            ' choice that is already listed.
            If ItemInList.ParamToReplace Is Nothing Then ItemInList.ParamToReplace = ""
            If Not ParamToReplaceColumn.Items.Contains(ItemInList.ParamToReplace) Then ParamToReplaceColumn.Items.Add(ItemInList.ParamToReplace)
            Dim ParamGroupUnderColumn As DataGridViewComboBoxColumn = TryCast(Me.SelectedParamsDataGrid.Columns("ParamGroupUnder"), DataGridViewComboBoxColumn)
            If Not ParamGroupUnderColumn Is Nothing Then
                If Not ParamGroupUnderColumn.Items.Contains(ItemInList.GroupUnder.ToUpper) Then
                    ParamGroupUnderColumn.Items.Add(ItemInList.GroupUnder.ToUpper)
                End If
            End If
            ' The values must follow the grid's column order, from name through UserModifiable.
            ' GroupUnder is upper-cased here to match the combo item added above.
            Me.SelectedParamsDataGrid.Rows.Add(ItemInList.Name, ItemInList.InstanceOrType, ItemInList.GroupUnder.ToUpper, ItemInList.DataType, ItemInList.Source, ItemInList.GroupName, ItemInList.GUID, ItemInList.Visible, ItemInList.ParamToReplace, ItemInList.MapToElecConnector, ItemInList.Data, ItemInList.Formula, ItemInList.Tooltip, ItemInList.UserModifiable)
        Next
        If HighlightAll = True Then
            For Each DataRow As DataGridViewRow In Me.SelectedParamsDataGrid.Rows
                DataRow.Selected = True
            Next
        End If
        SetDataGridViewsBackToDynamic()
    End Sub
    ''' <summary>
    ''' Turns partial cell selections into full row selections, so that selecting any cell removes
    ''' its whole row.
    ''' </summary>
    Private Sub RemoveFromListButton_Click(sender As Object, e As EventArgs) Handles RemoveFromListButton.Click
        'Select any cells temporarily so that rows will be selected
        For Each Cell As DataGridViewCell In Me.SelectedParamsDataGrid.SelectedCells
            Me.SelectedParamsDataGrid.Rows(Cell.RowIndex).Selected = True
        Next
        For Each row As DataGridViewRow In Me.SelectedParamsDataGrid.SelectedRows
            Dim myrow As ParameterInfo = GetParameterInfoFromSelectedDataGridRow(row)
            ' List.Remove removes only the first item that compares equal to the ParameterInfo
            ' read back from the row. When nothing matches, the list is left unchanged.
            SelectedParameterList.Remove(myrow)
        Next
        ' The grid is rebuilt from the list instead of deleting rows directly, so the grid and
        ' SelectedParameterList stay in step.
        TransferSelectedListToSelectedGrid(False)
    End Sub

    ''' <summary>
    ''' Startup order: show the form, build the data-type dictionaries, and read the template list
    ''' from the spreadsheet or text reader. It then sizes the source grid and selects every row in
    ''' it, adds the current shared parameters file to the path list, opens the schedule tab when
    ''' the active view is a schedule, and finally translates the form.
    ''' </summary>
    Private Sub PSched2_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Show()
        CreateDictionaryLegacyDataTypesToForgeTypeID()
        CreateDictionaryNewDataTypesToForgeTypeID()
        ' The guide and video buttons appear only when the upper-cased user domain neither
        ' contains the first listed name nor equals the second.
        If Not (Environment.UserDomainName.ToUpper.Contains("GARNETRA") Or Environment.UserDomainName.ToUpper = "EXAMPLEDOM") Then
            ViewUserGuideButton.Visible = True
            WatchVideoButton.Visible = True
        End If
        ' EndsWith ignores case here, so a path ending in ".XLSX" goes to the spreadsheet reader.
        If MyTemplatesFilePath.EndsWith("xlsx", StringComparison.OrdinalIgnoreCase) Then
            ReadExcelTemplateToArray()
        Else
            ReadTextTemplateToArray()
        End If
        Me.SPListDataGrid.AutoResizeColumns()
        Me.SPListDataGrid.AutoResizeRows()

        'select all rows in shared parameters list
        For Each MyRow As DataGridViewRow In SPListDataGrid.Rows
            MyRow.Selected = True
        Next
        'Fill the Shared Parameter TextBox
        'do we already have this shared parameter file in the list? no need to add twice
        'also trim blank entry
        Dim SharedParamsFileAlreadyInList As Boolean = False
        For Each item In Me.SPFilePathBox.Items
            Dim myitem As String = item
            ' The comparison is case-insensitive, so the same path in different casing is not
            ' added twice.
            If myitem.ToLower = MyDoc.Application.SharedParametersFilename.ToLower Then SharedParamsFileAlreadyInList = True
        Next
        ' A blank entry is removed before the current path is added, so the list never shows an
        ' empty choice.
        If Me.SPFilePathBox.Items.Contains("") Then Me.SPFilePathBox.Items.Remove("")
        If SharedParamsFileAlreadyInList = False Then Me.SPFilePathBox.Items.Add(MyDoc.Application.SharedParametersFilename)
        'If current view is a schedule, switch to that tab
        Dim oSch As ViewSchedule = TryCast(MyDoc.GetElement(MyDoc.ActiveView.Id), ViewSchedule)
        If Not oSch Is Nothing Then
            TabControl1.SelectedIndex = 1
        End If

        Try
            'Form name is likely to change from PSched because language XML was generated from the prior name
            Call TranslateThisForm(Me, True)

        Catch ex As Exception
            ' A translation failure only shows a message. The form stays open in its untranslated
            ' text.
            MsgBox("Unable to load Language Translations: " & ex.Message, MsgBoxStyle.OkOnly, "Language Translation Error")
        End Try

    End Sub
    ''' <summary>
    ''' Every text change refills the source grid from CurrentParameterList.
    ''' </summary>
    Private Sub SPListSearchBox_TextChanged(sender As Object, e As EventArgs) Handles SPListSearchBox.TextChanged
        FillListFromCurrentParameterList()

    End Sub
    ''' <summary>
    ''' Applies SelectedParameterList to a project document. When
    ''' IndividualCategorySelectionCheckBox is off, one category dialog sets the categories for all
    ''' parameters. When it is on, a dialog opens for each parameter. Items whose data type does not
    ''' resolve are skipped. The Finally block restores the shared parameters file, disposes the
    ''' transaction even when an exception skips Commit, and deletes both temporary files.
    ''' </summary>
    Private Sub SetProjectDocumentParameters(ByVal MyDoc As Document)
        ' An empty list exits before any transaction or temporary file is created.
        If SelectedParameterList.Count = 0 Then
            MsgBox("No parameters are selected.", vbOKOnly, "Select Parameters")
            Exit Sub
        End If
        Dim MyTrans = New Transaction(MyDoc, "Parameter Scheduler")
        MyTrans.Start()
        Dim CurrentSharedParamFileName As String = MyDoc.Application.SharedParametersFilename
        Dim TempBaseFilePath As String = ""
        Dim TempFilePath As String = ""
        Try
        Dim CategoryList As IList(Of Category)
        If IndividualCategorySelectionCheckBox.Checked = False Then
            Dim MySelector As New CategorySelector(revit, "All Parameters")
            MySelector.ShowDialog()
            CategoryList = MySelector.SelectedCategories
        End If
        'make a shared params file
        'create a new, empty file so we can fill it
        TempBaseFilePath = Path.GetTempFileName
        TempFilePath = TempBaseFilePath & ".txt"
        Using MyOutputFile As FileStream = File.Create(TempFilePath)

        End Using
        'set the text file as the current shared parameters file
        MyDoc.Application.SharedParametersFilename = TempFilePath
        'export all selected parameters to the text file so they can be enabled via API binding
        Dim ExportSuccess As Boolean

        ' Binding runs only after every selected parameter has been exported to the temporary
        ' shared parameters file. If the export fails, the transaction is committed with no
        ' bindings.
        ExportSuccess = ExportSelectedParametersToFile(TempFilePath, SelectedParameterList)
        If ExportSuccess Then
            For Each item In SelectedParameterList

                'get the list of categories first
                If IndividualCategorySelectionCheckBox.Checked Then
                    Dim ItemSelector As New CategorySelector(revit, item.Name)
                    ItemSelector.ShowDialog()
                    CategoryList = ItemSelector.SelectedCategories
                End If

                Dim strGroupname As String = item.GroupName
                If strGroupname = "" Then strGroupname = "Exported Parameters"
                Dim paramtype As ForgeTypeId = ReturnParameterTypeFromName(item.DataType)
                ' Data types that ReturnParameterTypeFromName cannot resolve are skipped without a
                ' message.
                If paramtype = Nothing Then Continue For
                Dim blnVisible As Boolean
                If item.Visible = "0" Then
                    blnVisible = False
                Else
                    blnVisible = True
                End If
                Dim blnInstance As Boolean
                ' Only "type", in any case, makes a type parameter. Every other value, including
                ' "", binds as an instance parameter.
                If item.InstanceOrType.ToLower = "type" Then
                    blnInstance = False
                Else
                    blnInstance = True
                End If
                Dim blnDeleteParam As Boolean = False
                ' The delete marker chosen in the ParamToReplace column is passed on as a delete
                ' request, not as a parameter name.
                If item.ParamToReplace = "*Delete This Parameter*" Then blnDeleteParam = True
                Dim blnUserModifiable As Boolean
                ' Only the exact string "0" makes the parameter read-only for users.
                If item.UserModifiable = "0" Then
                    blnUserModifiable = False
                Else
                    blnUserModifiable = True
                End If
                Dim ParamGroup As BuiltInParameterGroup = ReturnParameterGroupFromName(item.GroupUnder)
                Dim ParamExists As Boolean = BindSharedParamToListOfCategories(MyDoc, CategoryList, item.Name, strGroupname, paramtype, blnVisible, blnInstance, ParamGroup, item.Tooltip, blnDeleteParam, blnUserModifiable)
            Next
        End If
        'return the shared parameters file name to what it was before running this plugin
        MyDoc.Application.SharedParametersFilename = CurrentSharedParamFileName
        'commit transaction
        MyTrans.Commit()
        Finally
            MyDoc.Application.SharedParametersFilename = CurrentSharedParamFileName
            MyTrans.Dispose()
            DeleteTempFile(TempBaseFilePath)
            DeleteTempFile(TempFilePath)
        End Try

    End Sub
    ''' <summary>
    ''' Same steps as SetProjectDocumentParameters, but every selected parameter is bound to the
    ''' single category passed in. There are no category dialogs and no check for an empty
    ''' selection.
    ''' </summary>
    Private Sub SetProjectDocumentParametersForCategory(ByVal MyDoc As Document, ByVal ApplyToCategory As Category)
        Dim MyTrans = New Transaction(MyDoc, "Project Category Parameters")
        MyTrans.Start()

        'make a shared params file
        Dim CurrentSharedParamFileName As String = MyDoc.Application.SharedParametersFilename
        Dim TempBaseFilePath As String = ""
        Dim TempFilePath As String = ""
        Try
        'create a new, empty file so we can fill it
        TempBaseFilePath = Path.GetTempFileName
        TempFilePath = TempBaseFilePath & ".txt"
        Using MyOutputFile As FileStream = File.Create(TempFilePath)

        End Using
        'set the text file as the current shared parameters file
        MyDoc.Application.SharedParametersFilename = TempFilePath
        'export all selected parameters to the text file so they can be enabled via API binding
        Dim ExportSuccess As Boolean

        ExportSuccess = ExportSelectedParametersToFile(TempFilePath, SelectedParameterList)
        If ExportSuccess Then
            For Each item In SelectedParameterList

                Dim strGroupname As String = item.GroupName
                If strGroupname = "" Then strGroupname = "Exported Parameters"
                Dim paramtype As ForgeTypeId = ReturnParameterTypeFromName(item.DataType)
                ' Skips items whose data type does not resolve, as in the project version.
                If paramtype = Nothing Then Continue For
                Dim blnVisible As Boolean
                If item.Visible = "0" Then
                    blnVisible = False
                Else
                    blnVisible = True
                End If
                Dim blnInstance As Boolean
                If item.InstanceOrType.ToLower = "type" Then
                    blnInstance = False
                Else
                    blnInstance = True
                End If
                Dim ParamGroup As BuiltInParameterGroup = ReturnParameterGroupFromName(item.GroupUnder)
                Dim blnDeleteParam As Boolean = False
                If item.ParamToReplace = "*Delete This Parameter*" Then blnDeleteParam = True
                Dim blnUserModifiable As Boolean
                If item.UserModifiable = "0" Then
                    blnUserModifiable = False
                Else
                    blnUserModifiable = True
                End If

                ' Binds to ApplyToCategory with the same visibility, instance, group, tooltip,
                ' delete and modifiable values the project version derives.
                Dim ParamExists As Boolean = BindSharedParam(MyDoc, ApplyToCategory, item.Name, strGroupname, paramtype, blnVisible, blnInstance, ParamGroup, item.Tooltip, blnDeleteParam, blnUserModifiable)
            Next
        End If
        'return the shared parameters file name to what it was before running this plugin
        MyDoc.Application.SharedParametersFilename = CurrentSharedParamFileName
        'commit transaction
        MyTrans.Commit()
        Finally
            ' The shared parameters file is restored here even when an exception skipped the
            ' restore before Commit.
            MyDoc.Application.SharedParametersFilename = CurrentSharedParamFileName
            MyTrans.Dispose()
            DeleteTempFile(TempBaseFilePath)
            DeleteTempFile(TempFilePath)
        End Try


    End Sub
    Private Sub ClearSelectedSPListBox_Click(sender As Object, e As EventArgs) Handles ClearSelectedSPListBox.Click
        ' The selection is cleared only when the user answers Yes. The grid is then redrawn empty.
        Dim result = MessageBox.Show("Are you sure you want to clear the list of selected parameters?", "Confirm Clear", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If result = DialogResult.Yes Then
            'Code to clear the list
            SelectedParameterList.Clear()
            TransferSelectedListToSelectedGrid(False)
        End If

    End Sub

    Private Sub ApplySelectedParametersButton_Click(sender As Object, e As EventArgs) Handles ApplySelectedParametersButton.Click
        Try
            ' The guard checks the grid's row count, which TransferSelectedListToSelectedGrid
            ' keeps in step with SelectedParameterList.
            If Me.SelectedParamsDataGrid.Rows.Count = 0 Then
                MsgBox("No parameters are selected.", vbOKOnly, "Select Parameters")
                Exit Sub
            End If
            ' Family documents take a separate path that receives the list directly. Projects use
            ' the category-binding path.
            If MyDoc.IsFamilyDocument Then
                SetFamilyDocumentParameters(MyDoc, SelectedParameterList)
            Else
                SetProjectDocumentParameters(MyDoc)
            End If
            MsgBox("Done Setting Parameters", vbOKOnly, "Parameter Scheduler")

        Catch ex As Exception
            ' Any exception from either path ends up here. It shows the error text instead of the
            ' "Done Setting Parameters" message.
            MsgBox("Cannot complete changes.  Please verify that the correct family is still open or cancel and try again.  Error: " & ex.Message)
            Exit Sub
        End Try

    End Sub
End Class
