' Drives a Revit form's parameter-source controls and its project-review tab. Three radio buttons
' choose where the current parameter list comes from: the selected schedules, the whole document,
' or the selected elements grouped by family string. Each choice refills the list by calling a
' GetCurrentParameterListFrom... method and then FillListFromCurrentParameterList.
' DoneInitializing is cleared while list boxes are filled in code, so their selection events don't
' rebuild per item; it is set again before a single rebuild. GetFamilyStringFromElement supplies
' the grouping key for the family list boxes and for narrowing the Revit selection. On the review
' tab, choosing a schedule lists its fields and families, then shows the parameters returned by
' GetMissingParametersFromSelectedFamilies in the grid.
Imports System.IO
Imports System.Reflection
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.UI
Partial Public Class PSched2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows the schedule controls and hides the selected-family controls. When no schedule is
    ''' selected, selecting item 0 raises ListBoxSchedules_SelectedIndexChanged, which does the
    ''' rebuild. Otherwise the rebuild is called directly, so each path rebuilds once.
    ''' </summary>
    Private Sub ScheduledParamsRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles ScheduledParamsRadioButton.CheckedChanged
        ' Ignores events that fire while the form is still setting up its controls.
        If Not DoneInitializing Then Return
        If ScheduledParamsRadioButton.Checked Then
            ListBoxSchedules.Enabled = True
            ' The button's state is copied from the list box, so the pair is always enabled or
            ' disabled together.
            SetScheduledElementsButton.Enabled = ListBoxSchedules.Enabled
            ListBoxSchedules.Visible = True
            SetScheduledElementsButton.Visible = True
            SetSelectedFamiliesButton.Visible = False
            SelectedFamiliesListBox.Visible = False
            ' Both checkboxes copy the family list box's visibility, so they appear only in
            ' selected-element mode.
            ExtractFormulasCheckBox.Visible = SelectedFamiliesListBox.Visible
            ExtractValuesCheckBox.Visible = SelectedFamiliesListBox.Visible

            If ListBoxSchedules.Items.Count > 0 Then
                If ListBoxSchedules.SelectedIndex < 0 Then
                    ListBoxSchedules.SetSelected(0, True)
                Else
                    GetCurrentParameterListFromSelectedSchedules()
                    FillListFromCurrentParameterList()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Document-wide mode keeps the schedule list visible but disabled, so it shows context but
    ''' cannot drive the parameter list.
    ''' </summary>
    Private Sub ProjectParamsRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles ProjectParamsRadioButton.CheckedChanged
        If Not DoneInitializing Then Return
        If ProjectParamsRadioButton.Checked Then
            ListBoxSchedules.Enabled = False
            SetScheduledElementsButton.Enabled = ListBoxSchedules.Enabled
            ListBoxSchedules.Visible = True
            SetScheduledElementsButton.Visible = True
            SetSelectedFamiliesButton.Visible = False
            SelectedFamiliesListBox.Visible = False
            ExtractFormulasCheckBox.Visible = SelectedFamiliesListBox.Visible
            ExtractValuesCheckBox.Visible = SelectedFamiliesListBox.Visible

            GetCurrentParameterListFromCurrentDoc()
            FillListFromCurrentParameterList()
        End If
    End Sub
    ''' <summary>
    ''' Not guarded by DoneInitializing, so it also runs when item 0 is selected in code from the
    ''' schedules mode handler.
    ''' </summary>
    Private Sub ListBoxSchedules_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBoxSchedules.SelectedIndexChanged
        GetCurrentParameterListFromSelectedSchedules()
        FillListFromCurrentParameterList()
    End Sub
    ''' <summary>
    ''' Selected-element mode lists the distinct family strings of the current Revit selection and
    ''' starts with all of them selected.
    ''' </summary>
    Private Sub SelectedElemsRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles SelectedElemsRadioButton.CheckedChanged
        If Not DoneInitializing Then Return
        If SelectedElemsRadioButton.Checked Then
            ListBoxSchedules.Enabled = False
            SetScheduledElementsButton.Enabled = ListBoxSchedules.Enabled
            ListBoxSchedules.Visible = False
            SetScheduledElementsButton.Visible = False
            SetSelectedFamiliesButton.Visible = True
            SelectedFamiliesListBox.Visible = True
            ExtractFormulasCheckBox.Visible = SelectedFamiliesListBox.Visible
            ExtractValuesCheckBox.Visible = SelectedFamiliesListBox.Visible

            ' Cleared so that each SetSelected call below does not make
            ' SelectedFamiliesListBox_SelectedIndexChanged rebuild the parameter list. The single
            ' rebuild happens after the flag is restored.
            DoneInitializing = False
            FillSelectedFamiliesListboxFromSelection()
            For q As Integer = 0 To SelectedFamiliesListBox.Items.Count - 1
                SelectedFamiliesListBox.SetSelected(q, True)
            Next q
            DoneInitializing = True

            GetCurrentParameterListFromSelectedElements()
            FillListFromCurrentParameterList()
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the family list from the current Revit selection, adding each family string only
    ''' once. Element ids are resolved to elements through MyDoc before grouping.
    ''' </summary>
    Private Sub FillSelectedFamiliesListboxFromSelection()
        SelectedFamiliesListBox.Items.Clear()

        Dim SelectedElementIds As ICollection(Of ElementId) = MyUIDoc.Selection.GetElementIds
        Dim SelectedElements As ElementSet = New ElementSet
        For Each elemId As ElementId In SelectedElementIds
            SelectedElements.Insert(MyDoc.GetElement(elemId))
        Next
        ' An empty selection leaves the list cleared.
        If SelectedElements.Size = 0 Then Return
        For Each elem As Element In SelectedElements
            ' Each element has its own Try, so a failure on one element skips only that element.
            Try
                Dim familyname As String = GetFamilyStringFromElement(elem)
                If Not SelectedFamiliesListBox.Items.Contains(familyname) Then
                    SelectedFamiliesListBox.Items.Add(familyname)
                End If
            Catch ex As Exception
                Dim st As String = ""
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Replaces the Revit selection with the elements shown in every schedule currently selected in
    ''' ListBoxSchedules.
    ''' </summary>
    Private Sub SetScheduledElementsButton_Click(sender As Object, e As EventArgs) Handles SetScheduledElementsButton.Click
        Dim AllScheduledElems As ICollection(Of ElementId) = New List(Of ElementId)
        ' The selection change runs inside a transaction. The transaction is rolled back when no
        ' schedule is selected.
        Dim myTrans As New Transaction(MyDoc, "Set Selection")
        myTrans.Start()
        If ListBoxSchedules.SelectedIndex <> -1 Then
            ' Names are matched case-insensitively, and the first match wins. Names containing
            ' "<revision" and templates are skipped.
            For Each s As String In ListBoxSchedules.SelectedItems
                Dim NamedSchedule As View = Nothing
                ' The collector is rebuilt for each selected name, because a
                ' FilteredElementCollector cannot be reused once it has been run.
                Dim collector As FilteredElementCollector = New FilteredElementCollector(MyDoc)
                Dim filter As ElementFilter = New ElementClassFilter(GetType(ViewSchedule))
                Dim viewList As ICollection(Of Element) = collector.WherePasses(filter).ToElements
                For Each v As Element In viewList
                    Dim v2 As ViewSchedule = TryCast(v, ViewSchedule)
                    If v2.Name.ToLower.Contains("<revision") Or v2.IsTemplate Then Continue For
                    If s.ToLower = v2.Name.ToLower Then
                        NamedSchedule = v2
                        Exit For
                    End If
                Next
                If NamedSchedule IsNot Nothing Then
                    ' A collector scoped to the schedule's view id returns the elements visible in
                    ' that schedule.
                    Dim collector2 As New FilteredElementCollector(MyDoc, NamedSchedule.Id)
                    Dim MyScheduledElems As ICollection(Of Element) = collector2.ToElements
                    For Each elem As Element In MyScheduledElems
                        Dim RemovedTypes As Boolean = False
                        Try
                            ' An element of category -2001352 is left out. An element whose
                            ' Category is Nothing throws here; the catch swallows it and the
                            ' element is still added.
                            If elem.Category.Id.IntegerValue = -2001352 Then RemovedTypes = True
                        Catch ex As Exception
                            Dim st As String = ""
                        End Try
                        If Not RemovedTypes Then
                            AllScheduledElems.Add(elem.Id)
                        End If
                    Next
                Else
                    ' A name with no match only shows this message. The loop goes on, so the other
                    ' schedules are still collected.
                    MsgBox("Unable to load schedule.", Title:="Schedule not found.")
                End If
            Next
            ' The ids from all matched schedules are applied as one selection after the loop.
            MyUIDoc.Selection.SetElementIds(AllScheduledElems)
        Else
            MsgBox("Select a schedule", Title:="Select Schedule")
            myTrans.RollBack()
            Return
        End If
        myTrans.Commit()
        MsgBox("Done setting selection.", Title:="Selected All Elements on Schedule")
    End Sub
    ''' <summary>
    ''' Returns the string used to group elements, falling back step by step. Elements in the two
    ''' listed categories that cast to ElectricalSystem give their PanelName; if the cast fails, the
    ''' result is empty. A FamilyInstance gives its symbol's family name. Any other element starts
    ''' from its .NET type name, for example "Wall". A FamilySymbol or an IndependentTag is then
    ''' replaced by a family name. A view template's type name gains "Template", so a template
    ''' ViewPlan becomes "ViewPlanTemplate".
    ''' </summary>
    Private Function GetFamilyStringFromElement(ElementToProcess As Element) As String
        Dim familyString As String = ""
        Try
            ' An element whose Category is Nothing throws here. Control goes to the outer catch,
            ' which returns the type name.
            If ElementToProcess.Category.Id.IntegerValue = -2008037 Or
                ElementToProcess.Category.Id.IntegerValue = -2008152 Then
                Dim ElecSysTemp As ElectricalSystem = TryCast(ElementToProcess, ElectricalSystem)

                If ElecSysTemp IsNot Nothing Then
                    familyString = ElecSysTemp.PanelName
                End If
            Else
                Dim FamInstTemp As FamilyInstance = TryCast(ElementToProcess, FamilyInstance)
                If FamInstTemp IsNot Nothing Then
                    familyString = FamInstTemp.Symbol.Family.Name
                Else
                    Try
                        familyString = ElementToProcess.GetType.Name
                        ' Compared against the lowercased .NET type name, so the test does not
                        ' depend on letter case.
                        If familyString.ToLower = "familysymbol" Then
                            Try
                                Dim FamSymTemp As FamilySymbol = TryCast(ElementToProcess, FamilySymbol)
                                familyString = FamSymTemp.Family.Name
                            Catch ex As Exception
                                Dim st As String = ""
                            End Try
                        ElseIf familyString.ToLower = "independenttag" Then
                            ' If the tag's type does not cast to FamilySymbol, the next line
                            ' throws. The inner catch then uses the element's Name instead.
                            Dim FamSymTemp As FamilySymbol = TryCast(MyDoc.GetElement(ElementToProcess.GetTypeId), FamilySymbol)
                            familyString = FamSymTemp.Family.Name
                        End If
                        ' Any type name containing "view" is checked, but only elements that
                        ' actually cast to View can get the "Template" suffix.
                        If familyString.ToLower.Contains("view") Then
                            Dim viewTemp As View = TryCast(ElementToProcess, View)
                            If viewTemp IsNot Nothing Then
                                Try
                                    If viewTemp.IsTemplate Then familyString = familyString & "Template"
                                Catch ex As Exception
                                    Dim st As String = ""
                                End Try
                            End If
                        End If
                    Catch ex As Exception
                        ' If anything inside the type-name branch fails, the element's Name is
                        ' used instead.
                        familyString = ElementToProcess.Name
                    End Try
                End If
            End If
        Catch ex As Exception
            ' Last fallback: the type name, or the element Name if that fails too.
            Try
                familyString = ElementToProcess.GetType.Name
            Catch ex2 As Exception
                familyString = ElementToProcess.Name
            End Try
        End Try
        Return familyString
    End Function
    ''' <summary>
    ''' Guarded so that selecting items in code does not trigger a rebuild for each item.
    ''' </summary>
    Private Sub SelectedFamiliesListBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SelectedFamiliesListBox.SelectedIndexChanged
        If Not DoneInitializing Then Return
        GetCurrentParameterListFromSelectedElements()
        FillListFromCurrentParameterList()
    End Sub

    ''' <summary>
    ''' Narrows the Revit selection to elements whose family string is among the selected list
    ''' items. It then refills the family list from the narrowed selection and selects every item.
    ''' </summary>
    Private Sub SetSelectedFamiliesButton_Click(sender As Object, e As EventArgs) Handles SetSelectedFamiliesButton.Click
        Dim FilteredElems As ICollection(Of ElementId) = New List(Of ElementId)
        Dim myTrans As New Transaction(MyDoc, "Set Selection")
        myTrans.Start()
        Dim SelectedElementIds As ICollection(Of ElementId) = MyUIDoc.Selection.GetElementIds
        Dim SelectedElements As ElementSet = New ElementSet
        For Each elemId As ElementId In SelectedElementIds
            SelectedElements.Insert(MyDoc.GetElement(elemId))
        Next
        For Each elem As Element In SelectedElements
            Try
                Dim FamilyName As String = GetFamilyStringFromElement(elem)
                ' Matches on the family string, so all elements of a chosen family are kept.
                If SelectedFamiliesListBox.SelectedItems.Contains(FamilyName) Then
                    FilteredElems.Add(elem.Id)
                End If
            Catch ex As Exception
                Dim st As String = ""
            End Try
        Next
        MyUIDoc.Selection.SetElementIds(FilteredElems)
        myTrans.Commit()

        ' Same pattern as selected-element mode: suppress per-item events, select everything,
        ' restore the flag, then rebuild once.
        DoneInitializing = False
        FillSelectedFamiliesListboxFromSelection()
        For q As Integer = 0 To SelectedFamiliesListBox.Items.Count - 1
            SelectedFamiliesListBox.SetSelected(q, True)
        Next q
        DoneInitializing = True

        GetCurrentParameterListFromSelectedElements()
        FillListFromCurrentParameterList()
        MsgBox("Done setting selection.", Title:="Filtered Family Selection")
    End Sub
    ''' <summary>
    ''' Not guarded by DoneInitializing. Toggling re-reads the parameters of the selected elements,
    ''' so the formula and value options take effect at once.
    ''' </summary>
    Private Sub ExtractFormulasCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles ExtractFormulasCheckBox.CheckedChanged
        GetCurrentParameterListFromSelectedElements()
        FillListFromCurrentParameterList()
    End Sub

    ''' <summary>
    ''' Same re-read as the formulas checkbox.
    ''' </summary>
    Private Sub ExtractValuesCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles ExtractValuesCheckBox.CheckedChanged
        GetCurrentParameterListFromSelectedElements()
        FillListFromCurrentParameterList()
    End Sub

    ''' <summary>
    ''' Index 1 is the project-review tab. Its schedule list is rebuilt each time the tab is
    ''' selected, so it reflects schedules added since the last visit.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
        If TabControl1.SelectedIndex = 1 Then
            'Fill schedule listbox
            Dim numSchedules As Integer = 0
            Dim AllScheduleNames() As String
            Dim collector As FilteredElementCollector = New FilteredElementCollector(MyDoc)
            Dim filter As ElementFilter = New ElementClassFilter(GetType(ViewSchedule))
            Dim viewList As ICollection(Of Element) = collector.WherePasses(filter).ToElements
            For Each v As Element In viewList
                Dim v2 As ViewSchedule = TryCast(v, ViewSchedule)

                If v2.Name.ToLower.Contains("<revision") Or v2.IsTemplate Then Continue For
                ' The array grows by one for each kept schedule. It stays Nothing when none is
                ' kept, and the check below relies on that.
                ReDim Preserve AllScheduleNames(numSchedules)
                AllScheduleNames(numSchedules) = v2.Name
                numSchedules = numSchedules + 1
            Next
            ProjectReviewSchedulesListbox.Items.Clear()
            If AllScheduleNames IsNot Nothing Then
                ProjectReviewSchedulesListbox.Items.AddRange(AllScheduleNames)
                If ProjectReviewSchedulesListbox.Items.Count > 0 Then

                    ' Prefers the active view when it is a schedule in the list. Selecting an item
                    ' raises ProjectReviewSchedulesListbox_SelectedIndexChanged, which fills the
                    ' field, family and grid views.
                    Dim MyActiveSchedule As ViewSchedule = TryCast(MyDoc.GetElement(MyDoc.ActiveView.Id), ViewSchedule)
                    If MyActiveSchedule IsNot Nothing Then

                        If ProjectReviewSchedulesListbox.Items.IndexOf(MyActiveSchedule.Name) >= 0 Then
                            ProjectReviewSchedulesListbox.SetSelected(ProjectReviewSchedulesListbox.Items.IndexOf(MyActiveSchedule.Name), True)
                        Else
                            ' After the Clear above nothing is selected, so in practice the first
                            ' schedule is selected.
                            If ProjectReviewSchedulesListbox.SelectedIndex < 0 Then
                                ProjectReviewSchedulesListbox.SetSelected(0, True)
                            End If
                        End If
                    Else
                        If ProjectReviewSchedulesListbox.SelectedIndex < 0 Then
                            ProjectReviewSchedulesListbox.SetSelected(0, True)
                        End If
                    End If
                End If
            Else
                ' When no schedule is found, a family document gets a different message than a
                ' project.
                If MyDoc.IsFamilyDocument Then
                    MsgBox("This tab is for reviewing and fixing missing shared parameters of scheduled elements in a project.  Open a project to use this tab.", Title:="Not a Project File")
                Else
                    MsgBox("No Schedules found in project", Title:="No Schedules Found")
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Lists the field names of the schedule in display order. The names come from
    ''' GetSchedulableField.GetName against MyDoc.
    ''' </summary>
    Private Sub FillCurrentParameterNamesFromProjectReviewSchedule(MyScheduleToSearch As ViewSchedule)
        ProjectReviewScheduledParametersListBox.Items.Clear()
        Try
            If MyScheduleToSearch IsNot Nothing Then
                Dim MissingParams As String = ""
                Dim s_availableFields As String = ""
                Dim fieldIds As IList(Of ScheduleFieldId) = MyScheduleToSearch.Definition.GetFieldOrder()
                For Each ID As ScheduleFieldId In fieldIds
                    Dim sf As ScheduleField = MyScheduleToSearch.Definition.GetField(ID)
                    Try
                        ' A field whose schedulable name cannot be resolved throws here. Its
                        ' display name goes into MissingParams, and it is left out of the list
                        ' box.
                        Dim paramName As String = MyScheduleToSearch.Definition.GetField(ID).GetSchedulableField.GetName(MyDoc)
                        ProjectReviewScheduledParametersListBox.Items.Add(paramName)
                    Catch ex As Exception
                        If MissingParams = "" Then
                            MissingParams = sf.GetName()
                        Else
                            MissingParams = MissingParams & ", " & sf.GetName()
                        End If
                    End Try
                Next
            End If
        Catch ex As Exception
            ' Any other failure, such as reading the definition, is shown to the user and leaves
            ' the list empty.
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the first schedule whose name matches exactly, including case, or Nothing. Unlike
    ''' the list fill, it does not skip templates or "&lt;revision" names.
    ''' </summary>
    Private Function GetScheduleFromName(ScheduleName As String) As ViewSchedule
        Dim NamedSchedule As ViewSchedule = Nothing
        Dim collector As FilteredElementCollector = New FilteredElementCollector(MyDoc)
        Dim filter As ElementFilter = New ElementClassFilter(GetType(ViewSchedule))
        Dim viewList As ICollection(Of Element) = collector.WherePasses(filter).ToElements
        For Each v As Element In viewList
            Dim v2 As ViewSchedule = TryCast(v, ViewSchedule)
            If ScheduleName = v2.Name Then
                NamedSchedule = v2
                Exit For
            End If
        Next
        Return NamedSchedule
    End Function

    Private Sub ProjectReviewSchedulesListbox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ProjectReviewSchedulesListbox.SelectedIndexChanged
        ' The selection is Nothing when the list has just been cleared, so there is no schedule to
        ' look up.
        If ProjectReviewSchedulesListbox.SelectedItem Is Nothing Then Return
        Dim NamedSchedule As ViewSchedule = GetScheduleFromName(ProjectReviewSchedulesListbox.SelectedItem.ToString)
        FillCurrentParameterNamesFromProjectReviewSchedule(NamedSchedule)
        FillCurrentFamilyNamesFromProjectReviewSchedule(NamedSchedule)
    End Sub
    ''' <summary>
    ''' Lists the distinct family strings of the elements shown in the schedule and selects all of
    ''' them. It then computes the missing parameters for those families and loads them into the
    ''' grid.
    ''' </summary>
    Private Sub FillCurrentFamilyNamesFromProjectReviewSchedule(MyScheduleToSearch As ViewSchedule)
        ProjectReviewFamiliesListBox.Items.Clear()
        If MyScheduleToSearch IsNot Nothing Then
            Dim collector As New FilteredElementCollector(MyDoc, MyScheduleToSearch.Id)
            Dim MyScheduledElems As ICollection(Of Element) = collector.ToElements
            For Each elem As Element In MyScheduledElems
                Dim FamilyName As String = GetFamilyStringFromElement(elem)
                If Not ProjectReviewFamiliesListBox.Items.Contains(FamilyName) Then
                    ProjectReviewFamiliesListBox.Items.Add(FamilyName)
                End If
            Next
            ' Suppresses ProjectReviewFamiliesListBox_SelectedIndexChanged during the select-all,
            ' so the missing parameters are computed only once below.
            DoneInitializing = False
            For q As Integer = 0 To ProjectReviewFamiliesListBox.Items.Count - 1
                ProjectReviewFamiliesListBox.SetSelected(q, True)
            Next q
            DoneInitializing = True
            Dim MissingParameters As IList(Of ParameterInfo) = New List(Of ParameterInfo)
            MissingParameters = GetMissingParametersFromSelectedFamilies(MyScheduleToSearch)
            TransferParametersToMissingGrid(MissingParameters)
        End If
    End Sub

    ''' <summary>
    ''' Recomputes the missing parameters for whichever families the user has now selected. It
    ''' relies on a schedule being selected in ProjectReviewSchedulesListbox.
    ''' </summary>
    Private Sub ProjectReviewFamiliesListBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ProjectReviewFamiliesListBox.SelectedIndexChanged
        If Not DoneInitializing Then Return
        Dim NamedSchedule As ViewSchedule = GetScheduleFromName(ProjectReviewSchedulesListbox.SelectedItem.ToString)
        Dim MissingParameters As IList(Of ParameterInfo) = New List(Of ParameterInfo)
        MissingParameters = GetMissingParametersFromSelectedFamilies(NamedSchedule)
        TransferParametersToMissingGrid(MissingParameters)
    End Sub
    ''' <summary>
    ''' Clears the grid and resets the replacement combo column. The column always starts with a
    ''' blank entry and "*Delete This Parameter*"; in a family document the name of each family
    ''' parameter follows.
    ''' </summary>
    Private Sub TransferParametersToMissingGrid(MissingParametersToTransfer As IList(Of ParameterInfo))
        ProjectReviewParamenterDataGridView.Rows.Clear()
        Try
            'store parameter info for parameter replacement later
            Dim combos As DataGridViewComboBoxColumn = TryCast(ProjectReviewParamenterDataGridView.Columns("MissingGrid_ParamToReplace"), DataGridViewComboBoxColumn)
            If MyDoc.IsFamilyDocument Then
                Dim myFamParamsIter As FamilyParameterSetIterator = MyDoc.FamilyManager.Parameters.GetEnumerator
                If combos IsNot Nothing Then

                    combos.Items.Clear()
                    combos.Items.Add("")
                    combos.Items.Add("*Delete This Parameter*")
                    ' Parameter names that cannot be read are skipped, and the rest are still
                    ' added.
                    Do While myFamParamsIter.MoveNext
                        Dim p As FamilyParameter = CType(myFamParamsIter.Current, FamilyParameter)
                        Try
                            combos.Items.Add(p.Definition.Name)
                        Catch ex As Exception
                            Dim st As String = ""
                        End Try
                    Loop
                End If
            Else
                'family files don't have a .Parameters.  Only "FamilyParameters", so check
                ' if in Family and if not, then only use 1 empty string for the combo box.
                If combos IsNot Nothing Then

                    combos.Items.Clear()
                    combos.Items.Add("")
                    combos.Items.Add("*Delete This Parameter*")
                End If
            End If

            ' A Nothing list leaves the grid empty and the found/none labels unchanged.
            If MissingParametersToTransfer Is Nothing Then
                Return
            End If
            ' Exactly one of the two labels is shown, depending on whether anything is missing.
            If MissingParametersToTransfer.Count > 0 Then
                NoMissingLabel.Visible = False
                FoundMissingLabel.Visible = True
            Else
                NoMissingLabel.Visible = True
                FoundMissingLabel.Visible = False
            End If

            For Each par As ParameterInfo In MissingParametersToTransfer
                ' A Nothing value becomes "". A value not in the list is added, because a
                ' DataGridViewComboBoxCell value must be one of its column's items or the grid
                ' raises DataError.
                If par.ParamToReplace Is Nothing Then par.ParamToReplace = ""
                If Not combos.Items.Contains(par.ParamToReplace) Then
                    combos.Items.Add(par.ParamToReplace)
                End If

                ' The argument order must match the grid's column order, since Rows.Add fills
                ' cells by position.
                ProjectReviewParamenterDataGridView.Rows.Add(par.Name,
                                                             par.InstanceOrType,
                                                             par.TemplateName,
                                                             par.GroupUnder.ToUpper,
                                                             par.DataType,
                                                             par.Source,
                                                             par.GroupName,
                                                             par.GUID,
                                                             par.Visible,
                                                             par.ParamToReplace, 'combobox:
                                                             par.MapToElecConnector,
                                                             par.Data,
                                                             par.Formula)
            Next
            ' Sorts on the third column, which receives TemplateName in the Rows.Add call above.
            ProjectReviewParamenterDataGridView.Sort(ProjectReviewParamenterDataGridView.Columns(2), System.ComponentModel.ListSortDirection.Ascending)

            'select all parameters
            For Each r As DataGridViewRow In ProjectReviewParamenterDataGridView.Rows
                ' All rows start selected, so later actions on the selection cover every missing
                ' parameter unless the user deselects some.
                r.Selected = True
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
End Class
