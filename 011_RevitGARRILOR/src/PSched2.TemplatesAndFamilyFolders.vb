' Handles choosing, saving and backing up parameter-template files, and pushes the selected
' parameters into Revit families and categories. Picking a template, by browsing or from the
' two-entry combo box, writes the current and previous paths to RFSettings.ini with the
' user-profile prefix replaced by %UserProfile%. It then reloads the template arrays from Excel or
' from text, depending on the extension. Saving replaces every row of one template name in
' AllParametersFromTemplateList with SelectedParameterList and rewrites the whole tab-separated
' .rfps file. The grid handlers copy one edit across a multi-cell selection into
' SelectedParameterList, which the folder and selection commands apply while polling a progress
' bar and cancel flag.
Imports System.IO
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes

Partial Public Class PSched2
    Inherits System.Windows.Forms.Form

    Private Sub TemplateBrowseButton_Click(sender As Object, e As EventArgs) Handles TemplateBrowseButton.Click

        ' The folder is created first so the dialog can open in it even on a first run.
        My.Computer.FileSystem.CreateDirectory(BradeRiaFilesPath)
        Dim FileBrowser As New OpenFileDialog()
        FileBrowser.InitialDirectory = BradeRiaFilesPath
        FileBrowser.AddExtension = True
        FileBrowser.Title = "Open or Create"
        ' CheckFileExists is off so the user can type a new name; a missing file is then created
        ' from the embedded template resource below.
        FileBrowser.CheckFileExists = False
        FileBrowser.Filter = "Template files|*.rfps"

        'Under certain circumstances, an error will be returned by the ShowDialog method.
        Dim result As DialogResult
        ' If ShowDialog throws, result keeps its default value of DialogResult.None, so the block
        ' below is skipped and nothing changes.
        Try
            result = FileBrowser.ShowDialog()
        Catch ex As Exception
            MsgBox("Autodesk Revit Version .Net Framework is not compatible with .NET framework required for browsing files on BIM360.  Autodesk fixed this in Revit 2019 and later.", , ".NET Framework Mismatch")
        End Try


        If result = DialogResult.OK Then
            Try
                ' The combo box text is captured before it is overwritten, so it can be stored as
                ' the previous template and kept as the second list entry.
                Dim _PreviousTemplateFile As String = CurrentTemplateFileBox.Text
                Dim CustomTemplateIni As String = BradeRiaFilesPath & "RFSettings.ini"

                MyTemplatesFilePath = FileBrowser.FileName
                If Not System.IO.File.Exists(MyTemplatesFilePath) Then
                    Try
                        ' A new file gets the bytes of the bundled template, so a freshly named
                        ' file starts with the default templates rather than empty.
                        File.WriteAllBytes(MyTemplatesFilePath, My.Resources.ParameterSchedulerTemplates)
                    Catch ex As Exception
                        MsgBox("Unable to find or create templates file: " & MyTemplatesFilePath, , "Missing File")
                    End Try

                End If

                'Save Template File Name in Ini file
                Dim _UserProfilePath As String = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
                ' The path is stored in a portable form, for example a path under the user's
                ' profile folder becomes "%UserProfile%\Docs\T.rfps"; paths elsewhere are stored
                ' unchanged.
                Dim _PreviousTemplateFileShort As String = _PreviousTemplateFile
                If _PreviousTemplateFile.StartsWith(_UserProfilePath) Then
                    _PreviousTemplateFileShort = _PreviousTemplateFile.Replace(_UserProfilePath, "%UserProfile%")
                End If
                FileRoutines.WriteorCreateValueAndIni(CustomTemplateIni, "ParameterSchedulerTemplatePreviousPath", _PreviousTemplateFileShort)

                ' DoneInitializing is cleared while the text is set, so
                ' CurrentTemplateFileBox_SelectedIndexChanged ignores this change and does not
                ' rewrite the ini or reload a second time.
                DoneInitializing = False
                CurrentTemplateFileBox.Text = MyTemplatesFilePath
                DoneInitializing = True

                Dim _TemplateFileShort As String = MyTemplatesFilePath
                If MyTemplatesFilePath.StartsWith(_UserProfilePath) Then
                    _TemplateFileShort = MyTemplatesFilePath.Replace(_UserProfilePath, "%UserProfile%")
                End If
                FileRoutines.WriteorCreateValueAndIni(CustomTemplateIni, "ParameterSchedulerTemplatePath", _TemplateFileShort)

                'Now Fix ComboBox List
                CurrentTemplateFileBox.Items.Clear()
                ' The list is rebuilt with exactly two entries, the new file first and the one it
                ' replaced second, so the user can switch back with one pick.
                CurrentTemplateFileBox.Items.Add(MyTemplatesFilePath)
                CurrentTemplateFileBox.Items.Add(_PreviousTemplateFile)

                RefreshVisibilityFromRadionSelection()

                ' The arrays are reloaded only while schedule templates are shown;
                ' SaveTemplateButton_Click reloads later if LastReadTemplateFile no longer
                ' matches.
                If ScheduleTemplatesRadioButton.Checked Then
                    ' The extension test ignores case, and anything not ending in "xlsx" is read as
                    ' a text template.
                    If MyTemplatesFilePath.EndsWith("xlsx", StringComparison.OrdinalIgnoreCase) Then
                        ReadExcelTemplateToArray()
                    Else
                        ReadTextTemplateToArray()
                    End If
                End If

            Catch ex As Exception
                ' Any failure in the steps above, including the ini writes and template reads,
                ' ends here with the full exception text.
                MsgBox("Cannot load File: " & FileBrowser.FileName & vbNewLine & "Error: " & ex.ToString)
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Runs when the user picks the other entry in the two-item list built by
    ''' TemplateBrowseButton_Click, and does the same ini bookkeeping as that handler.
    ''' </summary>
    Private Sub CurrentTemplateFileBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CurrentTemplateFileBox.SelectedIndexChanged

        'Need to change the template path
        If Not DoneInitializing Then
            ' Returning early keeps changes made while DoneInitializing is False, during setup or
            ' a browse, from being treated as a user choice.
            Exit Sub
        End If

        ' Here the previous file comes from MyTemplatesFilePath, not the box text, because the box
        ' already shows the new choice.
        Dim _PreviousTemplateFile As String = MyTemplatesFilePath
        Dim CustomTemplateIni As String = BradeRiaFilesPath & "RFSettings.ini"

        MyTemplatesFilePath = CurrentTemplateFileBox.Text

        'Save Template File Name in Ini file
        Dim _UserProfilePath As String = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
        Dim _PreviousTemplateFileShort As String = _PreviousTemplateFile
        If _PreviousTemplateFile.StartsWith(_UserProfilePath) Then
            _PreviousTemplateFileShort = _PreviousTemplateFile.Replace(_UserProfilePath, "%UserProfile%")
        End If
        FileRoutines.WriteorCreateValueAndIni(CustomTemplateIni, "ParameterSchedulerTemplatePreviousPath", _PreviousTemplateFileShort)

        Dim _TemplateFileShort As String = MyTemplatesFilePath
        If MyTemplatesFilePath.StartsWith(_UserProfilePath) Then
            _TemplateFileShort = MyTemplatesFilePath.Replace(_UserProfilePath, "%UserProfile%")
        End If
        ' Both keys are rewritten on every switch, so picking back and forth swaps the current and
        ' previous entries stored in the ini file.
        FileRoutines.WriteorCreateValueAndIni(CustomTemplateIni, "ParameterSchedulerTemplatePath", _TemplateFileShort)

        If ScheduleTemplatesRadioButton.Checked Then
            ' The same extension test as the browse handler: "xlsx" in any case means Excel,
            ' anything else is read as text.
            If MyTemplatesFilePath.EndsWith("xlsx", StringComparison.OrdinalIgnoreCase) Then
                ReadExcelTemplateToArray()
            Else
                ReadTextTemplateToArray()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Asks for a template name, replaces all rows for that name with the currently selected
    ''' parameters, and rewrites the template file.
    ''' </summary>
    Private Sub SaveTemplateButton_Click(sender As Object, e As EventArgs) Handles SaveTemplateButton.Click
        'Here we just take the existing Selected Parameters and redo the template file.  We need a new name first though.

        'Make sure the program isn't already open
        If FileInUse(MyTemplatesFilePath) Then
            ' The check is done before anything is changed, so a locked or read-only file leaves
            ' the in-memory lists untouched.
            MsgBox("File: " & MyTemplatesFilePath & " is in use or read-only.  Check file permissions or try saving to a different file.", , "Permission Denied")
            Exit Sub
        End If

        'Do we need to redo the Arrays?
        If LastReadTemplateFile <> MyTemplatesFilePath Then
            ' The arrays must match the file about to be rewritten, otherwise templates from a
            ' previously read file would be written into this one or its own would be lost.
            If MyTemplatesFilePath.EndsWith("xlsx", StringComparison.OrdinalIgnoreCase) Then
                ReadExcelTemplateToArray()
            Else
                ReadTextTemplateToArray()
            End If
        End If

        Dim SaveAs As New SPTemplateSave(CurrentTemplateList)
        SaveAs.ShowDialog()
        ' In VB an empty string and Nothing compare equal, so both a blank name and a dialog
        ' closed without a name take the cancelled branch below.
        Dim SelectedTemplateName = SaveAs.SelectedName

        'Here I potentially need to delete and existing entry or Re-write the Entire Template File.
        If SelectedTemplateName <> "" Then
            'Need to remove all lines with the same template name - in AllParameters
            Dim RemoveList As New List(Of ParameterInfo)
            ' Matches are gathered first and removed in a second loop, because removing from a
            ' list while a For Each walks it throws.
            For Each testentry As ParameterInfo In AllParametersFromTemplateList
                If testentry.TemplateName = SelectedTemplateName Then
                    RemoveList.Add(testentry)
                End If
            Next
            For Each testentry As ParameterInfo In RemoveList
                AllParametersFromTemplateList.Remove(testentry)
            Next

            ' Each selected entry is tagged with the chosen name before being appended, so the
            ' file row for it carries that template name.
            For Each selectedentry As ParameterInfo In SelectedParameterList
                selectedentry.TemplateName = SelectedTemplateName
                AllParametersFromTemplateList.Add(selectedentry)
            Next

            'Now we need to recreate a text file with all CurrentData in it
            TransferAllParametersToText()

            'Need to update the ScheduleTypeListBox as well
            If Not CurrentTemplateList.Contains(SelectedTemplateName) Then
                ' Only a name that is new is added to the list and list box; reusing an existing
                ' name just replaces its rows.
                CurrentTemplateList.Add(SelectedTemplateName)
                ScheduleTypeListBox.Items.Add(SelectedTemplateName)
            End If
            If ScheduleTypeListBox.Items.Count > 0 Then
                If ScheduleTypeListBox.SelectedIndex >= 0 Then
                    ' Re-selecting the current item, or the first one when none is selected, makes
                    ' the list box raise its selection handling again so the shown rows reflect
                    ' the rewritten data.
                    ScheduleTypeListBox.SetSelected(ScheduleTypeListBox.SelectedIndex, True)
                Else
                    ScheduleTypeListBox.SetSelected(0, True)

                End If
            End If

        Else
            MsgBox("Cancelled.", , "No Template Name Selected")
        End If


    End Sub

    ''' <summary>
    ''' Reports True only when an existing file cannot be opened for exclusive read-write access; a
    ''' missing file counts as not in use.
    ''' </summary>
    Public Function FileInUse(sFile As String) As Boolean
        FileInUse = False
        If File.Exists(sFile) Then
            Try
                Dim intFilenum As Short = FreeFile()
                ' LockReadWrite asks for sole access, so this open fails if any other process has
                ' the file open or the file is read-only.
                FileOpen(intFilenum, sFile, OpenMode.Binary, OpenAccess.ReadWrite, OpenShare.LockReadWrite)
                FileClose(intFilenum)
            Catch
                Return True
            End Try
        End If
    End Function
    ''' <summary>
    ''' Writes every entry of AllParametersFromTemplateList as one tab-separated line, replacing the
    ''' whole template file.
    ''' </summary>
    Private Sub TransferAllParametersToText()

        'Here we replace the Template File with all the template names.

        Dim TemplateFolder As String
        Dim TemplateFileName As String
        If MyTemplatesFilePath <> "" Then
            Dim fileReader As System.IO.FileInfo
            fileReader = New System.IO.FileInfo(MyTemplatesFilePath)
            TemplateFolder = fileReader.DirectoryName & "\"
            ' The last five characters of the name are swapped for ".rfps", for example
            ' "Templates.xlsx" becomes "Templates.rfps", so an Excel template is saved as a text
            ' file beside it. The name must be at least five characters long for Substring.
            TemplateFileName = fileReader.Name.Substring(0, fileReader.Name.Length - 5) & ".rfps"
        Else
            TemplateFolder = BradeRiaFilesPath
            TemplateFileName = "ParameterSchedulerTemplates.rfps"
        End If
        Dim MyTemplatesFile As String = TemplateFolder & TemplateFileName

        'presribe text file output location
        Dim f As New System.IO.FileStream(MyTemplatesFile, FileMode.Create, FileAccess.Write)
        ' The file is written as UTF-16 (Encoding.Unicode), and the reader of .rfps files must
        ' accept that encoding.
        Dim sw As New StreamWriter(f, System.Text.Encoding.Unicode)

        ' Column order here must match the order read back by the text template reader; the
        ' trailing empty tab fields are written on the header and on every row.
        sw.WriteLine("TemplateName" & vbTab & "GUID" & vbTab & "Name" & vbTab & "DataType" & vbTab & "GroupNumber" & vbTab &
                     "GroupName" & vbTab & "Visible" & vbTab & "InstanceOrType" & vbTab & "GroupUnder" & vbTab &
                     "Source" & vbTab & "ParamToReplace" & vbTab & "MapToElecConnector" & vbTab & "Value" & vbTab & "Formula" & vbTab & "SortOrder" & vbTab & "ToolTip" & vbTab & "UserModifiable" & vbTab & vbTab & vbTab & vbTab & vbTab)


        For Each parameterentry As ParameterInfo In AllParametersFromTemplateList
            sw.WriteLine(parameterentry.TemplateName & vbTab & parameterentry.GUID & vbTab & parameterentry.Name & vbTab & parameterentry.DataType _
                                   & vbTab & parameterentry.GroupNumber & vbTab _
                                   & parameterentry.GroupName & vbTab _
                                   & parameterentry.Visible & vbTab _
                                   & parameterentry.InstanceOrType & vbTab _
                                   & parameterentry.GroupUnder & vbTab _
                                   & parameterentry.Source & vbTab _
                                   & parameterentry.ParamToReplace & vbTab _
                                   & parameterentry.MapToElecConnector & vbTab _
                                   & parameterentry.Data & vbTab _
                                   & parameterentry.Formula & vbTab _
                                   & parameterentry.SortOrder & vbTab _
                                   & parameterentry.Tooltip & vbTab _
                                 & parameterentry.UserModifiable & vbTab & vbTab & vbTab & vbTab & vbTab)
        Next
        sw.Close()

    End Sub

    ''' <summary>
    ''' Turns a 1-based column number into a spreadsheet column letter, one letter up to 26 and two
    ''' letters above that.
    ''' </summary>
    Function ColumnLetter(ColumnNumber As Integer) As String
        'Convert Column Number to Letter
        'https://stackoverflow.com/questions/63362/convert-excel-column-numbers-into-alpha-characters/9905633#9905633

        Dim Letter As String

        If ColumnNumber > 26 Then
            ' VB's "/" divides as floating point and Int floors it; for 28, Int(27 / 26) + 64 = 65
            ' gives "A" and 27 Mod 26 + 65 = 66 gives "B", so the result is "AB".
            Letter = Chr(Int((ColumnNumber - 1) / 26) + 64) & Chr(((ColumnNumber - 1) Mod 26) + 65)
        Else
            ' For 1 to 26 this is a direct offset from "A", for example 26 + 64 = 90, which is
            ' "Z".
            Letter = Chr(ColumnNumber + 64)
        End If

        Return Letter

    End Function

    Private Sub CreateBackupButton_Click(sender As Object, e As EventArgs) Handles CreateBackupButton.Click
        Dim InitialDirectory As String
        Dim fileName As String

        If MyTemplatesFilePath <> "" Then
            Dim fileReader As System.IO.FileInfo

            fileReader = New System.IO.FileInfo(MyTemplatesFilePath)
            InitialDirectory = fileReader.DirectoryName
            ' The default backup name is derived the same way as the save name, for example
            ' "Templates.rfps" becomes "Templates_Backup.rfps".
            fileName = fileReader.Name.Substring(0, fileReader.Name.Length - 5) & "_Backup.rfps"
        Else
            InitialDirectory = BradeRiaFilesPath
            fileName = "ParameterSchedulerTemplates_Backup.rfps"
        End If
        Dim SaveFileDialog1 As New SaveFileDialog
        SaveFileDialog1.FileName = fileName
        SaveFileDialog1.InitialDirectory = InitialDirectory
        SaveFileDialog1.Filter = "Template files|*.rfps|All files (*.*)|*.*"
        Dim result As DialogResult = SaveFileDialog1.ShowDialog()
        If result = DialogResult.OK Then
            Try
                ' Overwrite is True because the save dialog has already asked about replacing an
                ' existing file; an empty MyTemplatesFilePath or a bad target ends in the message
                ' below.
                File.Copy(MyTemplatesFilePath, SaveFileDialog1.FileName, True)

                MsgBox("Finished saving file to '" & SaveFileDialog1.FileName & "'")
            Catch ex As Exception
                MsgBox("Unable to create backup.  Check the file names.", , "File Not Saved")
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Keeps the selection held at mouse-down in selected, so the next edit can be copied to all of
    ''' those cells.
    ''' </summary>
    Private Sub SelectedParamsDataGrid_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles SelectedParamsDataGrid.CellMouseDown
        selected = Me.SelectedParamsDataGrid.SelectedCells
    End Sub

    ''' <summary>
    ''' When more than one cell was captured, copies the value being typed into every captured cell
    ''' and updates the matching entries in SelectedParameterList.
    ''' </summary>
    Private Sub SelectedParamsDataGrid_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles SelectedParamsDataGrid.CurrentCellDirtyStateChanged
        Dim value As String
        Try
            ' A single-cell edit does nothing here and is left to the grid's normal commit.
            If selected.Count > 1 Then
                Dim dgv As DataGridView = CType(sender, DataGridView)
                Dim cell As DataGridViewCell = dgv.CurrentCell
                If cell.RowIndex >= 0 Then
                    ' The pending text is used only when it differs from the committed value, so
                    ' value stays Nothing when nothing changed and no copy happens.
                    If dgv.Rows(cell.RowIndex).Cells(cell.ColumnIndex).EditedFormattedValue IsNot Nothing And
                        dgv.Rows(cell.RowIndex).Cells(cell.ColumnIndex).EditedFormattedValue <> dgv.Rows(cell.RowIndex).Cells(cell.ColumnIndex).Value Then
                        value = dgv.Rows(cell.RowIndex).Cells(cell.ColumnIndex).EditedFormattedValue
                    End If
                    If value IsNot Nothing Then
                        For i As Integer = 0 To selected.Count - 1
                            Try
                                ' A failure on one cell, such as a value a combo column does not
                                ' accept, is ignored and the loop goes on to the field update
                                ' below.
                                dgv.Rows(selected(i).RowIndex).Cells(selected(i).ColumnIndex).Value = value
                            Catch ex As Exception
                                Dim o As String = ""
                            End Try

                            Dim TestCell As DataGridViewCell
                            TestCell = dgv.Rows(selected(i).RowIndex).Cells(selected(i).ColumnIndex)
                            If TestCell IsNot Nothing Then
                                ' The row is turned back into a ParameterInfo, removed and
                                ' re-added after the field for this column is set, so the updated
                                ' entry ends up at the end of the list.
                                Dim TestParameterInfo = GetParameterInfoFromSelectedDataGridRow(SelectedParamsDataGrid.Rows(TestCell.RowIndex))
                                SelectedParameterList.Remove(TestParameterInfo)
                                ' Grid column indexes map to fields: 1 InstanceOrType, 2
                                ' GroupUnder, 5 GroupName, 7 Visible, 8 to 13 the replace,
                                ' connector, value, formula, tooltip and modifiable fields. Other
                                ' columns are re-added with no field changed.
                                If TestCell.ColumnIndex = 1 Then
                                    TestParameterInfo.InstanceOrType = TestCell.Value.ToString
                                ElseIf TestCell.ColumnIndex = 2 Then
                                    TestParameterInfo.GroupUnder = TestCell.Value.ToString
                                ElseIf TestCell.ColumnIndex = 7 Then
                                    TestParameterInfo.Visible = TestCell.Value.ToString
                                ElseIf TestCell.ColumnIndex = 5 Then
                                    TestParameterInfo.GroupName = TestCell.Value.ToString
                                ElseIf TestCell.ColumnIndex = 8 Then
                                    If TestCell.Value Is Nothing Then
                                        TestParameterInfo.ParamToReplace = ""
                                    Else
                                        TestParameterInfo.ParamToReplace = TestCell.Value.ToString
                                    End If
                                ElseIf TestCell.ColumnIndex = 9 Then
                                    If TestCell.Value Is Nothing Then
                                        TestParameterInfo.MapToElecConnector = ""
                                    Else
                                        TestParameterInfo.MapToElecConnector = TestCell.Value.ToString
                                    End If
                                ElseIf TestCell.ColumnIndex = 10 Then
                                    If TestCell.Value Is Nothing Then
                                        TestParameterInfo.Data = ""
                                    Else
                                        TestParameterInfo.Data = TestCell.Value.ToString
                                    End If
                                ElseIf TestCell.ColumnIndex = 11 Then
                                    If TestCell.Value Is Nothing Then
                                        TestParameterInfo.Formula = ""
                                    Else
                                        TestParameterInfo.Formula = TestCell.Value.ToString
                                    End If
                                ElseIf TestCell.ColumnIndex = 12 Then
                                    If TestCell.Value Is Nothing Then
                                        TestParameterInfo.Tooltip = ""
                                    Else
                                        TestParameterInfo.Tooltip = TestCell.Value.ToString
                                    End If
                                ElseIf TestCell.ColumnIndex = 13 Then
                                    If TestCell.Value Is Nothing Then
                                        ' An empty UserModifiable cell becomes "1", while the
                                        ' other empty text columns become an empty string.
                                        TestParameterInfo.UserModifiable = "1"
                                    Else
                                        TestParameterInfo.UserModifiable = TestCell.Value.ToString
                                    End If
                                End If
                                SelectedParameterList.Add(TestParameterInfo)
                            End If
                        Next

                        ' Committing here pushes the copied value into the current cell as well,
                        ' so the grid and SelectedParameterList agree.
                        SelectedParamsDataGrid.CommitEdit(DataGridViewDataErrorContexts.Commit)
                    End If
                End If
            End If

        Catch ex As Exception
            ' Any failure in the copy, including selected never having been set, is swallowed so
            ' typing in the grid is not interrupted.
            Dim o As String = ""
        End Try

    End Sub

    Private Sub ViewUserGuideButton_Click(sender As Object, e As EventArgs) Handles ViewUserGuideButton.Click
        Try
            ' Process.Start with a web address opens it in the system's default browser.
            System.Diagnostics.Process.Start("http://docs.paramtools.example/Revit_To_Excel_and_Shared_Parameters_Tools_Documentation.html")
        Catch ex As Exception
            MsgBox("Unable to open documentation.  Please go to docs.paramtools.example and click on the documentation tab.", , "Web error")
        End Try
    End Sub

    ''' <summary>
    ''' Opens each family and family template in a chosen folder, applies SelectedParameterList to
    ''' it, and saves it, with a progress bar and cancel check between files.
    ''' </summary>
    Private Sub ProcessFolderOfFamiliesButton_Click(sender As Object, e As EventArgs) Handles ProcessFolderOfFamiliesButton.Click
        'This is a first step in several to allow processing families outside of a Revit session.
        Try

            ' The grid's row count is the test for having parameters to apply, because
            ' SelectedParameterList is filled from that grid.
            If SelectedParamsDataGrid.Rows.Count = 0 Then
                MsgBox("No parameters are selected.", , "Select Parameters")
                Exit Sub
            End If

            Dim FileBrowser As New OpenFileDialog()
            FileBrowser.CheckPathExists = True

            'hack to pick folders only
            FileBrowser.ShowReadOnly = False
            FileBrowser.ReadOnlyChecked = True
            FileBrowser.CheckFileExists = False
            FileBrowser.ValidateNames = False
            ' The placeholder name comes back joined to the folder the user is in, so
            ' FileInfo.Directory below gives that folder.
            FileBrowser.FileName = "[CURRENT FOLDER]"
            FileBrowser.Filter = "Folders Only|Folders"

            Dim result As DialogResult = FileBrowser.ShowDialog
            If result = Windows.Forms.DialogResult.OK Then
                ' Folder is selected
                Dim fi = New FileInfo(FileBrowser.FileName)
                Dim MyDir As DirectoryInfo = fi.Directory

                'Now check for family files in directory
                Dim Answer As DialogResult = MessageBox.Show("Would you like to include sub-folders as well?", "Process Sub-Folders?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                Dim rfaArray As FileInfo()
                Dim rftArray As FileInfo()
                If Answer = DialogResult.Yes Then
                    rfaArray = MyDir.GetFiles("*.rfa", SearchOption.AllDirectories)
                Else
                    rfaArray = MyDir.GetFiles("*.rfa", SearchOption.TopDirectoryOnly)
                End If
                If Answer = DialogResult.Yes Then
                    rftArray = MyDir.GetFiles("*.rft", SearchOption.AllDirectories)
                Else
                    rftArray = MyDir.GetFiles("*.rft", SearchOption.TopDirectoryOnly)
                End If
                ' The run stops only when both lists are empty; either kind alone is enough to
                ' continue.
                If rfaArray.Length = 0 And rftArray.Length = 0 Then
                    MsgBox("No families exist in selected folder", , "Missing Families")
                    Exit Sub
                End If

                ' One progress step per found file, including files later skipped, because the
                ' skip labels still step the bar.
                ProgressBar1.Maximum = rfaArray.Length + rftArray.Length
                '  Reset their values
                ProgressBar1.Value = 0
                ProgressBar1.Visible = True
                HasCancelled = False
                ProgressCancelButton.Visible = ProgressBar1.Visible

                Dim DoThisFamily As String = ""
                Dim ThisFamilyFileName As Document
                'OK, lets do files first
                For Each item In rfaArray
                    ' HasCancelled is checked before each file; DoEvents at the end of each pass
                    ' lets a click on the cancel button be handled so the flag can change.
                    If HasCancelled Then
                        HasCancelled = False
                        ' The template list is emptied so cancelling during family files also
                        ' skips the whole .rft loop.
                        rftArray = New FileInfo() {}
                        MsgBox("User Cancelled.", , "Cancelled")
                        Exit For
                    End If
                    Try


                        DoThisFamily = item.FullName

                        'Skip .00.rf* Files
                        Try
                            If DoThisFamily.Length > 9 Then
                                ' Numbered backup copies are skipped by looking for ".00" nine
                                ' characters from the end, for example "Door.0001.rfa" ends in
                                ' ".0001.rfa", which starts with ".00".
                                If DoThisFamily.Substring(DoThisFamily.Length - 9, 3) = ".00" Then
                                    GoTo skipfile
                                End If
                            End If
                        Catch ex As Exception
                            Dim o As String = ""
                        End Try

                        ' The variable is reset first so the Catch below never closes the document
                        ' from the previous file.
                        ThisFamilyFileName = Nothing
                        ThisFamilyFileName = MyApp.Application.OpenDocumentFile(DoThisFamily)
                        If ThisFamilyFileName.IsFamilyDocument Then
                            SetFamilyDocumentParameters(ThisFamilyFileName, SelectedParameterList)
                        End If
                        ' A file that is the active document is left open, since closing it would
                        ' close the user's working document; every other file is saved and closed.
                        If DoThisFamily <> MyApp.ActiveUIDocument.Document.PathName Then
                            ThisFamilyFileName.Close(True)
                        End If
                    Catch Eep As Exception
                        ' On failure a document that is still open is closed without saving, so a
                        ' half-applied change is not written to disk; the loop then goes on to the
                        ' next file.
                        If ThisFamilyFileName IsNot Nothing AndAlso ThisFamilyFileName.IsValidObject AndAlso DoThisFamily <> MyApp.ActiveUIDocument.Document.PathName Then
                            Try
                                ThisFamilyFileName.Close(False)
                            Catch ex As Exception
                            End Try
                        End If
                        MsgBox("Cannot complete changes.  Please verify that the family is editable or cancel and try again.  Error: " & Eep.Message)
                    End Try
skipfile:
                    ProgressBar1.Value += 1
                    Me.Refresh()
                    System.Windows.Forms.Application.DoEvents()
                Next

                'OK, now do .rft's
                For Each item In rftArray
                    If HasCancelled Then
                        HasCancelled = False
                        MsgBox("User Cancelled.", , "Cancelled")
                        Exit For
                    End If
                    Try


                        DoThisFamily = item.FullName
                        'Skip .00.rf* Files
                        Try
                            If DoThisFamily.Length > 9 Then
                                If DoThisFamily.Substring(DoThisFamily.Length - 9, 3) = ".00" Then
                                    GoTo skipfile2
                                End If
                            End If
                        Catch ex As Exception
                            Dim o As String = ""
                        End Try
                        ThisFamilyFileName = Nothing
                        ThisFamilyFileName = MyApp.Application.OpenDocumentFile(DoThisFamily)
                        If ThisFamilyFileName.IsFamilyDocument Then
                            SetFamilyDocumentParameters(ThisFamilyFileName, SelectedParameterList)
                        End If
                        If DoThisFamily <> MyApp.ActiveUIDocument.Document.PathName Then
                            ThisFamilyFileName.Close(True)
                        End If
                    Catch eep As Exception
                        If ThisFamilyFileName IsNot Nothing AndAlso ThisFamilyFileName.IsValidObject AndAlso DoThisFamily <> MyApp.ActiveUIDocument.Document.PathName Then
                            Try
                                ThisFamilyFileName.Close(False)
                            Catch ex As Exception
                            End Try
                        End If
                        MsgBox("Cannot complete changes.  Please verify that the family is editable or cancel and try again.  Error: " & eep.Message)
                    End Try
skipfile2:
                    ProgressBar1.Value += 1
                    Me.Refresh()
                    System.Windows.Forms.Application.DoEvents()

                Next
                ' The bar and cancel button are hidden again only when the run reaches this point;
                ' an exception jumps to the outer Catch instead.
                ProgressBar1.Value = 0
                ProgressBar1.Visible = False
                ProgressCancelButton.Visible = ProgressBar1.Visible
                MsgBox("Done Setting Parameters", , "Parameter Scheduler")
            End If
        Catch eep As Exception
            MsgBox("Cannot complete changes.  Please verify that the family is editable or cancel and try again.  Error: " & eep.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Applies SelectedParameterList to the elements selected in the active document: once per
    ''' loaded family through the family editor, and once per category for other elements.
    ''' </summary>
    Private Sub AddToSelectedElementsButton_Click(sender As Object, e As EventArgs) Handles AddToSelectedElementsButton.Click
        Try

            If SelectedParamsDataGrid.Rows.Count = 0 Then
                MsgBox("No parameters are selected.", , "Select Parameters")
                Exit Sub
            End If

            Dim ThingToDo As Element
            Dim IdCollection As ICollection(Of ElementId) = MyUIDoc.Selection.GetElementIds()

            'Now check that something is actually selected
            Dim ElementSet = New ElementSet
            ' The ids are turned into elements first so the count and loop below work on the
            ' elements themselves.
            For Each Element In IdCollection
                ElementSet.Insert(MyDoc.GetElement(Element))
            Next
            If ElementSet.Size = 0 Then
                MsgBox("No elements are selected.", , "Select Elements")
                Exit Sub
            End If

            ' DoneThisFamily holds both family names and category names, so each family is edited
            ' and each category processed at most once per run.
            Dim DoneThisFamily As New List(Of String)

            ProgressBar1.Maximum = ElementSet.Size
            '  Reset their values
            ProgressBar1.Value = 0
            ProgressBar1.Visible = True
            HasCancelled = False
            ProgressCancelButton.Visible = ProgressBar1.Visible

            Dim inplacecount As Boolean = False


            For Each ThingToDo In ElementSet
                If HasCancelled Then
                    HasCancelled = False
                    MsgBox("User Cancelled.", , "Cancelled")
                    Exit For
                End If
                Dim ThisFamily As FamilyInstance = TryCast(ThingToDo, FamilyInstance)
                If ThisFamily IsNot Nothing Then
                    Dim ThingToDoName As String = GetFamilyStringFromElement(ThingToDo)
                    If DoneThisFamily.Contains(ThingToDoName) Then
                    Else
                        Dim ThisFamilyFileName As Document

                        Try
                            ' EditFamily throws for families that cannot be opened in the family
                            ' editor, such as in-place elements; these are counted and skipped.
                            ThisFamilyFileName = MyDoc.EditFamily(ThisFamily.Symbol.Family)
                        Catch ex As Exception
                            inplacecount = True
                            GoTo nextelement
                        End Try
                        Try
                            SetFamilyDocumentParameters(ThisFamilyFileName, SelectedParameterList)
                            Dim options As IFamilyLoadOptions = New LoadFamilyOption()

                            ' LoadFamily puts the edited family back into the project with the
                            ' given load options, so the family document can then be closed
                            ' without saving.
                            ThisFamilyFileName.LoadFamily(MyDoc, options)
                        Catch
                            ThisFamilyFileName.Close(False)
                            ' After closing the family document the error is re-thrown, which ends
                            ' the whole run in the outer Catch.
                            Throw
                        End Try

                        ThisFamilyFileName.Close(False)

                        DoneThisFamily.Add(ThingToDoName)
                    End If
                Else
                    Try
                        ' Elements that are not family instances get parameters through their
                        ' category; an element with no category throws on Category.Name and is
                        ' skipped with no message.
                        If DoneThisFamily.Contains(ThingToDo.Category.Name) Then
                        Else
                            SetProjectDocumentParametersForCategory(MyDoc, ThingToDo.Category)
                            DoneThisFamily.Add(ThingToDo.Category.Name)
                        End If
                    Catch oo As Exception
                        Dim o As String = ""
                        If ThingToDo.Category IsNot Nothing Then
                            ' A failing category is still recorded as done, so its error is shown
                            ' once instead of once per element.
                            DoneThisFamily.Add(ThingToDo.Category.Name)
                            MsgBox("Cannot add parameters to category " & ThingToDo.Category.Name & ".  Error: " & oo.Message, , "Parameter Error")
                        End If
                    End Try
                End If
nextelement:
                ' The bar steps for every element, whether it was done, skipped as a repeat, or
                ' skipped as in-place.
                ProgressBar1.Value += 1
                Me.Refresh()
                System.Windows.Forms.Application.DoEvents()
            Next
            ProgressBar1.Value = 0
            ProgressBar1.Visible = False
            ProgressCancelButton.Visible = ProgressBar1.Visible

            If inplacecount Then
                ' In-place elements are reported once at the end rather than one message per
                ' element.
                MsgBox("Some elements were in-place elements and cannot accept parameters.  These elements have been skipped.", , "In-place Elements Skipped")
            End If

            MsgBox("Done Setting Parameters", , "Parameter Scheduler")
        Catch eep As Exception
            MsgBox("Error: " & eep.Message, , "Parameter Error")
        End Try
    End Sub


End Class
