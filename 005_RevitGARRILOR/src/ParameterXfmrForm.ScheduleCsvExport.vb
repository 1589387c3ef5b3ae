' Exports each schedule picked in ListBoxSchedules to its own .csv file. It can also turn the
' elements shown by the chosen schedules into the current Revit selection. The export first picks
' a starting folder and asks for a target folder. For each schedule name it then finds the
' ViewSchedule, gathers its field names and shown elements into ElementsToModifyList, and passes
' that list to TransferElementSetToParameterArray, whose two-dimensional result is written row by
' row. Both routines fill the form's shared ElementsToModifyList, and a search box filters the
' cached ListOfParamsForUse into ListBoxParams.
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Events
Imports Autodesk.Revit.UI
Imports System.IO

Partial Public Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Cached parameter names that the search box filters; while it is Nothing, a search only
    ''' empties ListBoxParams.
    ''' </summary>
    Dim ListOfParamsForUse() As String

    Private Sub ExportMultipleSchedulesToCSV()

        ExcelCancelButton.Visible = True
        ' Reset so a cancel left over from an earlier run does not stop this one at the first
        ' check.
        HasCancelled = False

        ProgressBar1.Visible = True
        ' Progress is counted in schedules rather than elements; with 3 selected schedules the bar
        ' is set to 1, 2 and 3 as each file finishes.
        ProgressBar1.Maximum = ListBoxSchedules.SelectedItems.Count
        ProgressBar1.Value = 0
        ProgressBar1.Refresh()

        ' Receives the 1-based position of the last slash in the model path; it stays 0 when the
        ' path has no slash, for example an empty PathName, which sends the export to the
        ' Documents fallback.
        Dim FileBasePath As Integer = 0

        Dim PreferredFilePath As String = ""

        Dim MyDefaultPath As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments)
        ' Fallback folder under the user's Documents, created up front so later fallbacks and the
        ' dialog point at an existing directory.
        Dim NewMyFileAddress As String = MyDefaultPath & "\BradeRia Files\"
        My.Computer.FileSystem.CreateDirectory(NewMyFileAddress)

        If UseProjectPathCheckBox.Checked Then

            'use fallback path if the path is not available in the model.
            Dim CurrentPath As String = Nothing
            ' For a workshared model, the central model's path is preferred, so exports land
            ' beside the central file.
            If MyDoc.IsWorkshared Then
                If MyDoc.GetWorksharingCentralModelPath IsNot Nothing Then
                    CurrentPath = ModelPathUtils.ConvertModelPathToUserVisiblePath(MyDoc.GetWorksharingCentralModelPath)
                End If
            Else
            End If
            Dim ModelPathName As String = MyDoc.PathName 'We set the default to point to the project file location
            Dim UsePath As String
            ' In VB an empty string equals Nothing here, so an empty central path also falls back
            ' to the document's own PathName.
            If CurrentPath <> Nothing Then
                UsePath = CurrentPath
            Else
                UsePath = ModelPathName
            End If
            Dim VIndex As Integer
            ' Scans every character so FileBasePath ends at the last separator of either kind;
            ' C:\Jobs\A\model.rvt gives 10, and Mid(UsePath, 1, 10) yields C:\Jobs\A\ with its
            ' trailing backslash.
            For VIndex = 1 To Len(UsePath)
                If Mid(UsePath, VIndex, 1) = "\" Or Mid(UsePath, VIndex, 1) = "/" Then

                    FileBasePath = VIndex
                End If

            Next

            Dim ModelFilePath As String = ""
            Dim ModelPureFilePath As String = ""

            If FileBasePath > 0 Then
                'Set path to model file location
                ModelFilePath = Mid(UsePath, 1, FileBasePath)

            Else
                ModelFilePath = NewMyFileAddress
            End If

            ' The subfolder is appended to whichever base was chosen, so the Documents fallback
            ' also gets an Excel Exports folder inside it.
            ModelPureFilePath = ModelFilePath & "Excel Exports\"
            'This part should replace all of the popup to find or create the target path.
            Try
                ' Creation errors are swallowed; the Exists check below then decides whether the
                ' start folder becomes the subfolder or stays at the base folder.
                My.Computer.FileSystem.CreateDirectory(ModelPureFilePath)

            Catch ex As Exception
                Dim DummyAwnser As String = ""

            End Try
            If System.IO.Directory.Exists(ModelPureFilePath) = True Then
                'We're in!
                ModelFilePath = ModelPureFilePath

            Else

            End If
            PreferredFilePath = ModelFilePath

        Else
            ' Without the project-path option, the folder of the last exported file is reused,
            ' otherwise the Documents subfolder.
            If LastUsedExportFilePath <> "" Then
                PreferredFilePath = ExtractFolderFromPath(LastUsedExportFilePath)
            Else
                PreferredFilePath = NewMyFileAddress
            End If

        End If

        ' An OpenFileDialog serves as a folder picker. The placeholder name need not exist, since
        ' CheckFileExists and ValidateNames are off, and the filter matches no real files, so the
        ' user just accepts the folder being browsed.
        Dim diag1 As New OpenFileDialog
        diag1.InitialDirectory = PreferredFilePath
        diag1.CheckPathExists = True
        diag1.ShowReadOnly = False
        diag1.ReadOnlyChecked = True
        diag1.CheckFileExists = False
        diag1.ValidateNames = False
        diag1.FileName = "[CURRENT FOLDER]" 'Default to pick a folder only
        diag1.Filter = "Folders Only|Folders" 'This and the line below is another trick to get open file dialog to only let the user pick a folder.
        diag1.Title = "Choose location to save all files."
        Dim Result As DialogResult
        ' If ShowDialog throws, Result keeps its default value, which is not OK, so nothing is
        ' exported and only the error list and cleanup below run.
        Try
            Result = diag1.ShowDialog()
        Catch ex As Exception
            MsgBox("Autodesk Revit Version .Net Framework is not compatible with .NET framework required for browsing files on BIM360.  Autodesk fixed this in Revit 2019 and later.", MsgBoxStyle.OkOnly, ".NET Framework Mismatch")


        End Try

        ' The chosen folder, with a trailing backslash. Me.MyFilePath holds the full .csv path
        ' per schedule.
        Dim ExportFolderPath As String = ""
        If Result = DialogResult.OK Then
            'Set the file path with file name
            Dim inf As New IO.FileInfo(diag1.FileName)
            Dim myDir As IO.DirectoryInfo = inf.Directory
            ExportFolderPath = myDir.FullName
            If ExportFolderPath <> "" Then
                ' A trailing backslash is added so schedule names can be appended directly; a
                ' drive root such as C:\ already has one.
                If Microsoft.VisualBasic.Right(ExportFolderPath, 1) <> "\" Then
                    ExportFolderPath = ExportFolderPath & "\"
                End If

            Else
                MsgBox("No path specified.", MsgBoxStyle.OkOnly, "No Path Specified.")
                Exit Sub
            End If
            'Now I should do a thing
            Dim SelectedSchedule As ViewSchedule = Nothing
            Dim CounterIntiger As Int32 = 0
            ' Each entry is a schedule name, matched exactly and case-sensitively against every
            ' ViewSchedule, with the first match used.
            For Each ChosenSchedule As String In ListBoxSchedules.SelectedItems
                CounterIntiger += 1
                SelectedSchedule = Nothing
                Dim MySchedFieldNames As IList(Of String) = New List(Of String)

                'Collect fields from schedule.
                Dim collector24 As New FilteredElementCollector(Me.MyDoc)
                Dim filter4 As New ElementClassFilter(GetType(ViewSchedule))
                Dim ScheduleSheets As ICollection(Of Element) = collector24.WherePasses(filter4).ToElements
                For Each SchedItem As Element In ScheduleSheets
                    Dim TestItem As ViewSchedule = TryCast(SchedItem, ViewSchedule)

                    If ChosenSchedule = TestItem.Name Then
                        SelectedSchedule = TestItem
                        Exit For
                    End If
                Next
                If SelectedSchedule IsNot Nothing Then
                    Dim UnidentifiedFieldList As String = ""

                    ' Fields are read in display order, and names come from each field's
                    ' SchedulableField. Repeats are dropped, so two columns showing one parameter
                    ' give a single export column.
                    Dim ScheduleFieldOrder As IList(Of ScheduleFieldId) = SelectedSchedule.Definition.GetFieldOrder
                    For Each ScheduleItem As ScheduleFieldId In ScheduleFieldOrder
                        Dim ScheduleField As ScheduleField = SelectedSchedule.Definition.GetField(ScheduleItem)
                        ' Fields without a schedulable field, or whose lookup throws, are gathered
                        ' by display name into UnidentifiedFieldList instead of becoming columns.
                        Try
                            Dim MySchedField As ScheduleField = SelectedSchedule.Definition.GetField(ScheduleItem)
                            Dim MyScheduleFieldString As String
                            If MySchedField.HasSchedulableField Then

                                MyScheduleFieldString = MySchedField.GetSchedulableField.GetName(Me.MyDoc)
                                If MySchedFieldNames.Contains(MyScheduleFieldString) = False Then
                                    MySchedFieldNames.Add(MyScheduleFieldString)
                                End If

                            Else
                                If UnidentifiedFieldList = "" Then
                                    UnidentifiedFieldList = ScheduleField.GetName
                                Else
                                    UnidentifiedFieldList = UnidentifiedFieldList & ", " & ScheduleField.GetName
                                End If
                            End If
                        Catch ex As Exception
                            If UnidentifiedFieldList = "" Then
                                UnidentifiedFieldList = ScheduleField.GetName
                            Else
                                UnidentifiedFieldList = UnidentifiedFieldList & ", " & ScheduleField.GetName
                            End If

                        End Try
                    Next

                    Dim FilteredElementsCollector As FilteredElementCollector
                    ' The shared list is emptied for each schedule so each file holds only that
                    ' schedule's elements.
                    ElementsToModifyList.Clear()
                    If SelectedSchedule IsNot Nothing Then
                        Try

                            ' A collector scoped to the schedule view returns just the elements
                            ' that schedule shows.
                            FilteredElementsCollector = New FilteredElementCollector(Me.MyDoc, SelectedSchedule.Id)

                            Dim getSchedElements As ICollection(Of Element) = FilteredElementsCollector.ToElements
                            Dim CheckForVeryFirstElement As Boolean = False

                            For Each SchedItem As Element In getSchedElements
                                CheckForVeryFirstElement = False
                                Try
                                    If SchedItem.Category IsNot Nothing Then


                                        ' Elements whose category id is -2001352 are left out of
                                        ' the file; an element whose Category access throws is
                                        ' kept.
                                        If SchedItem.Category.Id.IntegerValue = -2001352 Then

                                            CheckForVeryFirstElement = True
                                        End If
                                    End If
                                Catch ex As Exception
                                    Dim MessageBoxInfo As String = ""
                                End Try

                                If CheckForVeryFirstElement = True Then
                                Else
                                    ElementsToModifyList.Add(SchedItem)
                                End If
                            Next

                        Catch ex As Exception
                            ' A read failure only reports; the schedule still gets a file built
                            ' from whatever elements were gathered before the error.
                            MsgBox("Error reading schedule: " & ChosenSchedule & vbCrLf & ex.Message, MsgBoxStyle.OkOnly, "Schedule Error")

                        End Try
                    Else
                        MsgBox("Unable to load schedule: " & ChosenSchedule, MsgBoxStyle.OkOnly, "Schedule not found.")

                        Continue For
                    End If
                    'Now I need to get a list of fields.
                    '
                    If UnidentifiedFieldList <> "" Then
                    End If
                Else
                    MsgBox("Unable to load schedule: " & ChosenSchedule, MsgBoxStyle.OkOnly, "Schedule not found.")
                    Continue For
                End If
                'Now that I have the file path ready, I should run my code.
                Me.MyFilePath = ExportFolderPath & ChosenSchedule & ".csv"
                ' Kept so the next run without the project-path option starts in this folder.
                LastUsedExportFilePath = Me.MyFilePath

                Dim HasLogicFilter As Boolean = False

                ' Field names pass through ListBoxParamsToExport into EditingArray, which fixes
                ' the order of header and data columns.
                ListBoxParamsToExport.Items.Clear()

                For Each Item As String In MySchedFieldNames
                    ListBoxParamsToExport.Items.Add(Item)
                Next
                Try
                    'Expected export order is ElementID,FamilyName,TypeName,ParameterName
                    'Sorted by ElementID
                    Me.ParameterNameToMatch1 = "ElementID"
                    Me.ParameterNameToMatch2 = ""
                    Dim EditingArray As New List(Of String)
                    If ListBoxParamsToExport.Items.Count > 0 Then

                        Try
                            For Each Item In ListBoxParamsToExport.Items
                                EditingArray.Add(Item)
                            Next
                        Catch ex As Exception
                            Dim DgbString As String = ""
                        End Try

                    End If
                    Dim ArrayCounterInteger As Int32 = 0

                    ' ParameterNamesToWrite is resized one slot per field, giving indices 0 to
                    ' field count minus 1 in EditingArray order.
                    For Each Item In EditingArray
                        ReDim Preserve ParameterNamesToWrite(0 To ArrayCounterInteger)
                        ParameterNamesToWrite(ArrayCounterInteger) = Item
                        ArrayCounterInteger = ArrayCounterInteger + 1
                    Next

                    Dim CategoryNameToWrite As String = ""
                    Dim FamilyNameToWrite As String = ""
                    Dim TypeNameToWrite As String = ""
                    Dim ParameterValueToWrite As String = ""

                    Dim collector As New FilteredElementCollector(Me.MyDoc)
                    Dim filter As New ElementCategoryFilter(BuiltInCategory.OST_Sheets)
                    Dim filter2 As New ElementClassFilter(GetType(ElementType), True)

                    Dim filter3 As LogicalAndFilter = New LogicalAndFilter(filter, filter2)
                    ' Sheets are cached on the form; the inverted class filter drops element
                    ' types, so only sheet instances remain.
                    Me.GlobalSheetElementResult = collector.WherePasses(filter3).ToElements

                    ' This sizes the array as one row per element and fields + 2 columns, matching
                    ' the two fixed header columns plus one per field. For example, 3 fields give
                    ' columns 0 to 4. The array returned by the next call then replaces it, so the
                    ' writer follows that array's bounds, or the counted rows for one per type.
                    ReDim MyTransferArray(0 To ElementsToModifyList.Count - 1, 0 To (EditingArray.Count + 1))
                    MyTransferArray = TransferElementSetToParameterArray(ElementsToModifyList)


                    Dim CountRows As Int32 = 0
                    'Run this loop once for each instance value.  

                    If ExportOneInstancePerTypeCheckBox.Checked Then
                        ' In one-per-type mode, rows are counted up to the first row whose first
                        ' cell is Nothing, so unused trailing rows are not written. For example,
                        ' if rows 0 to 3 are filled and row 4 is empty, CountRows is 4.
                        For Index As Int32 = 0 To MyTransferArray.GetLength(0) - 1
                            If MyTransferArray(Index, 0) Is Nothing Then

                                Exit For
                            End If
                            CountRows = CountRows + 1
                        Next
                    Else
                        CountRows = ElementsToModifyList.Count
                    End If


' Retry point: choosing OK in the write-error prompt jumps back here and rewrites the whole file
' from the start.
NewSave1:
                    Dim outFile As StreamWriter = Nothing
                    Try

                        'Write the .csv file.  
                        Dim MyCSVFile As String = ""
                        Dim TextLine As String
                        ' The writer replaces any existing file of the same name.
                        outFile = New StreamWriter(Me.MyFilePath)

                        'Write the header file
                        TextLine = Chr(34) & "ElementID" & Chr(34) & "," & Chr(34) & "Linked Model Path" & Chr(34)
                        For Each MyHeader In EditingArray
                            TextLine = TextLine & "," & Chr(34) & MyHeader & Chr(34)
                        Next
                        outFile.WriteLine(TextLine)

                        ' The last row is CountRows - 1 in one-per-type mode, otherwise the
                        ' array's own upper bound; a cell holding Nothing is written as an empty
                        ' quoted value.
                        For Index As Integer = MyTransferArray.GetLowerBound(0) To If(ExportOneInstancePerTypeCheckBox.Checked, CountRows - 1, MyTransferArray.GetUpperBound(0))
                            'Loop through all columns.  
                            For Index2 = MyTransferArray.GetLowerBound(1) To MyTransferArray.GetUpperBound(1)

                                Dim ValueToWrite As String = ""
                                If MyTransferArray(Index, Index2) IsNot Nothing Then

                                    ValueToWrite = MyTransferArray(Index, Index2).ToString
                                End If

                                ' Every value is quoted with inner quotes doubled, so 6" Door
                                ' becomes "6"" Door"; the trailing comma is cut off when the line
                                ' is written.
                                MyCSVFile = MyCSVFile & Chr(34) & ValueToWrite.Replace(Chr(34), Chr(34) & Chr(34)) & Chr(34) & ","
                            Next
                            'Now write the line to the file.
                            outFile.WriteLine(MyCSVFile.Substring(0, MyCSVFile.Length - 1))
                            MyCSVFile = ""

                        Next
                        outFile.Flush()
                        outFile.Close()

                    Catch ex As Exception
                        ' The writer is closed before prompting so the partial file is released
                        ' and a retry can open it again.
                        If outFile IsNot Nothing Then
                            Try
                                outFile.Close()
                            Catch
                            End Try
                        End If

                        Dim userResult As DialogResult = MessageBox.Show("Unable to write to .csv file.  Verify that the file is closed and in a folder you have write access to then click OK to continue." & vbCrLf & vbCrLf & "Error result: " & ex.Message, "File Not Accessible", MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)

                        ' OK retries through the label. Cancel resets the progress display and
                        ' leaves at once, skipping the folder opening, the error viewer and the
                        ' final cleanup.
                        If userResult = DialogResult.OK Then
                            GoTo NewSave1
                        Else
                            ExportingToCSV = False
                            ProgressBar1.Visible = False
                            ExcelCancelButton.Visible = False
                            ProgressBar1.Value = 0
                            ProgCurrent = 0
                            Me.Refresh()
                            Exit Sub
                        End If

                    End Try

                    ' Processes pending clicks so the cancel button can set HasCancelled between
                    ' files; a cancel stops after the current file, which is already written.
                    System.Windows.Forms.Application.DoEvents()
                    If HasCancelled Then
                        MsgBox("User Cancelled.", MsgBoxStyle.OkOnly, "User Cancelled")
                        HasCancelled = False
                        ProgressBar1.Visible = False
                        ExcelCancelButton.Visible = False
                        ProgressBar1.Value = 0
                        Me.Refresh()
                        Exit For
                    End If
                    ProgressBar1.Value = CounterIntiger

                    ProgCurrent = 0
                    Me.Refresh()

                Catch ex As Exception
                    ' Any other failure is reported for this schedule, and the loop goes on to the
                    ' next one.
                    MsgBox("Failed to write to file: " & Me.MyFilePath & vbCrLf & "Error: " & ex.ToString)
                End Try
            Next
            FinishedLabel.Visible = True

            ' The export folder is opened in the shell after the loop, including after a cancel.
            Try
                Dim MyProcessInfo As New ProcessStartInfo
                MyProcessInfo.UseShellExecute = True
                MyProcessInfo.FileName = ExportFolderPath
                Process.Start(MyProcessInfo)
            Catch ex As Exception
                MsgBox("Cannot open location: " & ExportFolderPath & vbCrLf & "Error: " & ex.ToString & vbCrLf & vbCrLf & "Try running the tool again while the file is not busy.")

            End Try
        End If
        'Also load the errors if any.
        Try
            ' The error viewer opens whenever InstanceErrorsList has entries, even when the dialog
            ' was not confirmed.
            If InstanceErrorsList.Count > 0 Then
                Dim ErrorDialog As New ErrorViewer
                For Each Item As String In InstanceErrorsList
                    ErrorDialog.CircuitsListBox.Items.Add(Item)

                Next
                ErrorDialog.ShowDialog()
            End If

        Catch ex As Exception
            MsgBox("Unable to display list of errors.")

        End Try

        'Cleanup and exit.
        ElementsToModifyList.Clear()
        ListBoxParamsToExport.Items.Clear()
        ExcelCancelButton.Visible = False
        ProgressBar1.Visible = False
        ProgressBar1.Refresh()
        Me.Refresh()
        ExportingToCSV = False

    End Sub


    ''' <summary>
    ''' Refreshes only when this option becomes checked, since CheckedChanged also fires when it is
    ''' cleared.
    ''' </summary>
    Private Sub RadioButton_CurrentView_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton_CurrentView.CheckedChanged
        If RadioButton_CurrentView.Checked = True Then
            Me.RefreshItemList()
        End If
    End Sub

    ''' <summary>
    ''' Opens the online user guide in the default browser; a failure shows a message instead.
    ''' </summary>
    Private Sub ViewUserGuideButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewUserGuideButton.Click
        Try

            System.Diagnostics.Process.Start("http://www.projects.example/Revit_To_Excel_and_Shared_Parameters_Tools_Documentation.html")
        Catch ex As Exception
            MsgBox("Unable to open documentation.  Please go to www.projects.example and click on the documentation tab.", MsgBoxStyle.OkOnly, "Web error")
        End Try

    End Sub

    ''' <summary>
    ''' Collects every element shown by the chosen schedules into ElementsToModifyList, makes them
    ''' the Revit selection, and switches the form to the selected-items option with the All Items
    ''' preset.
    ''' </summary>
    Private Sub UseScheduledElementsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseScheduledElementsButton.Click
        'Use Scheduled Elements as Selection
        'Load schedule, get elements, set selection.
        Dim MyFilePath As String = ""
        If MyDoc.IsWorkshared Then
            If MyDoc.GetWorksharingCentralModelPath IsNot Nothing Then
                MyFilePath = ModelPathUtils.ConvertModelPathToUserVisiblePath(MyDoc.GetWorksharingCentralModelPath)
            End If
        Else
        End If
        If MyFilePath = Nothing Then
            MyFilePath = MyDoc.PathName 'We set the default to point to the project file location
        End If
        Me.LinkedElementsToModify.Clear()

        ' Re-reads the active document so the selection goes to the document currently open in the
        ' UI.
        Me.MyApp = Me.RevitData.Application
        Me.MyDoc = MyApp.ActiveUIDocument.Document
        Dim MyUIAppDoc As Autodesk.Revit.UI.UIDocument = MyApp.ActiveUIDocument
        Dim AddSelect As ICollection(Of ElementId) = New List(Of ElementId)
        ' The transaction is committed after the loop, including when no schedule was selected.
        Dim SelTrans As New Transaction(MyDoc, "Set Selection")
        SelTrans.Start()
        Dim X As Integer = 0
        Dim ZZ(0 To 10000) As String
        Dim counter As Integer = 0
        Dim SelectedSchedule As ViewSchedule = Nothing
        If ListBoxSchedules.SelectedIndex <> -1 Then
            'Load schedule, get elements, set selection.
            ElementsToModifyList.Clear()

            For Each ChosenSchedule As String In ListBoxSchedules.SelectedItems
                SelectedSchedule = Nothing
                Dim collector24 As New FilteredElementCollector(Me.MyDoc)
                Dim filter4 As New ElementClassFilter(GetType(ViewSchedule))
                Dim ScheduleSheets As ICollection(Of Element) = collector24.WherePasses(filter4).ToElements
                For Each SchedItem As Element In ScheduleSheets
                    Dim TestItem As ViewSchedule = TryCast(SchedItem, ViewSchedule)
                    ' Unlike the export, schedules whose name contains <revision are skipped, and
                    ' names match case-insensitively.
                    If TestItem.Name.ToLower.Contains("<revision") Then
                        Continue For
                    End If

                    If ChosenSchedule.ToLower = TestItem.Name.ToLower Then
                        SelectedSchedule = TestItem
                        Exit For
                    End If
                Next

                If SelectedSchedule IsNot Nothing Then
                    Dim FilteredElementsCollector As FilteredElementCollector
                    Try
                        FilteredElementsCollector = New FilteredElementCollector(Me.MyDoc, SelectedSchedule.Id)

                        Dim getSchedElements As ICollection(Of Element) = FilteredElementsCollector.ToElements
                        Dim CheckForVeryFirstElement As Boolean = False

                        For Each SchedItem As Element In getSchedElements
                            CheckForVeryFirstElement = False
                            Try
                                If SchedItem.Category IsNot Nothing Then
                                    ' Same category exclusion as the export; excluded elements are
                                    ' neither collected nor selected.
                                    If SchedItem.Category.Id.IntegerValue = -2001352 Then
                                        CheckForVeryFirstElement = True

                                    End If

                                End If

                            Catch ex As Exception
                                Dim MessageBoxInfo As String = ""
                            End Try

                            If CheckForVeryFirstElement = True Then
                            Else
                                ElementsToModifyList.Add(SchedItem)
                                AddSelect.Add(SchedItem.Id)
                            End If

                        Next

                    Catch ex As Exception
                        MsgBox("Error reading schedule: " & ChosenSchedule & vbCrLf & ex.Message, MsgBoxStyle.OkOnly, "Schedule Error")
                    End Try
                Else
                    MsgBox("Unable to load schedule.", MsgBoxStyle.OkOnly, "Schedule not found.")
                End If
            Next
            'At this point, we should have collected all of our elements.
            MyUIAppDoc.Selection.SetElementIds(AddSelect)

            ' DontRunRefresh is raised around these control changes, and a single RefreshItemList
            ' call follows the commit.
            DontRunRefresh = True
            Me.RadioButton_selecteditemsonly.Checked = True
            PresetsRadioButton.Checked = True
            Me.PresetsComboBox.Text = "All Items"
            DontRunRefresh = False

        Else
            MsgBox("Select a schedule", MsgBoxStyle.OkOnly, "Select Schedule")
        End If

        SelTrans.Commit()
        Me.RefreshItemList()
        MsgBox("Done setting selection.", MsgBoxStyle.OkOnly, "Use Scheduled Elements as Selection Set")
    End Sub

    Private Sub ParamListSearchTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ParamListSearchTextBox.TextChanged
        ' Filtering is a case-insensitive substring match, and an empty search restores the full
        ' cached list.
        ListBoxParams.Items.Clear()
        If ListOfParamsForUse Is Nothing Then
            Exit Sub
        End If
        If ParamListSearchTextBox.Text = "" Then
            ListBoxParams.Items.AddRange(ListOfParamsForUse)
        Else
            For Each Item As String In ListOfParamsForUse
                If Item.ToLower.Contains(ParamListSearchTextBox.Text.ToLower) Then
                    ListBoxParams.Items.Add(Item)
                End If

            Next
        End If
    End Sub

End Class
