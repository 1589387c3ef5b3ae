Imports System.DirectoryServices.AccountManagement
Imports System.Windows.Forms
Imports System.IO
Imports Autodesk.Revit
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Events

Partial Public Class PSched2
    Inherits System.Windows.Forms.Form

#Region "Global Vars"



#End Region

    ''' <summary>
    ''' Returns False only when the file is not found. Pairs with an empty GUIDNew are skipped.
    ''' </summary>
    Private Function ReplaceGUIsForSharedParameters(ByVal FileName As String, ByVal GUIDPairs As IList(Of GUIDPair)) As Boolean
        'To replace GUIDs from one guid set (pairs in FileName) to another; to work with shared params in new family (or
        'any other doc). e.g. Replace GUIDs in Pipe Schedule Assy Params file with those from project shared params file
        'return True if completed, else False.
        If Dir(FileName) <> "" Then

            'Read file
            Dim lnes As Array
            Dim lnesList As New Generic.List(Of String)
            lnes = IO.File.ReadAllLines(FileName)
            lnesList.AddRange(lnes)
            ' The list holds its own references to the lines, so clearing the array leaves
            ' lnesList intact.
            Array.Clear(lnes, 0, lnes.Length)   'Erase the array

            'replace all lines found with new guids. But beware: the first time in each line will have been changed to
            'the new GUID, so next search for it will not be found. Beware.
            For Each pair As GUIDPair In GUIDPairs
                If pair.GUIDNew = "" Then Continue For
                For i As Integer = 0 To lnesList.Count - 1
                    ' String.Replace is ordinal and case-sensitive and replaces every occurrence
                    ' in the line. A GUID written in different letter case is left unchanged.
                    lnesList(i) = lnesList(i).Replace(pair.GUIDToFind, pair.GUIDNew)
                Next
            Next

            'Write File
            lnes = lnesList.ToArray
            ' A String array always implements IEnumerable(Of String), so this cast cannot yield
            ' Nothing.
            Dim lnesFinal As IEnumerable(Of String) = TryCast(lnes, IEnumerable(Of String))
            ' The file is always rewritten as UTF-16 (Encoding.Unicode), whatever its encoding was
            ' before.
            IO.File.WriteAllLines(FileName, lnesFinal, System.Text.Encoding.Unicode)

            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Binds one parameter to every listed category that allows bound parameters. It keeps any
    ''' categories the parameter is already bound to. The name match ignores case in the current
    ''' culture. Any exception returns False.
    ''' </summary>
    Public Shared Function BindSharedParamToListOfCategories(ByVal doc As Document, ByVal ListOfCat As List(Of Category), ByVal paramName As String, _
                                           ByVal grpName As String, ByVal paramType As DB.ForgeTypeId, ByVal visible As Boolean, _
                                           ByVal instanceBinding As Boolean, GroupUnderGroup As BuiltInParameterGroup, ToolTip As String,
                                           DeleteThisParam As Boolean, UserModifiable As Boolean) As Boolean
        ' By helper from Revit Developer's Guide, Chapter 11
        ' Create a category set for binding shared parameters
        ' Also if there is an existing parameter binding for this parameter, transfer the existing categories
        ' Then try to add the new categories to the set and 

        Try
            Dim app As Autodesk.Revit.ApplicationServices.Application = doc.Application
            Dim catSet As CategorySet = app.Create.NewCategorySet()

            ' Try to get Binding of param from actual doc and go through all bindings, 
            ' checking to see if the parameter specified has been 

            Dim existingDef As Definition = Nothing
            Dim bindingMapIter As DefinitionBindingMapIterator = doc.ParameterBindings.ForwardIterator()

            While bindingMapIter.MoveNext()
                Dim ExistingBindingDef As Definition = bindingMapIter.Key
                Dim b As ElementBinding = DirectCast(bindingMapIter.Current, ElementBinding)

                ' Find param by name
                If paramName.Equals(ExistingBindingDef.Name, StringComparison.CurrentCultureIgnoreCase) Then
                    If DeleteThisParam Then
                        ' Returning right after Remove means the iterator is never advanced over
                        ' the changed map. A False result can therefore mean "deleted" as well as
                        ' "failed".
                        doc.ParameterBindings.Remove(ExistingBindingDef)
                        Return False
                    End If
                    ' Reusing the definition already bound in the document keeps it bound as it
                    ' is. paramType, visible, ToolTip and UserModifiable are then not used.
                    existingDef = ExistingBindingDef

                    ' Get all existing categories
                    For Each existingCat In b.Categories
                        catSet.Insert(existingCat)
                    Next
                End If
            End While

            ' The shared parameter file is opened even when an existing definition was found. A
            ' missing or unreadable file returns False in that case too.
            Dim defFile As DefinitionFile = GetOrCreateSharedParamsFile(app)
            If defFile Is Nothing Then Return False

            Dim defGrp As DefinitionGroup = GetOrCreateSharedParamsGroup(defFile, grpName)
            Dim def As Definition
            If existingDef Is Nothing Then
                def = GetOrCreateSharedParamDefinition(defGrp, paramType, paramName, visible, ToolTip, UserModifiable)
            Else
                def = existingDef
            End If

            ' Add all elements that we want parameter to be bound to
            For Each Cat As Category In ListOfCat
                ' Categories that disallow bound parameters are skipped without failing the call.
                If Cat.AllowsBoundParameters Then
                    If Not catSet.Contains(Cat) Then catSet.Insert(Cat)
                End If
            Next

            ' Changes to ParameterBindings need an open transaction, and none is started here, so
            ' the caller must hold one.
            If instanceBinding Then
                Dim ib As InstanceBinding = Nothing
                ib = app.Create.NewInstanceBinding(catSet)
                ' Insert returns False when the definition is already bound. ReInsert then
                ' replaces that binding, so the merged category set and the chosen instance/type
                ' kind take effect.
                If doc.ParameterBindings.Insert(def, ib, GroupUnderGroup) Then
                    Return True
                Else
                    If doc.ParameterBindings.ReInsert(def, ib, GroupUnderGroup) Then Return True
                End If
                Return False
            Else    ' Type Binding
                Dim tb As TypeBinding = Nothing
                tb = app.Create.NewTypeBinding(catSet)
                If doc.ParameterBindings.Insert(def, tb, GroupUnderGroup) Then
                    Return True
                Else
                    If doc.ParameterBindings.ReInsert(def, tb, GroupUnderGroup) Then Return True
                End If
                Return False
            End If

        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Binds one parameter to a single category and adds it to any categories already bound. It
    ''' returns False at once if the category disallows bound parameters, and on any exception.
    ''' </summary>
    Public Shared Function BindSharedParam(ByVal doc As Document, ByVal cat As Category, ByVal paramName As String, _
                                           ByVal grpName As String, ByVal paramType As DB.ForgeTypeId, ByVal visible As Boolean, _
                                           ByVal instanceBinding As Boolean, _
                                           GroupUnderGroup As BuiltInParameterGroup, ToolTip As String,
                                           DeleteThisParam As Boolean, UserModifiable As Boolean) As Boolean
        Try
            If Not cat.AllowsBoundParameters Then
                Return False
            End If

            Dim app As Autodesk.Revit.ApplicationServices.Application = doc.Application
            Dim catSet As CategorySet = app.Create.NewCategorySet()

            ' Try to get Binding of param from actual doc
            Dim existingDef As Definition = Nothing
            Dim bindingMapIter As DefinitionBindingMapIterator = doc.ParameterBindings.ForwardIterator()

            While bindingMapIter.MoveNext()
                Dim ExistingBindingDef As Definition = bindingMapIter.Key
                Dim b As ElementBinding = DirectCast(bindingMapIter.Current, ElementBinding)

                ' Find param by name
                If paramName.Equals(ExistingBindingDef.Name, StringComparison.CurrentCultureIgnoreCase) Then
                    If DeleteThisParam Then
                        doc.ParameterBindings.Remove(ExistingBindingDef)
                        Return False
                    End If
                    existingDef = ExistingBindingDef
                    ' This category is already bound, so nothing is changed. Return True only when
                    ' both the data type and the instance/type kind match. False tells the caller
                    ' to remove and rebind.
                    If b.Categories.Contains(cat) Then
                        ' Param already bound to current cat -- check data type and binding
                        ' If param is already bound to the cat, and data type, and instance/type is wrong, delete and rebind
                        ' in called code

                        'changed for Revit 2022 -- Added "paramtype". > GetDataType <> Parameter.ParameterType
                        If paramType <> ExistingBindingDef.GetDataType Then
                            Return False
                        End If

                        If instanceBinding Then
                            If b.GetType() IsNot GetType(InstanceBinding) Then
                                Return False
                            End If
                        Else
                            If b.GetType() IsNot GetType(TypeBinding) Then
                                Return False
                            End If
                        End If

                        Return True

                    Else
                        ' Get all existing categories
                        For Each existingCat In b.Categories
                            catSet.Insert(existingCat)
                        Next
                    End If
                End If
            End While

            Dim defFile As DefinitionFile = GetOrCreateSharedParamsFile(app)
            If defFile Is Nothing Then Return False

            Dim defGrp As DefinitionGroup = GetOrCreateSharedParamsGroup(defFile, grpName)
            Dim def As Definition
            If existingDef Is Nothing Then
                def = GetOrCreateSharedParamDefinition(defGrp, paramType, paramName, visible, ToolTip, UserModifiable)
            Else
                def = existingDef
            End If

            ' Make sure new cat is added
            catSet.Insert(cat)

            If instanceBinding Then
                Dim ib As InstanceBinding = Nothing
                ib = app.Create.NewInstanceBinding(catSet)
                If doc.ParameterBindings.Insert(def, ib, GroupUnderGroup) Then
                    Return True
                Else
                    If doc.ParameterBindings.ReInsert(def, ib, GroupUnderGroup) Then Return True
                End If
                Return False
            Else    ' Type Binding
                Dim tb As TypeBinding = Nothing
                tb = app.Create.NewTypeBinding(catSet)
                If doc.ParameterBindings.Insert(def, tb, GroupUnderGroup) Then
                    Return True
                Else
                    If doc.ParameterBindings.ReInsert(def, tb, GroupUnderGroup) Then Return True
                End If
                Return False
            End If

        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Returns the shared parameter file the application points to. It creates an empty one in My
    ''' Documents if no file is set. Any failure returns Nothing with no message.
    ''' </summary>
    Public Shared Function GetOrCreateSharedParamsFile(ByVal app As Autodesk.Revit.ApplicationServices.Application) As DefinitionFile
        'Helper From Revit Developer's Guide, Chapter 11
        Dim defFile As DefinitionFile
        Dim SPFN As String = String.Empty
        Try
            SPFN = app.SharedParametersFilename
            If String.Empty = SPFN Then
                '.txt can be any extension
                SPFN = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\MyRevitSharedParams.txt"
                ' FileMode.Create truncates an existing file of this name, so a
                ' MyRevitSharedParams.txt already in My Documents is emptied whenever the
                ' application has no shared parameter file set.
                Dim stream As New FileStream(SPFN, FileMode.Create, FileAccess.Write)
                Dim s As New StreamWriter(stream, System.Text.Encoding.Unicode)
                s.Close()
                app.SharedParametersFilename = SPFN
            End If
            defFile = app.OpenSharedParameterFile()
        Catch ex As Exception
            defFile = Nothing
        End Try
        Return defFile
    End Function

    Public Shared Function CreateOrAppendSharedParamsFile(ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal filename As String) As DefinitionFile
        'Helper From Revit Developer's Guide, Chapter 11
        Dim defFile As DefinitionFile
        Try
            ' An existing file is kept and only opened, so new groups and definitions are added to
            ' its current content.
            If Not System.IO.File.Exists(filename) Then
                Dim stream As New FileStream(filename, FileMode.Create, FileAccess.Write)
                Dim s As New StreamWriter(stream, System.Text.Encoding.Unicode)
                s.Close()
            End If
            ' This changes the application's shared parameter file setting, so later
            ' GetOrCreateSharedParamsFile calls open this file.
            app.SharedParametersFilename = filename
            defFile = app.OpenSharedParameterFile()
        Catch ex As Exception
            MessageBox.Show("ERROR: Failed to create Shared Params File: " & ex.Message)
            defFile = Nothing
        End Try
        Return defFile
    End Function

    Public Shared Function GetOrCreateSharedParamsGroup(ByVal defFile As DefinitionFile, ByVal grpName As String) As DefinitionGroup
        ' Helper From Revit Developer's Guide, Chapter 11
        Dim defGrp As DefinitionGroup
        Try
            defGrp = defFile.Groups.Item(grpName)
            ' Groups.Item returns Nothing for an unknown name, and only then is the group created.
            ' On error the method returns Nothing, and the definition lookup that follows then
            ' returns Nothing as well.
            If defGrp Is Nothing Then
                defGrp = defFile.Groups.Create(grpName)
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("ERROR: Failed to get or create Shared Params Group: {0}", ex.Message))
            defGrp = Nothing
        End Try
        Return defGrp
    End Function

    Public Shared Function GetOrCreateSharedParamDefinition(ByVal defGrp As DefinitionGroup, ByVal parType As DB.ForgeTypeId, ByVal parName As String, _
                       ByVal visible As Boolean, ToolTip As String, UserModifiable As Boolean) As Definition
        ' Helper From Revit Developer's Guide, Chapter 11
        Dim def As Definition
        Try
            ' A definition found by name is returned as is. parType, visible, ToolTip and
            ' UserModifiable apply only when a new one is created.
            def = defGrp.Definitions.Item(parName)
            If def Is Nothing Then
                Dim OptV As ExternalDefinitionCreationOptions = New ExternalDefinitionCreationOptions(parName, parType)
                OptV.Visible = visible
                OptV.UserModifiable = UserModifiable
                ' A Nothing tooltip becomes empty text for Description.
                If ToolTip Is Nothing Then ToolTip = ""
                OptV.Description = ToolTip
                def = defGrp.Definitions.Create(OptV)
            End If
        Catch ex As Exception
            def = Nothing
        End Try
        Return def
    End Function

    Private Sub ExportDataTypesToCSV()
        Dim writer As StreamWriter

        ' BradeRiaFilesPath is joined without a separator, so it must end with a backslash.
        Dim lngeFilename As String = BradeRiaFilesPath & "ParameterDataTypesList2023_AllForge.csv"
        Dim stream As New FileStream(lngeFilename, FileMode.Create, FileAccess.Write)
        writer = New StreamWriter(stream, System.Text.Encoding.Unicode)   'default is utf8 or utf32 and messes up degree symbol even if saved from Excel as Spreadsheet CSV
        Dim Templist As New Generic.List(Of String)

        ' Output
        Dim ForgeTypeList As Generic.List(Of ForgeTypeId) = CType(SpecUtils.GetAllSpecs(), Generic.List(Of ForgeTypeId))
        For Each item As ForgeTypeId In ForgeTypeList
            Templist.Add(item.TypeId)
        Next
        ' Sorted with the default culture-aware string comparison, one TypeId per line.
        Templist.Sort()
        For Each Sp As String In Templist
            writer.WriteLine(Sp)
        Next

        ' The writer is closed before the file is opened, so the associated program sees the
        ' complete content. If opening fails, the file is still written.
        writer.Close()
        Try
            Dim startFILE As New ProcessStartInfo
            startFILE.UseShellExecute = True
            startFILE.FileName = lngeFilename
            Process.Start(startFILE)
        Catch ex As Exception
            MsgBox("Cannot open File: " & lngeFilename & vbCrLf & "Error: " & ex.ToString)
        End Try

    End Sub

    Private Sub ExportGroupsToCSV()
        Dim writer As StreamWriter

        Dim lngeFilename As String = BradeRiaFilesPath & "ParameterGroupsList.csv"
        Dim stream As New FileStream(lngeFilename, FileMode.Create, FileAccess.Write)
        writer = New StreamWriter(stream, System.Text.Encoding.Unicode)   'default is utf8 or utf32 and messes up degree symbol even if saved from Excel as Spreadsheet CSV

        Dim ParamGroupsArray As String() = [Enum].GetNames(GetType(BuiltInParameterGroup))

        ' Add on two extras to end of list since these are ALSO indicators for MEP
        Dim ParamGroupsList As New List(Of String)
        ParamGroupsList.Add("ELECTRICAL_ENGINEERING")
        ParamGroupsList.Add("DIMENSIONS")

        For Each g As String In ParamGroupsArray
            If g.ToUpper = "INVALID" Then
                g = "OTHER"
            Else
                ' Replace removes "PG_" anywhere in the name, not only as a prefix.
                g = g.Replace("PG_", "")
            End If
            ParamGroupsList.Add(g)
        Next

        ParamGroupsArray = ParamGroupsList.ToArray

        ' Sort so we can more easily find a particular group
        Array.Sort(ParamGroupsArray)

        For Each g As String In ParamGroupsArray
            writer.WriteLine(g)
        Next

        writer.Close()
        Try
            Dim startFILE As New ProcessStartInfo
            startFILE.UseShellExecute = True
            startFILE.FileName = lngeFilename
            Process.Start(startFILE)
        Catch ex As Exception
            MsgBox("Cannot open File: " & lngeFilename & vbCrLf & "Error: " & ex.ToString)
        End Try

    End Sub

#Region "DataGrid - Bottom"


    Private Sub SelectedParamsDataGrid_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles SelectedParamsDataGrid.CellEndEdit
        'Update the info in the selected param list for the param being edited/modified.

        '' Get the current row
        Dim currentCell As DataGridViewCell = SelectedParamsDataGrid.CurrentCell
        If currentCell Is Nothing Then Exit Sub

        'Find match for currently selected parameter
        Dim rowOfInterest As DataGridViewRow = SelectedParamsDataGrid.Rows(currentCell.RowIndex)
        Dim currentPI As ParameterInfo = GetParameterInfoFromSelectedDataGridRow(rowOfInterest)

        'update parameterinfo based on value
        SelectedParameterList.Remove(currentPI)
        ' Nothing becomes empty text first, so the ToString calls below cannot fail on a cleared
        ' cell.
        If currentCell.Value Is Nothing Then currentCell.Value = ""
        ' Column indices must match the grid layout: 1 instance/type, 2 group under, 5 group name,
        ' 7 visible, and 8 to 13 replace, connector, data, formula, tooltip and user modifiable.
        ' Edits in any other column are not stored.
        If currentCell.ColumnIndex = 1 Then
            currentPI.InstanceOrType = currentCell.Value.ToString
        ElseIf currentCell.ColumnIndex = 2 Then
            currentPI.GroupUnder = currentCell.Value.ToString
        ElseIf currentCell.ColumnIndex = 7 Then
            currentPI.Visible = currentCell.Value.ToString
        ElseIf currentCell.ColumnIndex = 5 Then
            currentPI.GroupName = currentCell.Value.ToString
        ElseIf currentCell.ColumnIndex = 8 Then
            If currentCell.Value Is Nothing Then currentPI.ParamToReplace = "" Else currentPI.ParamToReplace = currentCell.Value.ToString
        ElseIf currentCell.ColumnIndex = 9 Then
            If currentCell.Value Is Nothing Then currentPI.MapToElecConnector = "" Else currentPI.MapToElecConnector = currentCell.Value.ToString
        ElseIf currentCell.ColumnIndex = 10 Then
            If currentCell.Value Is Nothing Then currentPI.Data = "" Else currentPI.Data = currentCell.Value.ToString
        ElseIf currentCell.ColumnIndex = 11 Then
            If currentCell.Value Is Nothing Then currentPI.Formula = "" Else currentPI.Formula = currentCell.Value.ToString
        ElseIf currentCell.ColumnIndex = 12 Then
            If currentCell.Value Is Nothing Then currentPI.Tooltip = "" Else currentPI.Tooltip = currentCell.Value.ToString
        ElseIf currentCell.ColumnIndex = 13 Then
            If currentCell.Value Is Nothing Then currentPI.UserModifiable = "1" Else currentPI.UserModifiable = currentCell.Value.ToString

        End If
        SelectedParameterList.Add(currentPI)

    End Sub

    ''' <summary>
    ''' Deletes the selected rows from the chosen source. Families are changed in the document, and
    ''' schedule templates only in the in-memory lists. Projects and shared parameter files only
    ''' show a message.
    ''' </summary>
    Private Sub DeleteFromSourceButton_Click(sender As Object, e As EventArgs) Handles DeleteFromSourceButton.Click

        If CurrentDocumentRadioButton.Checked Then
            Try
                Dim app As Autodesk.Revit.ApplicationServices.Application = MyDoc.Application

                If MyDoc.IsFamilyDocument() Then
                    'Check if user is sure.
                    Dim MyRT As DialogResult =
                      MessageBox.Show("Are you sure you want to delete selected parameters from the current family?",
                                      "Confirm Delete", MessageBoxButtons.YesNo, MessageBoxIcon.Question,
                                      MessageBoxDefaultButton.Button1)
                    If MyRT = DialogResult.No Then Return


                    ' All removals share one transaction, which is committed once after the loop.
                    Using SPDeleteTrans As New Transaction(MyDoc, "Delete Parameters")
                    SPDeleteTrans.Start()

                    '1. If they have any, delete from source-datagrid (instance, type, project parameters) .
                    'Start at end of list and remove from source data grid
                    Dim c As Integer = SPListDataGrid.SelectedRows.Count
                    If c > 0 Then
                        For i As Integer = c - 1 To 0 Step -1
                            Dim row As DataGridViewRow = SPListDataGrid.SelectedRows(i)
                            Dim strGUID As String = row.Cells(2).Value.ToString
                            Dim strParamName As String = row.Cells(0).Value.ToString
                            Dim ExistingFamGUID As New System.Guid
                            ' Shared parameters are looked up by GUID. Rows with a blank GUID or
                            ' "<Not Shared>" are looked up by name instead.
                            If strGUID <> "" And strGUID <> "<Not Shared>" Then
                                ExistingFamGUID = New System.Guid(strGUID)
                                Dim famParameter As FamilyParameter = MyDoc.FamilyManager.Parameter(ExistingFamGUID)
                                If famParameter IsNot Nothing Then
                                    Try
                                        MyDoc.FamilyManager.RemoveParameter(famParameter)
                                    Catch ex As Exception
                                        MsgBox("Unable to delete parameter: " & strParamName & vbCrLf & ex.Message)
                                    End Try
                                End If
                            ElseIf strParamName <> "" Then
                                Dim famParameter As FamilyParameter = MyDoc.FamilyManager.Parameter(strParamName)
                                If famParameter IsNot Nothing Then
                                    Try
                                        MyDoc.FamilyManager.RemoveParameter(famParameter)
                                    Catch ex As Exception
                                        ' Messages containing "builtIn" are suppressed, so
                                        ' built-in parameters that cannot be removed are skipped
                                        ' quietly. Each removal has its own Try, so one failure
                                        ' does not stop the others.
                                        If Not ex.Message.Contains("builtIn") Then MsgBox("Unable to delete parameter: " & strParamName & vbCrLf & ex.Message)
                                    End Try
                                End If
                            End If
                        Next
                    End If
                    SPDeleteTrans.Commit()
                    End Using

                    ' Reloaded after the commit, so the grid shows what the family actually holds.
                    GetCurrentParameterListFromCurrentDoc()
                    FillListFromCurrentParameterList()

                    MsgBox("Selected parameters (non-BuiltIn) have been deleted from the family.", MsgBoxStyle.OkOnly, "Finished Delete")
                Else
                    'PROJECTS - Code if project to delete params from.
                    'AND Check if we need to update/overwrite, duplicates in project (types/projectparams) -- probably should stick to just removing items from lists for project, whether binding or not binding.
                    MsgBox("This button has not been programmed yet for projects.")
                    Return
                End If


            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

        ElseIf SPFileRadioButton.Checked Then
            MsgBox("This button has not been programmed yet for SP Files.")

        ElseIf ScheduleTemplatesRadioButton.Checked Then
            '' Make sure user wants to do this
            Dim MyRT As DialogResult =
                MessageBox.Show("Are you sure you want to delete selected parameters from the schedule template?",
                                "Confirm Delete", MessageBoxButtons.YesNo, MessageBoxIcon.Question,
                                MessageBoxDefaultButton.Button1)
            If MyRT = DialogResult.No Then Return

            If ScheduleTypeListBox.SelectedItem Is Nothing Then Exit Sub
            Dim tempname As String = ScheduleTypeListBox.SelectedItem.ToString
            If tempname = "" Then Exit Sub

            '' Delete parameters for this template from AllParametersFromTemplateList
            Dim paramsToDelete As New List(Of ParameterInfo)
            For Each p As ParameterInfo In AllParametersFromTemplateList
                If p.TemplateName = tempname Then
                    paramsToDelete.Add(p)
                End If
            Next

            For Each d As ParameterInfo In paramsToDelete
                AllParametersFromTemplateList.Remove(d)
            Next

            '' Delete parameters from this template from CurrentParameterList
            Dim currentparamstodelete As New List(Of ParameterInfo)
            Dim c As Integer = SPListDataGrid.SelectedRows.Count
            If c > 0 Then
                For i As Integer = c - 1 To 0 Step -1
                    Dim row As DataGridViewRow = SPListDataGrid.SelectedRows(i)
                    Dim strGUID As String = row.Cells(2).Value.ToString
                    Dim strPName As String = row.Cells(0).Value.ToString

                    For Each p As ParameterInfo In CurrentParameterList
                        ' Check for Name, GUID, Template
                        If p.GUID = strGUID And p.Name = strPName And p.TemplateName = tempname Then
                            currentparamstodelete.Add(p)
                            Exit For
                        End If
                    Next

                Next

            End If

            '' Actually delete. Since we are looping through CurrentParameterList removing items from it, we do in this two-step approach.
            For Each p As ParameterInfo In currentparamstodelete
                CurrentParameterList.Remove(p)
            Next

            '' Add back all of the parameters in the CurrentParameterList to the master list, AllParameterList
            '' Add after delete, so that we don't get duplicates
            For Each p As ParameterInfo In CurrentParameterList
                AllParametersFromTemplateList.Add(p)
            Next

            ' A template left with no parameters is dropped from both the list box and
            ' CurrentTemplateList.
            If CurrentParameterList.Count = 0 Then
                ScheduleTypeListBox.Items.Remove(tempname)
                CurrentTemplateList.Remove(tempname)
            End If

            TransferAllParametersToText()
            ''
            '' Select new template to show
            ''
            If ScheduleTypeListBox.Items.Count > 0 Then
                ' When the template was removed from the list box there is no selection, so the
                ' first entry is chosen.
                If ScheduleTypeListBox.SelectedIndex >= 0 Then
                    ScheduleTypeListBox.SetSelected(ScheduleTypeListBox.SelectedIndex, True)
                Else
                    ScheduleTypeListBox.SetSelected(0, True)
                End If
            End If


            MsgBox("Selected parameters have been deleted from the template.", MsgBoxStyle.OkOnly, "Finished Delete")
        End If
    End Sub

#End Region

End Class
