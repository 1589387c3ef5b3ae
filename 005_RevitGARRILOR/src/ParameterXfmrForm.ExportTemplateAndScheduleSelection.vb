Imports Autodesk.Revit.DB
Imports Forms = System.Windows.Forms

Partial Public Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form

    '================================================= ADDITIONAL TOOLS TAB


    Private Sub AdditionalToolsCancelButton_Click(sender As Object, e As EventArgs) Handles AdditionalToolsCancelButton.Click

        '---set check variable
        HasCancelled = True

    End Sub

    '---cancel button

    '================================================ SCHEDULE IMPORT TAB

    '---browse for template button--------------------------
    Private Sub TemplateBrowseButton_Click(sender As Object, e As EventArgs) Handles TemplateBrowseButton.Click

        '---Dim variables
        Dim openFD As New Forms.OpenFileDialog
        Dim result As Forms.DialogResult

        '---Find a default folder for the templates
        Dim docsPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        ' Builds "<My Documents>\BradeRia Files\" as the default place to look for a spreadsheet.
        Dim updatedFilename = docsPath & "\BradeRia Files\"
        ' Makes sure the default folder exists so the dialog opens in a real directory. An
        ' existing folder is left as it is.
        My.Computer.FileSystem.CreateDirectory(updatedFilename)
        Dim defaultTemplateFolder As String = updatedFilename

        ' In VB, a Nothing string compares equal to "", so an unset path also falls through to the
        ' defaults.
        If LastUsedExportFilePath <> "" Then
            openFD.FileName = ExtractFilename(LastUsedExportFilePath)
            openFD.InitialDirectory = ExtractFolderFromPath(LastUsedExportFilePath)
        Else
            openFD.FileName = "ParameterTransformerExport.xlsx"
            openFD.InitialDirectory = defaultTemplateFolder
        End If

        '---filter import options
        openFD.Filter = "Excel files|*.xls;*.xlsx;*.xlsm;*.csv|All files (*.*)|*.*"

        '---open file dialog
        result = openFD.ShowDialog

        '---if user clicks OK
        If result = Forms.DialogResult.OK Then

            '---get the full path
            TemplatePathTextBox.Text = openFD.FileName

            '---once a file is selected, populate the parameter list to be imported
            SetParamListByTemplate()

        End If

    End Sub

    Private Sub RadioButtonExistingFile_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonExistingFile.CheckedChanged

        '---when importing by a file, check that data to see it parameters exist
        If RadioButtonExistingFile.Checked = True Then
            ' Unchecking fires this same event. Only the change to checked refreshes the list.
            RunRadioRefresh()
        End If

    End Sub

    Private Sub IncludeLinkedFilesCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles IncludeLinkedFilesCheckBox.CheckedChanged

        '---show or hide linked file options
        CheckedListBoxLinks.Visible = IncludeLinkedFilesCheckBox.Checked
        CheckBoxExcludeCurrentModel.Visible = IncludeLinkedFilesCheckBox.Checked

        '---run the schedule/title list update
        If CheckedListBoxLinks.CheckedItems.Count > 0 Then
            ' Skipped while no link is ticked, so toggling the box on its own does not rebuild the
            ' list.
            RefreshItemList()
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the export list from the single selected schedule. With several or no schedules
    ''' selected, nothing is collected and the list is left empty.
    ''' </summary>
    Private Sub ListBoxSchedules_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBoxSchedules.SelectedIndexChanged

        ' Holds unique parameter names in the schedule's field order.
        Dim paramListHolder As IList(Of String) = New List(Of String)

        '---since the parameter list gets populated direct from the template, we need the template options to be single-selection
        '---we can grab the param list from schedules too, but we have to handle combined headers

        '---check the model schedules provided in schedule listbox
        Dim theScheduleToExport As ViewSchedule = Nothing

        '---make sure only one schedule is selected.
        If ListBoxSchedules.SelectedItems.Count > 1 Then

            '---import is disabled, so just show a message
            MultiSchedLabel.Visible = True

        Else

            '---map the schedule name to the actual schedule
            MultiSchedLabel.Visible = False

            '---loop through the selected items
            For Each mySchedule As String In ListBoxSchedules.SelectedItems

                '---filter out the views so just schedules are available
                Dim viewCollector As New FilteredElementCollector(MyDoc)
                Dim scheduleFilter As New ElementClassFilter(GetType(ViewSchedule))
                Dim allScheduleFilter = viewCollector.WherePasses(scheduleFilter).ToElements

                '---loop through the schedules to find a matching the one selected
                For Each sched In allScheduleFilter
                    Dim schedule As ViewSchedule = TryCast(sched, ViewSchedule)

                    '---if found, assign the instance to the main view schedule for the process to loop through
                    If mySchedule = schedule.Name Then
                        ' The first schedule whose name matches wins. Later schedules with the
                        ' same name are ignored.
                        theScheduleToExport = schedule
                        Exit For
                    End If

                Next

                '---once the schedule has been found, compile the field names
                If theScheduleToExport IsNot Nothing Then

                    '---create a string list of schedule fields that are parameters, because calculated parameters won't be imported
                    Dim failedList As String = ""
                    ' The export list follows this order, so it matches the field order of the
                    ' schedule definition.
                    Dim scheduleFieldsList = theScheduleToExport.Definition.GetFieldOrder
                    For Each fieldId As ScheduleFieldId In scheduleFieldsList

                        '---find the properties of the field
                        Dim scheduleField As ScheduleField = theScheduleToExport.Definition.GetField(fieldId)
                        Dim paramName As String

                        '---because if the field is a calculated value, GetSchedulableField fails, need to error handle
                        Try
                            Dim schedFieldName As ScheduleField = theScheduleToExport.Definition.GetField(fieldId)
                            ' A field with no schedulable field goes to the warning list instead
                            ' of the parameter list. The Catch below does the same for fields that
                            ' throw.
                            If schedFieldName.HasSchedulableField Then
                                paramName = schedFieldName.GetSchedulableField.GetName(MyDoc)
                                ' A parameter used by more than one field is listed only once.
                                If paramListHolder.Contains(paramName) = False Then
                                    paramListHolder.Add(paramName)
                                End If
                            Else
                                ' Builds a comma-separated list, e.g. fields "Area" then "Cost"
                                ' give "Area, Cost".
                                If failedList = "" Then
                                    failedList = scheduleField.GetName
                                Else
                                    failedList = failedList & ", " & scheduleField.GetName
                                End If
                            End If
                        Catch ex As Exception
                            If failedList = "" Then
                                failedList = scheduleField.GetName
                            Else
                                failedList = failedList & ", " & scheduleField.GetName
                            End If
                        End Try


                    Next

                    '---if any fields failed to load, warn the user that these params cn't be imported
                    If failedList <> "" Then
                        ' Shown once, after every field is checked. The fields that did resolve
                        ' are still listed for export.
                        MsgBox("The following fields are not exportable as parameters: " & failedList & vbCrLf &
                               "These may be calculated schedule fields that are not element parameters.",
                               MsgBoxStyle.OkOnly, "Invalid Fields")
                    End If

                End If

            Next

        End If

        '---add the parameter names from the matching schedules to the import list
        If paramListHolder IsNot Nothing Then

            '---clear the listbox before populating it with the missing params
            ListBoxParamsToExport.Items.Clear()

            '---add each parameter name to the parameter list
            For Each param As String In paramListHolder
                ListBoxParamsToExport.Items.Add(param)
            Next

        Else

            '---no params found. Possible user error with incorrect schedules selected.
            MsgBox("No Parameter Names found.")

        End If

    End Sub

End Class
