' Finds which scheduled shared parameters are missing from the families chosen in the project
' review, and pushes the parameters listed in the review grid back into those families.
' GetMissingParametersFromSelectedFamilies builds on GetAllScheduledSharedParametersFromSchedule,
' which resolves every schedule field to a ParameterInfo. It tries the scheduled elements first,
' then the shared parameter file, then the saved templates. The results go to the review grid
' (ProjectReviewParamenterDataGridView), and FixMissingParametersButton_Click reads that grid
' back, edits each family document and reloads it into MyDoc. The file also holds template
' renaming, the cancel flag used by the progress loop, and column visibility toggles.
Imports System
Imports System.IO
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.Attributes
Imports System.Windows.Forms

Partial Public Class PSched2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns one ParameterInfo per scheduled parameter and selected family pair where the family
    ''' lacks that parameter, with TemplateName overwritten to hold the family name. For example, 3
    ''' scheduled parameters and 2 selected families, where one family lacks one parameter, give a
    ''' single entry. When the schedule is Nothing the function falls through and returns Nothing.
    ''' Any "Parameters not in use" message box comes from the helper call that reads the schedule.
    ''' </summary>
    Private Function GetMissingParametersFromSelectedFamilies(ByVal MyScheduleToSearch As ViewSchedule) As IList(Of ParameterInfo)
        If MyScheduleToSearch IsNot Nothing Then
            'Get a list of all of the scheduled parameters
            Dim ScheduledParameterInfoList As IList(Of ParameterInfo) = New List(Of ParameterInfo)
            ScheduledParameterInfoList = GetAllScheduledSharedParametersFromSchedule(MyScheduleToSearch)
            Dim MissingParameters As IList(Of ParameterInfo) = New List(Of ParameterInfo)

            'Get a list of the elements in the schedule
            'First make a filtered element collector.  feed the filtered element collector the document and the schedule view id
            Dim elementsCollector As New FilteredElementCollector(MyDoc, MyScheduleToSearch.Id)
            'Convert the elements from the elements collector to a list
            Dim familylist As ICollection(Of Element) = elementsCollector.ToElements()
            If ScheduledParameterInfoList Is Nothing Then Return Nothing
            'Loop through all of the scheduled parameters
            For Each it As ParameterInfo In ScheduledParameterInfoList
                ' Reset for each scheduled parameter, so each family is checked once per parameter
                ' no matter how many of its instances appear in the schedule.
                Dim FamiliesChecked As New List(Of String)
                'Loop through all items in the families list
                For Each f As Element In familylist
                    Dim FoundParam As Parameter = Nothing
                    'first check to make sure the family has not been checked
                    Dim FamilyName As String = GetFamilyStringFromElement(f)
                    ' Only families whose name is currently selected in
                    ' ProjectReviewFamiliesListBox are examined. The family is marked as checked
                    ' before the search, so a failure inside the Try still counts it as done.
                    If Not FamiliesChecked.Contains(FamilyName) And ProjectReviewFamiliesListBox.SelectedItems.Contains(FamilyName) Then
                        FamiliesChecked.Add(FamilyName)
                        Try
                            'Next check and see if it's an instance parameter
                            Dim instanceIt As ParameterSetIterator = f.Parameters.GetEnumerator()
                            While instanceIt.MoveNext()
                                Dim myInstanceparam As Parameter = instanceIt.Current
                                Try
                                    ' Parameter.GUID is only valid for shared parameters, so the
                                    ' IsShared test comes first. Any exception from an individual
                                    ' parameter is swallowed so one bad parameter does not stop
                                    ' the scan.
                                    If myInstanceparam.IsShared Then
                                        If myInstanceparam.GUID.ToString = it.GUID Then
                                            FoundParam = myInstanceparam
                                            Exit While
                                        End If
                                    End If
                                Catch ex As Exception
                                    Dim ErrorMessage As String = ""
                                End Try
                            End While


                            ' Falls back to the type parameters when no instance parameter
                            ' matched. GetTypeParameterSetIterator may return Nothing, for example
                            ' for elements without a type, and then the type search is skipped.
                            If FoundParam Is Nothing Then
                                Dim itt As ParameterSetIterator = GetTypeParameterSetIterator(f)
                                If Not itt Is Nothing Then
                                    While itt.MoveNext()
                                        Dim param As Parameter = itt.Current
                                        Try
                                            If param.IsShared Then
                                                If param.GUID.ToString = it.GUID Then
                                                    FoundParam = param
                                                    Exit While
                                                End If
                                            End If
                                        Catch ex As Exception
                                            Dim ErrorMessage As String = ""
                                        End Try
                                    End While
                                End If

                            End If

                            ' Neither instance nor type parameters carried the GUID, so the
                            ' parameter is recorded as missing for this family.
                            If FoundParam Is Nothing Then
                                it.TemplateName = FamilyName
                                MissingParameters.Add(it)
                            End If
                        Catch ex As Exception
                            Dim ErrorMessage As String = ""
                        End Try
                    End If

                Next

            Next

            ' Entries are in scheduled-parameter order, and within each parameter in the order
            ' families first appear in the schedule.
            Return MissingParameters
        Else

        End If

    End Function

    ''' <summary>
    ''' Resolves each schedule field, in display order, to a ParameterInfo. A field found on a
    ''' scheduled element is converted with SetParamInfoFromProjectParam. Otherwise it is matched by
    ''' GUID in the current shared parameter file, and failing that in
    ''' AllParametersFromTemplateList. Fields that resolve nowhere are named in a message box and
    ''' left out. Errors are collected per field so one bad field does not abort the rest. The
    ''' returned list is never Nothing, though it may be empty or partial.
    ''' </summary>
    Private Function GetAllScheduledSharedParametersFromSchedule(ByVal MyScheduleToSearch As ViewSchedule) As IList(Of ParameterInfo)
        Dim ScheduledParameterInfoList As IList(Of ParameterInfo) = New List(Of ParameterInfo)
        Try
            If MyScheduleToSearch IsNot Nothing Then
                'Get a list of the elements in the schedule
                'First make a filtered element collector.  feed the filtered element collector the document and the schedule view id
                Dim elementsCollector As New FilteredElementCollector(MyDoc, MyScheduleToSearch.Id)
                'Convert the elements from the elements collector to a list
                Dim familylist As ICollection(Of Element) = elementsCollector.ToElements()

                Dim errormessage As String = ""
                Dim paramnotinusemessage As String = ""


                ' GetFieldOrder gives the fields in their column order, which fixes the order of
                ' the returned list.
                Dim theseScheduleFields As IList(Of ScheduleFieldId) = MyScheduleToSearch.Definition.GetFieldOrder


                For Each ID As ScheduleFieldId In theseScheduleFields

                    Dim field As ScheduleField = MyScheduleToSearch.Definition.GetField(ID)
                    Try
                        'We will look for the param in the scheduled elements.
                        'If we get it, then it is definitely a shared parameter.  If we cannot find it in the elements, 
                        'Then we will only use it if it is found in the shared parameters file and look it up by GUID

                        'first lets get the parameter
                        Dim foundParam As Parameter = Nothing
                        ' For project and shared parameters the ParameterId refers to a parameter
                        ' element in the document. For built-in parameters GetElement returns
                        ' Nothing, so those fields skip the element search below.
                        Dim ParamIDNum As ElementId = MyScheduleToSearch.Definition.GetField(ID).GetSchedulableField.ParameterId
                        Dim InstanceOrType As String = "Instance"
                        Dim thisParamElement As Element = MyDoc.GetElement(MyScheduleToSearch.Definition.GetField(ID).GetSchedulableField.ParameterId)
                        Dim thisParamInfo As New ParameterInfo

                        If thisParamElement IsNot Nothing Then
                            ' Scans scheduled elements until one carries the parameter, matching
                            ' by parameter element id. Instance parameters are checked before type
                            ' parameters, and InstanceOrType becomes "Type" only when the match
                            ' came from the type.
                            For Each scheduledElement As Element In familylist
                                Try
                                    Dim instanceIt As ParameterSetIterator = scheduledElement.Parameters.GetEnumerator()
                                    While instanceIt.MoveNext()
                                        Dim instanceparam As Parameter = instanceIt.Current
                                        If instanceparam.Id = thisParamElement.Id Then
                                            foundParam = instanceparam
                                            Exit While
                                        End If
                                    End While

                                    If foundParam Is Nothing Then
                                        Dim itt As ParameterSetIterator = GetTypeParameterSetIterator(scheduledElement)
                                        If Not itt Is Nothing Then
                                            While itt.MoveNext()


                                                Dim param As Parameter = itt.Current
                                                If param.Id = thisParamElement.Id Then
                                                    foundParam = param
                                                    InstanceOrType = "Type"
                                                    Exit While
                                                End If
                                            End While
                                        End If

                                    End If

                                    ' The first element that has the parameter is enough, because
                                    ' only the parameter's definition is needed, not its value.
                                    If foundParam IsNot Nothing Then
                                        Exit For
                                    End If
                                Catch ex As Exception
                                    Dim ErrorText As String = ""
                                End Try

                            Next
                        End If

                        ' Not present on any scheduled element, so the definition is looked up in
                        ' the shared parameter file set in the application, only if that file
                        ' exists on disk.
                        If foundParam Is Nothing Then
                            Dim path As String = MyApp.Application.SharedParametersFilename
                            If (File.Exists(path)) Then
                                ' The implicit conversion and the GuidValue read throw for a field
                                ' without a SharedParameterElement. That exception is caught just
                                ' below, leaving thisParamInfo.GUID unset so the template fallback
                                ' is tried.
                                Dim paramasschedparam As SharedParameterElement = thisParamElement
                                Try
                                    Dim SharedParameterFile As DefinitionFile = MyApp.Application.OpenSharedParameterFile()
                                    Dim ParamNotFound As Boolean = False
                                    For Each group In SharedParameterFile.Groups
                                        For Each definition As ExternalDefinition In group.Definitions
                                            ' A GUID match copies the definition's data type,
                                            ' group, name, visibility, description and
                                            ' modifiability. Fields the file cannot supply get
                                            ' fixed defaults: Instance, empty template name, no
                                            ' electrical mapping, empty data and formula.
                                            If definition.GUID.ToString = paramasschedparam.GuidValue.ToString Then
                                                thisParamInfo.GUID = definition.GUID.ToString
                                                Dim thedatatype As ForgeTypeId = definition.GetDataType
                                                Dim datatypestring As String = GetDataTypeStringFromForgeTypeID(thedatatype)
                                                thisParamInfo.DataType = datatypestring
                                                thisParamInfo.GroupName = group.Name
                                                thisParamInfo.GroupNumber = definition.ParameterGroup.ToString
                                                thisParamInfo.GroupUnder = ""
                                                thisParamInfo.InstanceOrType = "Instance"
                                                thisParamInfo.Name = definition.Name
                                                thisParamInfo.Source = path
                                                thisParamInfo.TemplateName = ""
                                                If definition.Visible = True Then
                                                    thisParamInfo.Visible = "1"
                                                Else : thisParamInfo.Visible = "0"
                                                End If
                                                thisParamInfo.MapToElecConnector = "0"

                                                thisParamInfo.Data = ""
                                                thisParamInfo.Formula = ""
                                                thisParamInfo.SortOrder = ""
                                                thisParamInfo.Tooltip = definition.Description
                                                If definition.UserModifiable = True Then
                                                    thisParamInfo.UserModifiable = "1"
                                                Else
                                                    thisParamInfo.UserModifiable = "0"
                                                End If

                                                ' Set on a match so the outer group loop is left as
                                                ' well as the inner definition loop.
                                                ParamNotFound = True
                                                Exit For
                                            End If


                                        Next
                                        If ParamNotFound Then Exit For
                                    Next
                                Catch ex As Exception
                                    Dim ErrorText As String = ""
                                End Try
                            End If
                        End If


                        ' Last resort: the saved templates, again matched by GUID. Formula and
                        ' Data are blanked because the template values are not schedule data. An
                        ' exception here, such as from a non-shared field, is handled by the
                        ' per-field catch.
                        If foundParam Is Nothing And thisParamInfo.GUID Is Nothing Then
                            Dim paramasschedparam As SharedParameterElement = thisParamElement
                            For Each paramRef As ParameterInfo In AllParametersFromTemplateList
                                If paramRef.GUID = paramasschedparam.GuidValue.ToString Then
                                    thisParamInfo = paramRef
                                    thisParamInfo.Formula = ""
                                    thisParamInfo.Data = ""

                                    Exit For
                                End If
                            Next
                        End If
                        ' A field found on an element is added from the live parameter. A field
                        ' resolved from the file or the templates is added through thisParamInfo,
                        ' which only has a GUID when one of those lookups succeeded.
                        If foundParam IsNot Nothing Then
                            Dim thisParam As ParameterInfo = SetParamInfoFromProjectParam(foundParam, InstanceOrType)
                            ScheduledParameterInfoList.Add(thisParam)
                        End If
                        If thisParamInfo.GUID IsNot Nothing Then
                            ScheduledParameterInfoList.Add(thisParamInfo)
                        End If
                        ' Unresolved fields are gathered into one comma-separated list so the user
                        ' sees a single message rather than one per field.
                        If foundParam Is Nothing And thisParamInfo.GUID Is Nothing Then
                            If paramnotinusemessage = "" Then
                                paramnotinusemessage = thisParamElement.Name
                            Else
                                paramnotinusemessage &= ", " & thisParamElement.Name
                            End If
                        End If
                    Catch ex As Exception
                        ' Names of fields that threw are accumulated the same way,
                        ' comma-separated, and those fields are left out of the result.
                        If errormessage = "" Then
                            errormessage = field.GetName
                        Else
                            errormessage &= ", " & field.GetName
                        End If
                    End Try
                Next
                If errormessage <> "" Then
                End If
                ' A modal message box appears during the lookup, so callers such as
                ' GetMissingParametersFromSelectedFamilies pop this dialog too.
                If paramnotinusemessage <> "" Then
                    MsgBox("The following parameters could not be found in any scheduled elements or in the current shared parameter file or your saved parameter templates and will be omitted: " & paramnotinusemessage & ".", MsgBoxStyle.OkOnly, "Parameters not in use")
                End If
            End If
        Catch ex As Exception
            ' A failure outside the per-field handling is shown, and whatever was collected up to
            ' that point is still returned.
            MsgBox(ex.Message)
        End Try
        Return ScheduledParameterInfoList
    End Function

    ''' <summary>
    ''' Reads the review grid, groups its rows by family name (stored in TemplateName), and handles
    ''' each family in turn. It opens the family for editing through a placed instance, applies that
    ''' family's parameters with SetFamilyDocumentParameters, then reloads the family into MyDoc
    ''' with LoadFamilyOption and closes the family document without saving it. The grid is cleared
    ''' when the loop ends, including after a cancel.
    ''' </summary>
    Private Sub FixMissingParametersButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FixMissingParametersButton.Click
        Try
            If ProjectReviewParamenterDataGridView.Rows.Count = 0 Then
                MsgBox("No parameters are selected.", MsgBoxStyle.OkOnly, "Select Parameters")
            Else
                'Get Self Contained Parameters from grid
                Dim SelfContainedParameterList As IList(Of ParameterInfo) = New List(Of ParameterInfo)
                ' Rows with incomplete cells are dropped by GetMissingParametersFromMissingGrid,
                ' so this list can be shorter than the grid.
                SelfContainedParameterList = GetMissingParametersFromMissingGrid()
                Dim FamilyList As New List(Of String)
                ' Distinct family names in first-seen order. Each family document is opened only
                ' once, however many of its parameters are listed.
                For Each param As ParameterInfo In SelfContainedParameterList
                    If Not FamilyList.Contains(param.TemplateName) Then
                        FamilyList.Add(param.TemplateName)
                    End If
                Next
                ' The bar counts families, and it advances once per family even when that family
                ' could not be opened.
                ProgressBar1.Maximum = FamilyList.Count
                ProgressBar1.Value = 0
                ProgressBar1.Visible = True
                HasCancelled = False
                ProgressCancelButton.Visible = ProgressBar1.Visible
                For Each familyname As String In FamilyList
                    ' HasCancelled is set by ProgressCancelButton_Click. It is checked before each
                    ' family, so a cancel takes effect only between families, and it is reset so
                    ' the next run starts clean.
                    If HasCancelled Then
                        HasCancelled = False
                        MsgBox("User Cancelled.", MsgBoxStyle.OkOnly, "Cancelled")
                        Exit For
                    End If
                    Dim familyDoc As Document = Nothing
                    'Try to get the family from the schedule
                    Dim myschedule As ViewSchedule = GetScheduleFromName(ProjectReviewSchedulesListbox.SelectedItem.ToString)
                    If myschedule IsNot Nothing Then
                        Dim elementsCollector As New FilteredElementCollector(MyDoc, myschedule.Id)
                        Dim elementlist As ICollection(Of Element) = elementsCollector.ToElements()
                        For Each myelement As Element In elementlist
                            If GetFamilyStringFromElement(myelement) = familyname Then
                                ' Only a FamilyInstance exposes Symbol.Family, so other scheduled
                                ' elements of the same family name are passed over. The first
                                ' usable instance ends the search, even if EditFamily failed on
                                ' it.
                                Dim fi As FamilyInstance = TryCast(myelement, FamilyInstance)
                                If fi IsNot Nothing Then
                                    Try
                                        ' EditFamily opens a separate family document. Revit
                                        ' refuses this while a transaction is open on MyDoc, and
                                        ' the failure is reported for this family without stopping
                                        ' the loop.
                                        familyDoc = MyDoc.EditFamily(fi.Symbol.Family)
                                    Catch ex As Exception
                                        MsgBox("Error: " & ex.Message)
                                    End Try
                                    Exit For
                                End If
                            End If

                        Next
                    End If


                    If familyDoc IsNot Nothing Then
                        Dim ThisFamilyInfofromMissing As New List(Of ParameterInfo)
                        For Each param As ParameterInfo In SelfContainedParameterList
                            If param.TemplateName = familyname Then
                                ThisFamilyInfofromMissing.Add(param)
                            End If
                        Next
                        ' The family document is changed, loaded back so the project picks up the
                        ' new parameters under LoadFamilyOption's overwrite choices, then closed
                        ' with False so nothing is saved to a family file on disk.
                        SetFamilyDocumentParameters(familyDoc, ThisFamilyInfofromMissing)
                        Dim loadOpt As IFamilyLoadOptions = New LoadFamilyOption()
                        familyDoc.LoadFamily(MyDoc, loadOpt)
                        familyDoc.Close(False)
                    End If
                    ' Refresh and DoEvents keep the form painted and let the cancel button's click
                    ' be handled while this loop runs on the UI thread.
                    ProgressBar1.Value = ProgressBar1.Value + 1
                    Me.Refresh()
                    Application.DoEvents()
                Next


                ProgressBar1.Value = 0
                ProgressBar1.Visible = False
                ProgressCancelButton.Visible = ProgressBar1.Visible

                ProjectReviewParamenterDataGridView.Rows.Clear()
                FoundMissingLabel.Visible = False
                MsgBox("Done Setting Parameters", MsgBoxStyle.OkOnly, "Parameter Scheduler")
            End If
        Catch ex As Exception
            MsgBox("Error: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds ParameterInfo objects from the review grid by fixed column position. Column 5 is
    ''' not read, and Source and GroupName are both taken from column 6.
    ''' </summary>
    Private Function GetMissingParametersFromMissingGrid() As IList(Of ParameterInfo)
        'Get list of shared parameters to process from datagrid in AddRemove Tab
        Dim MakeSelfContainedList As IList(Of ParameterInfo) = New List(Of ParameterInfo)
        For Each row As DataGridViewRow In ProjectReviewParamenterDataGridView.Rows
            Dim ThisParam As New ParameterInfo
            ' Any cell whose Value is Nothing throws at ToString, and the whole row is silently
            ' left out of the list.
            Try
                ThisParam.Name = row.Cells(0).Value.ToString
                ThisParam.InstanceOrType = row.Cells(1).Value.ToString
                ThisParam.TemplateName = row.Cells(2).Value.ToString
                ThisParam.GroupUnder = row.Cells(3).Value.ToString
                ThisParam.DataType = row.Cells(4).Value.ToString
                ThisParam.Source = row.Cells(6).Value.ToString
                ThisParam.GroupName = row.Cells(6).Value.ToString
                ThisParam.GUID = row.Cells(7).Value.ToString


                ThisParam.Visible = row.Cells(8).Value.ToString
                ThisParam.ParamToReplace = row.Cells(9).Value.ToString
                ThisParam.MapToElecConnector = row.Cells(10).Value.ToString
                ThisParam.Data = row.Cells(11).Value.ToString
                ThisParam.Formula = row.Cells(12).Value.ToString
                MakeSelfContainedList.Add(ThisParam)
            Catch ex As Exception
                Dim ErrorMessage As String = ""
            End Try

        Next
        Return MakeSelfContainedList
    End Function

    ''' <summary>
    ''' Removes the highlighted rows from the review grid by rebuilding the grid's contents without
    ''' them, instead of deleting rows directly.
    ''' </summary>
    Private Sub RemoveParamFromMissingListButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveParamFromMissingListButton.Click
        'Need to make sure the rows that were highlighted are brought over
        'Get the rows that are selected
        For Each cell As DataGridViewCell In ProjectReviewParamenterDataGridView.SelectedCells
            ' Promotes every selected cell to a selected row, so SelectedRows also includes rows
            ' where the user clicked a single cell.
            ProjectReviewParamenterDataGridView.Rows(cell.RowIndex).Selected = True
        Next

        'Thhen put these parameters into a list
        Dim SelectedParameterInfoList As IList(Of ParameterInfo) = New List(Of ParameterInfo)
        For Each row As DataGridViewRow In ProjectReviewParamenterDataGridView.SelectedRows
            Dim ThisParam As New ParameterInfo
            Try
                ThisParam.Name = row.Cells(0).Value.ToString
                ThisParam.InstanceOrType = row.Cells(1).Value.ToString
                ThisParam.TemplateName = row.Cells(2).Value.ToString
                ThisParam.GroupUnder = row.Cells(3).Value.ToString
                ThisParam.DataType = row.Cells(4).Value.ToString
                ThisParam.Source = row.Cells(6).Value.ToString
                ThisParam.GroupName = row.Cells(6).Value.ToString
                ThisParam.GUID = row.Cells(7).Value.ToString

                ThisParam.Visible = row.Cells(8).Value.ToString
                ThisParam.ParamToReplace = row.Cells(9).Value.ToString
                ThisParam.MapToElecConnector = row.Cells(10).Value.ToString
                ThisParam.Data = row.Cells(11).Value.ToString
                ThisParam.Formula = row.Cells(12).Value.ToString

                SelectedParameterInfoList.Add(ThisParam)
            Catch ex As Exception
                Dim ErrorMessage As String = ""
            End Try
        Next

        Dim NewMissingParameterInfoList As IList(Of ParameterInfo) = New List(Of ParameterInfo)
        ' The full grid is re-read with the same column mapping, so its entries are built the same
        ' way as the selected ones.
        NewMissingParameterInfoList = GetMissingParametersFromMissingGrid()
        For Each param As ParameterInfo In SelectedParameterInfoList
            Try
                ' List.Remove matches by ParameterInfo equality. An entry is only dropped when
                ' that equality treats the two separately built objects as the same.
                NewMissingParameterInfoList.Remove(param)
            Catch ex As Exception
                Dim ErrorMessage As String = ""
            End Try
        Next
        ' Repopulates the review grid from what remains.
        TransferParametersToMissingGrid(NewMissingParameterInfoList)
    End Sub

    ''' <summary>
    ''' Sets the flag polled between families in FixMissingParametersButton_Click. The click can
    ''' only be handled because that loop calls Application.DoEvents.
    ''' </summary>
    Private Sub ProgressCancelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProgressCancelButton.Click
        HasCancelled = True
    End Sub

    ''' <summary>
    ''' Opens one of two video pages depending on the current user's Windows domain name. If
    ''' starting the browser fails, the message points the user to the website instead.
    ''' </summary>
    Private Sub WatchVideoButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles WatchVideoButton.Click
        Try
            If Environment.UserDomainName.ToUpper.Contains("GARNETRA") Or Environment.UserDomainName.ToUpper = "TT" Then
                System.Diagnostics.Process.Start("https://videos.example/parameter-scheduler-internal")
            Else
                System.Diagnostics.Process.Start("https://videos.example/parameter-scheduler")
            End If

        Catch ex As Exception
            MsgBox("Unable to open video.  Please go to www.parametertools.example and click on the video link.", MsgBoxStyle.OkOnly, "Web error")
        End Try
    End Sub

    ''' <summary>
    ''' Saves the template selected in ScheduleTypeListBox under a name picked in SPTemplateSave.
    ''' Any parameters already stored under that name are replaced, the old name is dropped from the
    ''' lists, and everything is written back with TransferAllParametersToText.
    ''' </summary>
    Private Sub RenameButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RenameButton.Click
        Dim newname As String
        ' Stops before anything is changed when the templates file cannot be written.
        If FileInUse(MyTemplatesFilePath) = True Then
            MsgBox("File: " & MyTemplatesFilePath & " is in use or read-only.  Check file permissions or try saving to a different file.", MsgBoxStyle.OkOnly, "Permission Denied")
            Exit Sub
        Else
            'Read Template File
            If LastReadTemplateFile <> MyTemplatesFilePath Then
                ' Template data is re-read only when a different file was last loaded. The reader
                ' is chosen by an .xlsx ending, compared case-insensitively, and any other ending
                ' is read as text.
                If MyTemplatesFilePath.EndsWith("xlsx", StringComparison.OrdinalIgnoreCase) Then
                    ReadExcelTemplateToArray()
                Else
                    ReadTextTemplateToArray()
                End If
            End If

            'Save Template as new Name
            Dim thisFrm As New SPTemplateSave(CurrentTemplateList)
            ' The dialog is modal. An empty SelectedName is treated as cancel.
            thisFrm.ShowDialog()
            newname = thisFrm.SelectedName


            If newname <> "" Then
                'Collect the parameters already saved under the new name
                Dim OldMasterParameterList As IList(Of ParameterInfo) = New List(Of ParameterInfo)
                ' Entries already stored under the target name are queued for removal, so a rename
                ' onto an existing name overwrites that template rather than merging with it.
                For Each selectedparam As ParameterInfo In AllParametersFromTemplateList
                    If selectedparam.TemplateName = newname Then
                        OldMasterParameterList.Add(selectedparam)
                    End If
                Next

                'Extract the parameters from the selected template and transfer to new parameter list
                Dim NewMasterParameterList As IList(Of ParameterInfo) = New List(Of ParameterInfo)
                If ScheduleTypeListBox.SelectedItem IsNot Nothing Then
                    ' Entries of the source template are both queued for removal and retagged with
                    ' the new name. For example, renaming a 3-entry template onto a name holding 2
                    ' removes 5 entries and adds back 3.
                    For Each selectedparam As ParameterInfo In AllParametersFromTemplateList
                        If selectedparam.TemplateName = ScheduleTypeListBox.SelectedItem.ToString Then
                            OldMasterParameterList.Add(selectedparam)
                            selectedparam.TemplateName = newname
                            NewMasterParameterList.Add(selectedparam)
                        End If
                    Next
                End If

                'Remove the current template name from the list
                For Each item As ParameterInfo In OldMasterParameterList
                    ' The removals happen before the additions, so the retagged entries are not
                    ' removed again afterwards.
                    AllParametersFromTemplateList.Remove(item)
                Next

                'Add selected paraemters with new template name to master list
                For Each item As ParameterInfo In NewMasterParameterList
                    ' Retagged again so every added entry carries the new name.
                    item.TemplateName = newname
                    AllParametersFromTemplateList.Add(item)
                Next

                'Save Template
                TransferAllParametersToText()
                'Add new template name to current list and schedule template list
                If Not CurrentTemplateList.Contains(newname) Then
                    ' CurrentTemplateList and the list box are kept in step, and the new name is
                    ' added to each only once.
                    CurrentTemplateList.Add(newname)
                    ScheduleTypeListBox.Items.Add(newname)
                End If
                'Remove the old name
                If ScheduleTypeListBox.SelectedItem IsNot Nothing AndAlso ScheduleTypeListBox.SelectedItem.ToString <> newname Then
                    ' The old name is removed unless it equals the new one, which covers saving a
                    ' template onto its own name.
                    CurrentTemplateList.Remove(ScheduleTypeListBox.SelectedItem.ToString)
                    ScheduleTypeListBox.Items.Remove(ScheduleTypeListBox.SelectedItem.ToString)
                End If

                'Select the new name in the box.
                Try
                    ' IndexOf gives -1 when the name is not in the box, which makes SetSelected
                    ' throw, and the catch then selects the first item.
                    ScheduleTypeListBox.SetSelected(ScheduleTypeListBox.Items.IndexOf(newname), True)
                Catch ex As Exception
                    ScheduleTypeListBox.SetSelected(0, True)
                End Try
            Else
                MsgBox("Cancelled.", MsgBoxStyle.OkOnly, "No Template Name Selected")

            End If



        End If

    End Sub

    ''' <summary>
    ''' Shows or hides the detail columns (3 to 7 and 13) of the selected-parameters grid to match
    ''' the checkbox.
    ''' </summary>
    Private Sub SelectedParamsShowDetailsCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectedParamsShowDetailsCheckBox.CheckedChanged
        SelectedParamsDataGrid.Columns(3).Visible = SelectedParamsShowDetailsCheckBox.Checked
        SelectedParamsDataGrid.Columns(4).Visible = SelectedParamsShowDetailsCheckBox.Checked
        SelectedParamsDataGrid.Columns(5).Visible = SelectedParamsShowDetailsCheckBox.Checked
        SelectedParamsDataGrid.Columns(6).Visible = SelectedParamsShowDetailsCheckBox.Checked
        SelectedParamsDataGrid.Columns(7).Visible = SelectedParamsShowDetailsCheckBox.Checked
        SelectedParamsDataGrid.Columns(13).Visible = SelectedParamsShowDetailsCheckBox.Checked
    End Sub

    ''' <summary>
    ''' Shows or hides detail columns 1 to 4 of the shared-parameter list grid to match the
    ''' checkbox.
    ''' </summary>
    Private Sub ShowDetailsSPListCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowDetailsSPListCheckBox.CheckedChanged
        SPListDataGrid.Columns(1).Visible = ShowDetailsSPListCheckBox.Checked
        SPListDataGrid.Columns(2).Visible = ShowDetailsSPListCheckBox.Checked
        SPListDataGrid.Columns(3).Visible = ShowDetailsSPListCheckBox.Checked
        SPListDataGrid.Columns(4).Visible = ShowDetailsSPListCheckBox.Checked
    End Sub

    Private Sub SelectedParamsDataGrid_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles SelectedParamsDataGrid.CellContentClick

    End Sub

    ''' <summary>
    ''' Keeps the grid's current cell selection in the form-level field selected once the mouse
    ''' button is released.
    ''' </summary>
    Private Sub SelectedParamsDataGrid_CellMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles SelectedParamsDataGrid.CellMouseUp
        selected = SelectedParamsDataGrid.SelectedCells
    End Sub


End Class
