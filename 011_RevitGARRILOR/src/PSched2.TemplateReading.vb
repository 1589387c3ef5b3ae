' Loads parameter-schedule templates into the form, either from a tab-delimited text file or from
' an Excel workbook. Both readers fill AllParametersFromTemplateList with one ParameterInfo per
' row and CurrentTemplateList with the distinct template names. Both convert the Visible,
' GroupUnder and MapToElecConnector columns to the same stored forms, and both add each row's
' Source to SPFilesListFromTemplate and to the path box. The Excel reader then saves the data as a
' .rfps text file, records that path in RFSettings.ini and backs up and deletes the workbook.
' Choosing a name in ScheduleTypeListBox copies that template's rows into CurrentParameterList,
' but only once DoneInitializing is set.
Imports System.IO
Imports Microsoft.Office.Interop

Partial Public Class PSched2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each data row must have at least 12 tab-separated fields; columns 12 to 16 are optional. A
    ''' row that fails is reported and skipped, except when it is the first data row on the first
    ''' pass, which triggers the template replacement below.
    ''' </summary>
    Private Sub ReadTextTemplateToArray()

        ' Makes sure the template is replaced and the read restarted at most once, so the GoTo
        ' cannot loop if the bundled template also fails.
        Dim RestartedAfterUpgrade As Boolean = False ' We're not restarted period

' Every pass, including a restart, clears the two lists so no rows are added twice.
' SPFilesListFromTemplate and the path box are not cleared; their Contains checks stop them from
' getting duplicates.
Restartpoint:
        WaitLabel.Visible = True
        AllParametersFromTemplateList.Clear()
        CurrentTemplateList.Clear()

        If Not File.Exists(MyTemplatesFilePath) Then
            MsgBox("Unable to find schedules template: " + MyTemplatesFilePath, , "Missing Schedules Template")
            WaitLabel.Visible = False
            Exit Sub
        End If

        LastReadTemplateFile = MyTemplatesFilePath

        Dim MyAllTemplateRowsList As New List(Of String)
        Dim MyAllTemplateRows As Array

        MyAllTemplateRows = File.ReadAllLines(MyTemplatesFilePath)

        MyAllTemplateRowsList.AddRange(MyAllTemplateRows)

        Dim PotentiallyNew As Boolean = False
        Dim GUIDErrorString As String = ""
        Dim temppi As ParameterInfo
        Try
            ' Starting at 1 skips the header line; a file of three lines yields rows 1 and 2.
            For i As Integer = 1 To MyAllTemplateRowsList.Count - 1
                Try
                    If Trim(MyAllTemplateRowsList(i)) = "" Then Continue For
                    ' If a row has fewer than 12 fields, the first missing index throws, and the
                    ' per-line Catch handles it.
                    Dim LineVals() As String = MyAllTemplateRowsList(i).Split(vbTab)
                    temppi = New ParameterInfo
                    temppi.TemplateName = LineVals(0)
                    temppi.GUID = LineVals(1)
                    temppi.Name = LineVals(2)
                    temppi.DataType = LineVals(3)
                    temppi.GroupNumber = LineVals(4)
                    temppi.GroupName = LineVals(5)
                    temppi.Visible = LineVals(6)
                    ' "true" and "false", in any case, become "1" and "0", and an empty value
                    ' becomes "1". Any other text is kept as written.
                    If temppi.Visible.ToLower = "true" Then
                        temppi.Visible = "1"
                    ElseIf temppi.Visible.ToLower = "false" Then
                        temppi.Visible = "0"
                    End If
                    If temppi.Visible = "" Then
                        temppi.Visible = "1"
                    End If
                    temppi.InstanceOrType = LineVals(7)
                    temppi.GroupUnder = LineVals(8)
                    ' Display labels are mapped to the uppercase constant names. "true" and
                    ' "false" both clear the value. Any other text is kept with its original case.
                    If temppi.GroupUnder.ToLower = "true" Then
                        temppi.GroupUnder = ""
                    ElseIf temppi.GroupUnder.ToLower = "electrical - loads" Then
                        temppi.GroupUnder = "ELECTRICAL_LOADS"
                    ElseIf temppi.GroupUnder.ToLower = "mechanical - airflow" Then
                        temppi.GroupUnder = "MECHANICAL_AIRFLOW"
                    ElseIf temppi.GroupUnder.ToLower = "mechanical - loads" Then
                        temppi.GroupUnder = "MECHANICAL_LOADS"
                    ElseIf temppi.GroupUnder.ToLower = "identity data" Then
                        temppi.GroupUnder = "IDENTITY_DATA"
                    ElseIf temppi.GroupUnder.ToLower = "false" Then
                        temppi.GroupUnder = ""
                    End If
                    temppi.Source = LineVals(9)
                    temppi.ParamToReplace = LineVals(10)
                    temppi.MapToElecConnector = LineVals(11)
                    ' Same conversion as Visible, but here an empty value becomes "0" instead of
                    ' "1".
                    If temppi.MapToElecConnector.ToLower = "true" Then
                        temppi.MapToElecConnector = "1"
                    ElseIf temppi.MapToElecConnector.ToLower = "false" Then
                        temppi.MapToElecConnector = "0"
                    End If
                    If temppi.MapToElecConnector = "" Then
                        temppi.MapToElecConnector = "0"
                    End If
                    ' Reading past the end of LineVals throws, so a row with only 12 fields leaves
                    ' Data, Formula, SortOrder and Tooltip at their defaults.
                    Try
                        temppi.Data = LineVals(12)
                    Catch ex As Exception

                    End Try
                    Try
                        temppi.Formula = LineVals(13)
                    Catch ex As Exception

                    End Try
                    Try
                        temppi.SortOrder = LineVals(14)
                    Catch ex As Exception

                    End Try
                    Try
                        temppi.Tooltip = LineVals(15)
                    Catch ex As Exception

                    End Try
                    ' A missing, Nothing or empty field all end up as "1".
                    Try
                        temppi.UserModifiable = LineVals(16)
                        If temppi.UserModifiable Is Nothing Then temppi.UserModifiable = "1"
                        If temppi.UserModifiable = "" Then temppi.UserModifiable = "1"
                    Catch ex As Exception
                        temppi.UserModifiable = "1"
                    End Try

                    ' This list is matched case-sensitively. The path box check below ignores case
                    ' and only adds sources ending in ".txt" with lowercase letters, so
                    ' "Shared.TXT" reaches this list but not the box.
                    If Not SPFilesListFromTemplate.Contains(temppi.Source) Then
                        SPFilesListFromTemplate.Add(temppi.Source)
                    End If

                    Dim PathAlreadyExists As Boolean = False
                    For Each pspath As String In SPFilePathBox.Items
                        If pspath.ToLower = temppi.Source.ToLower Then
                            PathAlreadyExists = True
                            Exit For
                        End If
                    Next
                    If PathAlreadyExists = False And temppi.Source.EndsWith(".txt") Then
                        SPFilePathBox.Items.Add(temppi.Source)
                    End If

                    ' Names are kept in first-seen order, and that order becomes the order of the
                    ' list box.
                    If Not CurrentTemplateList.Contains(temppi.TemplateName) Then CurrentTemplateList.Add(temppi.TemplateName)

                    ' Only rows that have a name but no GUID are repaired. A non-empty new GUID
                    ' turns on the save prompt. An empty one adds "[Name] " to the warning shown
                    ' after the loop.
                    If temppi.GUID = "" And Not temppi.Name = "" Then
                        ' We somehow lost the GUID for this parameter

                        ' Get a new GUID, then update the temppi
                        Dim gref As String
                        gref = GetNewGUIDForParamInfo(temppi)
                        temppi.GUID = gref

                        If Not gref = "" Then
                            PotentiallyNew = True
                        Else
                            GUIDErrorString = GUIDErrorString & "[" & temppi.Name & "]" & " "
                        End If
                    End If

                    AllParametersFromTemplateList.Add(temppi)
                Catch ex As Exception
                    ' A failure on the first data row is taken as an outdated file layout. The
                    ' file is copied to its path minus the last five characters plus
                    ' "_Backup.rfps", then overwritten with the bundled template, and reading
                    ' starts again. For example, "C:\T\Sched.rfps" becomes
                    ' "C:\T\Sched_Backup.rfps".
                    If i = 1 And RestartedAfterUpgrade = False Then
                        ' We are possibly dealing with an outdated template file! Update it...
                        RestartedAfterUpgrade = True
                        File.Copy(MyTemplatesFilePath, MyTemplatesFilePath.Substring(0, MyTemplatesFilePath.Length - 5) & "_Backup.rfps", True)
                        File.WriteAllBytes(MyTemplatesFilePath, My.Resources.ParameterSchedulerTemplates)
                        GoTo Restartpoint
                    Else

                        MsgBox("Error reading line " & i + 1 & " of templates file: " & MyTemplatesFilePath & " .  This line will be skipped." & vbCrLf & vbCrLf & "Contents of entry with error: " & MyAllTemplateRowsList(i) & vbCrLf & vbCrLf & ex.Message, , "Templates Read Error")
                    End If
                End Try

            Next i


            ' Selecting index 0 raises SelectedIndexChanged, which loads the first template's
            ' parameters once DoneInitializing is true.
            ScheduleTypeListBox.Items.Clear()
            For Each ctemp As String In CurrentTemplateList
                ScheduleTypeListBox.Items.Add(ctemp)
            Next
            If ScheduleTypeListBox.Items.Count > 0 Then
                ScheduleTypeListBox.SetSelected(0, True)
            End If

            ' Generated GUIDs are written back through TransferAllParametersToText only when the
            ' user answers Yes. Otherwise they exist only in memory.
            If PotentiallyNew = True Then
                Dim DeleteResults As New Windows.Forms.DialogResult()
                DeleteResults = MessageBox.Show("One or More parameters in your template were missing GUID values.  Would you like to save GUID values for these parameters?", "Save New GUID Values", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                If DeleteResults = Windows.Forms.DialogResult.Yes Then
                    TransferAllParametersToText()
                    MsgBox("Done Saving.", , "Done Saving")
                End If
            End If
            If Not GUIDErrorString = "" Then
                MsgBox("The following parameter definitions in your template are incomplete and should be reviewed: " & GUIDErrorString, , "Incomplete Parameter Information")
            End If
        Catch ex As Exception
            ' Handles errors raised outside the per-line handler, such as while filling the list
            ' box or saving.
            MsgBox(ex.Message, , "Templates Read Error")
        End Try


        WaitLabel.Visible = False

    End Sub

    ''' <summary>
    ''' Rows are read from row 2 until column A is empty. Columns A to Q hold the same fields as
    ''' text columns 0 to 16. If HasCancelled is set, reading stops early and the rows already read
    ''' are kept, and the conversion still runs.
    ''' </summary>
    Private Sub ReadExcelTemplateToArray()

        WaitLabel.Visible = True
        AllParametersFromTemplateList.Clear()
        CurrentTemplateList.Clear()

        If Not File.Exists(MyTemplatesFilePath) Then
            MsgBox("Unable to find schedules template: " + MyTemplatesFilePath, , "Missing Schedules Template")
            WaitLabel.Visible = False
            Exit Sub

        End If

        LastReadTemplateFile = MyTemplatesFilePath

        InitializeExcel(MyTemplatesFilePath, True)
        Try
            ' Minimizing Excel is best effort; a failure here is ignored.
            mExcelApplication.WindowState = Excel.XlWindowState.xlMinimized
        Catch ex As Exception

        End Try


        ' Brings the form back in front of the Excel window that was just opened.
        Me.Activate()

        Dim TemplateCounter As Integer = 0
        Dim LineCounter As Integer = 0
        ' Row 1 is the header, so the sheet row is LineCounter + 2; LineCounter 0 reads row 2.
        Dim FirstLineExcel As Integer = 2
        Try
            While Not ConvertToString(mExcelWorksheet.Range("A" & LineCounter + FirstLineExcel).Value) = ""

                If HasCancelled = True Then Exit While

                Dim NewParamInfo As ParameterInfo

                NewParamInfo.TemplateName = ConvertToString(mExcelWorksheet.Range("A" & LineCounter + FirstLineExcel).Value)
                If Not CurrentTemplateList.Contains(NewParamInfo.TemplateName) Then CurrentTemplateList.Add(NewParamInfo.TemplateName)
                NewParamInfo.GUID = ConvertToString(mExcelWorksheet.Range("B" & LineCounter + FirstLineExcel).Value)
                NewParamInfo.Name = ConvertToString(mExcelWorksheet.Range("C" & LineCounter + FirstLineExcel).Value)
                NewParamInfo.DataType = ConvertToString(mExcelWorksheet.Range("D" & LineCounter + FirstLineExcel).Value)
                NewParamInfo.GroupNumber = ConvertToString(mExcelWorksheet.Range("E" & LineCounter + FirstLineExcel).Value)
                NewParamInfo.GroupName = ConvertToString(mExcelWorksheet.Range("F" & LineCounter + FirstLineExcel).Value)
                NewParamInfo.Visible = ConvertToString(mExcelWorksheet.Range("G" & LineCounter + FirstLineExcel).Value)
                If NewParamInfo.Visible.ToLower = "true" Then
                    NewParamInfo.Visible = "1"
                ElseIf NewParamInfo.Visible.ToLower = "false" Then
                    NewParamInfo.Visible = "0"
                End If
                If NewParamInfo.Visible = "" Then
                    NewParamInfo.Visible = "1"
                End If
                NewParamInfo.InstanceOrType = ConvertToString(mExcelWorksheet.Range("H" & LineCounter + FirstLineExcel).Value)
                ' The value is upper-cased first, so the ToLower comparisons below still match,
                ' and any value not mapped is stored in uppercase.
                NewParamInfo.GroupUnder = ConvertToString(mExcelWorksheet.Range("I" & LineCounter + FirstLineExcel).Value).ToUpper
                If NewParamInfo.GroupUnder.ToLower = "true" Then
                    NewParamInfo.GroupUnder = ""
                ElseIf NewParamInfo.GroupUnder.ToLower = "electrical - loads" Then
                    NewParamInfo.GroupUnder = "ELECTRICAL_LOADS"
                ElseIf NewParamInfo.GroupUnder.ToLower = "mechanical - airflow" Then
                    NewParamInfo.GroupUnder = "MECHANICAL_AIRFLOW"
                ElseIf NewParamInfo.GroupUnder.ToLower = "mechanical - loads" Then
                    NewParamInfo.GroupUnder = "MECHANICAL_LOADS"
                ElseIf NewParamInfo.GroupUnder.ToLower = "identity data" Then
                    NewParamInfo.GroupUnder = "IDENTITY_DATA"
                ElseIf NewParamInfo.GroupUnder.ToLower = "false" Then
                    NewParamInfo.GroupUnder = ""
                End If
                NewParamInfo.Source = ConvertToString(mExcelWorksheet.Range("J" & LineCounter + FirstLineExcel).Value)
                If Not SPFilesListFromTemplate.Contains(NewParamInfo.Source) Then
                    SPFilesListFromTemplate.Add(NewParamInfo.Source)
                End If

                Dim PathAlreadyExists As Boolean = False
                For Each pspath As String In SPFilePathBox.Items
                    If pspath.ToLower = NewParamInfo.Source.ToLower Then
                        PathAlreadyExists = True
                        Exit For
                    End If
                Next
                If PathAlreadyExists = False And NewParamInfo.Source.EndsWith(".txt") Then
                    SPFilePathBox.Items.Add(NewParamInfo.Source)
                End If
                NewParamInfo.ParamToReplace = ConvertToString(mExcelWorksheet.Range("K" & LineCounter + FirstLineExcel).Value)
                NewParamInfo.MapToElecConnector = ConvertToString(mExcelWorksheet.Range("L" & LineCounter + FirstLineExcel).Value)
                If NewParamInfo.MapToElecConnector.ToLower = "true" Then
                    NewParamInfo.MapToElecConnector = "1"
                ElseIf NewParamInfo.MapToElecConnector.ToLower = "false" Then
                    NewParamInfo.MapToElecConnector = "0"
                End If
                If NewParamInfo.MapToElecConnector = "" Then
                    NewParamInfo.MapToElecConnector = "0"
                End If
                Try
                    NewParamInfo.Data = ConvertToString(mExcelWorksheet.Range("M" & LineCounter + FirstLineExcel).Value)
                Catch ex As Exception

                End Try
                Try
                    NewParamInfo.Formula = ConvertToString(mExcelWorksheet.Range("N" & LineCounter + FirstLineExcel).Value)
                Catch ex As Exception

                End Try
                Try
                    NewParamInfo.SortOrder = ConvertToString(mExcelWorksheet.Range("O" & LineCounter + FirstLineExcel).Value)
                Catch ex As Exception

                End Try
                Try
                    NewParamInfo.Tooltip = ConvertToString(mExcelWorksheet.Range("P" & LineCounter + FirstLineExcel).Value)
                Catch ex As Exception

                End Try
                ' An empty cell leaves UserModifiable empty here; this reader does not apply the
                ' "1" default that the text reader uses.
                Try
                    NewParamInfo.UserModifiable = ConvertToString(mExcelWorksheet.Range("Q" & LineCounter + FirstLineExcel).Value)
                Catch ex As Exception

                End Try

                AllParametersFromTemplateList.Add(NewParamInfo)

                LineCounter = LineCounter + 1
            End While

            ScheduleTypeListBox.Items.Clear()
            For Each ctemp As String In CurrentTemplateList
                ScheduleTypeListBox.Items.Add(ctemp)
            Next
            If ScheduleTypeListBox.Items.Count > 0 Then
                ScheduleTypeListBox.SetSelected(0, True)
            End If
            ' Makes the workbook windows visible again before closing; any error is ignored.
            Try
                For Each WorkbookWindow As Microsoft.Office.Interop.Excel.Window In mExcelWorkbook.Windows
                    WorkbookWindow.Visible = True
                Next
            Catch ex As Exception

            End Try


            mExcelApplication.ScreenUpdating = True

            ' Close(False) closes without saving. Excel itself is quit only when no other
            ' workbooks remain open, so the user's own open workbooks stay open.
            mExcelWorkbook.Close(False)
            mExcelWorkbook = Nothing
            If mExcelApplication.Workbooks.Count = 0 Then
                mExcelApplication.Quit()
                mExcelApplication = Nothing
            End If
        Catch ex As Exception
            ' Runs the same cleanup with null checks and then exits, so on a read error the
            ' workbook is neither converted nor deleted.
            MsgBox(ex.Message)
            Try
                If mExcelApplication IsNot Nothing Then mExcelApplication.ScreenUpdating = True
                If mExcelWorkbook IsNot Nothing Then mExcelWorkbook.Close(False)
                mExcelWorkbook = Nothing
                If mExcelApplication IsNot Nothing AndAlso mExcelApplication.Workbooks.Count = 0 Then
                    mExcelApplication.Quit()
                    mExcelApplication = Nothing
                End If
            Catch closeEx As Exception

            End Try
            WaitLabel.Visible = False
            Exit Sub
        End Try

        ' The last five characters are swapped for ".rfps", so "C:\T\Sched.xlsx" becomes
        ' "C:\T\Sched.rfps". DoneInitializing is false while the combo box changes, so handlers
        ' that check it skip the update.
        Dim oldname As String = MyTemplatesFilePath
        MyTemplatesFilePath = MyTemplatesFilePath.Substring(0, MyTemplatesFilePath.Length - 5) & ".rfps"
        DoneInitializing = False
        CurrentTemplateFileBox.Items.Add(MyTemplatesFilePath)
        CurrentTemplateFileBox.Text = MyTemplatesFilePath
        DoneInitializing = True
        ' Runs after the path switch, so the rows just read are saved while MyTemplatesFilePath
        ' already names the .rfps file.
        TransferAllParametersToText()

        ' Saves the new path under ParameterSchedulerTemplatePath so that later runs use it.
        Dim RFSettingsPath As String = BradeRiaFilesPath & "RFSettings.ini"

        FileRoutines.WriteorCreateValueAndIni(RFSettingsPath, "ParameterSchedulerTemplatePath", MyTemplatesFilePath)

        ' Take care of the backup file
        File.Copy(oldname, oldname.Substring(0, oldname.Length - 5) & "_Backup.xlsx", True)

        ' The workbook was just copied to "_Backup.xlsx". Deleting the original is best effort, so
        ' a locked file simply stays where it is.
        Try
            File.Delete(oldname)
        Catch ex As Exception

        End Try


        MsgBox("Your template file has been converted from Excel to a text based file for increased performance.", , "Template Converted")


        WaitLabel.Visible = False

    End Sub

    ''' <summary>
    ''' Empty Excel cells come back as Nothing, and these become "". Any other value goes through
    ''' CStr, so a numeric cell holding 3 becomes "3".
    ''' </summary>
    Private Function ConvertToString(ByVal MyObject As Object) As String

        Dim NewValue As String = ""

        If MyObject Is Nothing Then
            Return NewValue
        End If

        Return CStr(MyObject)

    End Function

    ''' <summary>
    ''' Ignored until DoneInitializing is set; after that it rebuilds CurrentParameterList and then
    ''' refreshes the list that shows it.
    ''' </summary>
    Private Sub ScheduleTypeListBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ScheduleTypeListBox.SelectedIndexChanged
        If Not DoneInitializing Then Exit Sub
        SetCurrentParamsFromSelectedTemplate()
        FillListFromCurrentParameterList()

    End Sub

    ''' <summary>
    ''' Template names must match exactly, including case. With no selection, CurrentParameterList
    ''' is left empty, and NoFoundParametersLabel is hidden on every call.
    ''' </summary>
    Private Sub SetCurrentParamsFromSelectedTemplate()

        ' Clear our current list
        CurrentParameterList.Clear()
        NoFoundParametersLabel.Visible = False

        ' Add all AllParametersFromTemplateList that match the desired template
        ' to the CurrentParameterList

        If Not ScheduleTypeListBox.SelectedItem Is Nothing Then
            For Each cparam As ParameterInfo In AllParametersFromTemplateList
                If cparam.TemplateName = ScheduleTypeListBox.SelectedItem.ToString Then
                    CurrentParameterList.Add(cparam)
                End If
            Next
        End If

    End Sub

End Class
