' Exports each schedule selected in ListBoxSchedules to its own .xlsx workbook in one folder the
' user picks. A starting folder is chosen first, and an OpenFileDialog is then used as a folder
' picker. For each schedule name, the matching ViewSchedule is found and its schedulable field
' names are collected. The elements visible in that schedule are gathered, and a workbook is built
' through SetupTemplateFromParameters. Headers go in row 6 and element values from row 7, and the
' "ParameterValueList" name and "Table1" are refitted before saving. The work passes through
' shared form fields (MyFilePath, mExcelApplication, mExcelWorkbook, mExcelWorksheet,
' ElementsToModifyList, ParameterNamesToWrite, HasCancelled), so these must be set in this order
' for each schedule.
Imports System.IO
Imports Microsoft.Office.Interop
Imports System
Imports System.Windows.Forms
Imports System.Resources
Imports Excel = Microsoft.Office.Interop.Excel
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports DB = Autodesk.Revit.DB
Imports UI = Autodesk.Revit.UI
Imports Autodesk.Revit.Exceptions
Imports System.Math
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.Architecture
Imports System.Reflection
Imports System.Collections
Imports System.Collections.Generic
Imports Autodesk.Revit.UI.Selection
Imports System.ComponentModel
Imports Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices
Imports Excel2 = Microsoft.Office.Interop.Excel


Partial Public Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form

    Private Sub ExportMultipleSchedulesToExcel()
        'First ask user for the folder in which to save all these files.
        ExcelCancelButton.Visible = True
        HasCancelled = False
        ProgressBar1.Visible = True
        ' The bar counts whole schedules, and its value is set to the running counter after each
        ' workbook is saved.
        ProgressBar1.Maximum = ListBoxSchedules.SelectedItems.Count
        ProgressBar1.Value = 0
        ProgressBar1.Refresh()
        Dim TempFolderPath As String = ""
        Dim DefaultLocation As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        ' A fallback folder under My Documents, created up front so the dialog always has an
        ' existing folder to open in.
        Dim SaveLocation As String = DefaultLocation & "\BradeRia Files\"
        My.Computer.FileSystem.CreateDirectory(SaveLocation)
        Dim InitialPath As String
        Dim ModelPath As String
        Dim RVTPath As String
        Dim ModelDir As String
        If UseProjectPathCheckBox.Checked = True Then
            'Using the Revit file's path
            If MyDoc.IsWorkshared Then
                ' For a workshared model the central model's user-visible path is preferred, so
                ' exports land beside the central file rather than the local copy.
                If Not MyDoc.GetWorksharingCentralModelPath Is Nothing Then
                    ModelPath = ModelPathUtils.ConvertModelPathToUserVisiblePath(MyDoc.GetWorksharingCentralModelPath)
                End If
            End If

            RVTPath = MyDoc.PathName
            ' Comparing a String to Nothing in VB also matches "", so this is true only when a
            ' central path was actually found.
            If ModelPath = Nothing = False Then
                ModelDir = ModelPath
            Else
                ModelDir = RVTPath
            End If

            Dim LenPath As Integer = Len(ModelDir)
            Dim i As Integer
            Dim SlashIndex As Integer
            ' Finds the last slash of either kind, 1-based. For "C:\Proj\Model.rvt" SlashIndex
            ' ends at 8, giving InitialPath "C:\Proj\". An unsaved model has an empty PathName, so
            ' no slash is found and SaveLocation is used instead.
            For i = 1 To LenPath
                If Mid(ModelDir, i, 1) = "\" Or Mid(ModelDir, i, 1) = "/" Then
                    SlashIndex = i
                End If
            Next
            InitialPath = ""
            Dim MidLeft As String = ""
            If SlashIndex > 0 Then
                InitialPath = Mid(ModelDir, 1, SlashIndex)
            Else
                InitialPath = SaveLocation
            End If
            Dim ExportPath As String = InitialPath & "Excel Exports\"
            ' A failure to create the folder is ignored here, because the Directory.Exists check
            ' below decides whether InitialPath switches to it.
            Try
                My.Computer.FileSystem.CreateDirectory(ExportPath)
            Catch ex As Exception
                Dim TestString As String = ""
            End Try
            If Directory.Exists(ExportPath) Then
                InitialPath = ExportPath
            End If
        Else
            ' LastUsedExportFilePath holds the last workbook written (set further down), so a
            ' later run opens the dialog in that workbook's folder.
            If LastUsedExportFilePath <> "" Then
                InitialPath = ExtractFolderFromPath(LastUsedExportFilePath)
            Else
                InitialPath = SaveLocation
            End If
        End If
        ' An OpenFileDialog works as a folder picker here. With CheckFileExists and ValidateNames
        ' off, the placeholder name "[CURRENT FOLDER]" can be accepted, and only its directory
        ' part is used afterwards.
        Dim SaveDialog As New OpenFileDialog
        SaveDialog.InitialDirectory = InitialPath
        SaveDialog.CheckPathExists = True
        SaveDialog.ShowReadOnly = False
        SaveDialog.ReadOnlyChecked = True
        SaveDialog.CheckFileExists = False
        SaveDialog.ValidateNames = False
        SaveDialog.FileName = "[CURRENT FOLDER]"
        SaveDialog.Filter = "Folders Only|Folders"
        SaveDialog.Title = "Choose location to save all files."
        Dim SaveResult As DialogResult
        Try
            ' If the dialog throws, SaveResult keeps its default value, which is not OK, so
            ' nothing is exported but the cleanup at the end still runs.
            SaveResult = SaveDialog.ShowDialog
        Catch ex As Exception
            MsgBox("Autodesk Revit Version .Net Framework is not compatible with .NET framework required for browsing files on BIM360.  Autodesk fixed this in Revit 2019 and later.", MsgBoxStyle.OkOnly, ".NET Framework Mismatch")
        End Try
        If SaveResult = DialogResult.OK Then
            ' FileInfo.Directory strips the placeholder name, leaving the folder that was open in
            ' the dialog.
            Dim FileInfo As New System.IO.FileInfo(SaveDialog.FileName)
            Dim FolderInfo As DirectoryInfo = FileInfo.Directory
            TempFolderPath = FolderInfo.FullName
            If TempFolderPath <> "" Then
                ' Guarantees a trailing backslash so that the schedule name can be appended
                ' directly to form the file path.
                If Strings.Right(TempFolderPath, 1) = "\" = False Then
                    TempFolderPath = TempFolderPath & "\"
                End If
            Else
                MsgBox("No path specified.", MsgBoxStyle.OkOnly, "No Path Specified.")
                Exit Sub
            End If
            Dim mySchedule As DB.ViewSchedule = Nothing
            Dim counter As Integer = 0
            ' Each selected entry is a schedule name, and the first ViewSchedule in the document
            ' with exactly that name is used.
            For Each itm As String In ListBoxSchedules.SelectedItems
                counter = counter + 1
                mySchedule = Nothing
                Dim TemplateFieldList As IList(Of String) = New List(Of String)
                Dim myCollector As New DB.FilteredElementCollector(MyDoc)
                Dim allVS As ICollection(Of Element)
                Dim vsFilter As New ElementClassFilter(GetType(DB.ViewSchedule))
                allVS = myCollector.WherePasses(vsFilter).ToElements()
                Dim elem As Element
                For Each elem In allVS
                    Dim vs As DB.ViewSchedule = TryCast(elem, DB.ViewSchedule)
                    If itm = vs.Name Then
                        mySchedule = vs
                        Exit For
                    End If
                Next
                If mySchedule Is Nothing = False Then
                    Dim TestString As String = ""
                    ' Fields are walked in display order. Only fields backed by a schedulable
                    ' parameter add their name to the export list, each name once. Other fields,
                    ' and fields whose lookup throws, are left out.
                    Dim fields As IList(Of DB.ScheduleFieldId) = mySchedule.Definition.GetFieldOrder
                    For Each fieldId As DB.ScheduleFieldId In fields
                        Dim field As DB.ScheduleField = mySchedule.Definition.GetField(fieldId)
                        Try
                            Dim testField As DB.ScheduleField = mySchedule.Definition.GetField(fieldId)
                            If testField.HasSchedulableField Then
                                Dim paramName As String = testField.GetSchedulableField.GetName(MyDoc)
                                If TemplateFieldList.Contains(paramName) = False Then
                                    TemplateFieldList.Add(paramName)
                                End If
                            Else
                                If TestString = "" Then
                                    TestString = field.GetName
                                Else
                                    TestString = TestString & ", " & field.GetName
                                End If
                            End If
                        Catch ex As Exception
                            If TestString = "" Then
                                TestString = field.GetName
                            Else
                                TestString = TestString & ", " & field.GetName
                            End If
                        End Try
                    Next

                    ElementsToModifyList.Clear()
                    If mySchedule Is Nothing = False Then
                        Try
                            ' A collector scoped to the schedule's view Id returns the elements
                            ' that schedule shows.
                            Dim collector As New DB.FilteredElementCollector(MyDoc, mySchedule.Id)
                            Dim TestCollector As ICollection(Of Element)
                            TestCollector = collector.ToElements()
                            Dim HasGlobal As Boolean = False
                            For Each myElement As Element In TestCollector
                                HasGlobal = False
                                Try
                                    If myElement.Category Is Nothing = False Then
                                        ' Elements whose category Id equals this fixed value are
                                        ' left out of ElementsToModifyList, and so are not
                                        ' exported. An element whose category cannot be read is
                                        ' kept.
                                        If myElement.Category.Id.IntegerValue = -2001352 Then
                                            HasGlobal = True
                                        End If
                                    End If
                                Catch ex As Exception
                                    Dim TestString2 As String = ""
                                End Try
                                If HasGlobal = False Then
                                    ElementsToModifyList.Add(myElement)
                                End If

                            Next
                        Catch ex As Exception
                            MsgBox("Error reading schedule: " & itm & vbCrLf & ex.Message, MsgBoxStyle.OkOnly, "Schedule Error")
                        End Try
                    Else
                        MsgBox("Unable to load schedule: " & itm, MsgBoxStyle.OkOnly, "Schedule not found.")
                        Continue For
                    End If
                Else
                    MsgBox("Unable to load schedule: " & itm, MsgBoxStyle.OkOnly, "Schedule not found.")
                    Continue For
                End If
                ' The workbook is named after the schedule, and an existing file of that name in
                ' the chosen folder is the one the following steps open.
                MyFilePath = TempFolderPath & itm & ".xlsx"
                LastUsedExportFilePath = MyFilePath
                Dim ExcelSetupSuccess As Boolean = False
                ' The list box is refilled with this schedule's field names just before
                ' SetupTemplateFromParameters runs, so it never holds names left over from the
                ' previous schedule.
                ListBoxParamsToExport.Items.Clear()
                For Each Element As String In TemplateFieldList
                    ListBoxParamsToExport.Items.Add(Element)
                Next
                ExcelSetupSuccess = SetupTemplateFromParameters(itm)
                If ExcelSetupSuccess = False Then
                    ' Returning here ends the whole batch, not just this schedule, and skips the
                    ' list and progress-bar reset at the end of the method.
                    Exit Sub
                End If

                If File.Exists(MyFilePath) = False Then
                    MsgBox("File not found: " & MyFilePath, MsgBoxStyle.OkOnly, "File Not Found")
                    Exit Sub
                End If
                DebugID = "RFT2"
                If mExcelWorksheet Is Nothing Then
                    MsgBox("Process Cancelled.", MsgBoxStyle.OkOnly, "Excel Initialization Failed")
                    Exit Sub
                End If
                DebugID = "RFT3"

                ReadXLToArray(False)
                Try
                    ' Row 6 is the header row: A6 and B6 name the two match parameters, and data
                    ' rows begin at row 7.
                    mExcelWorksheet.Range("A" & CStr(6)).Value = ParameterNameToMatch1
                    mExcelWorksheet.Range("B" & CStr(6)).Value = ParameterNameToMatch2

                Catch ex As Exception
                    Dim TestString As String = ""
                End Try
                If RadioButtonExistingFile.Checked Then
                    Dim ColCounter As Integer = 0
                    Dim LiteralColumnLetter As String
                    Try
                        ' Parameter headers start in column 3 (C). With four names in
                        ' ParameterNamesToWrite they fill C6 through F6.
                        LiteralColumnLetter = ColumnLetter(ColCounter + 3)
                        For Each IsParamStorage As String In ParameterNamesToWrite
                            mExcelWorksheet.Range(LiteralColumnLetter & CStr(6)).Value = IsParamStorage
                            ColCounter = ColCounter + 1
                            LiteralColumnLetter = ColumnLetter(ColCounter + 3)
                        Next
                    Catch ex As Exception
                        Dim TestString As String = ""
                    End Try
                End If
                Try
                    ' Excel is minimised and the form reactivated so that the form stays in front
                    ' while the batch runs.
                    mExcelApplication.WindowState = XlWindowState.xlMinimized
                Catch ex As Exception
                    Dim TestString As String = ""
                End Try
                Activate()

                Try
                    ' Dir returns an empty string when no file matches the path.
                    If Dir(MyFilePath) = "" Then
                        MsgBox("Failed to find Excel File: " & MyFilePath & "." & vbCrLf & "Try using the View/Edit button first.")
                        Exit Sub
                    End If

                    Dim ColumnLetter1 As String = ""
                    Dim Address1 As String = ""
                    Dim Address2 As String = ""
                    Dim CellRangeString As String = ""
                    Dim NumberOfParams As Integer = 0

                    ' Alerts are turned off so Excel prompts do not stop the automated clear,
                    ' rename and save steps.
                    mExcelApplication.DisplayAlerts = False
                    Dim mTempRange As Excel.Range
                    Dim TempSheetIndex As Integer
                    ' The existing "ParameterValueList" range is located on whichever sheet it
                    ' refers to and cleared, so rows from an earlier, longer export are not left
                    ' below the new data.
                    For Each TempName As Excel.Name In mExcelWorkbook.Names
                        If TempName.Name = "ParameterValueList" Then
                            TempSheetIndex = TempName.RefersToRange.Worksheet.Index
                            mTempRange = mExcelWorkbook.Worksheets(TempSheetIndex).Range(TempName.RefersTo)
                            Exit For
                        End If
                    Next

                    If mTempRange Is Nothing = False Then mTempRange.ClearContents()
                    Dim collector As New DB.FilteredElementCollector(MyDoc)
                    Dim SheetFilter As New DB.ElementCategoryFilter(DB.BuiltInCategory.OST_Sheets)
                    ' Apply typefilter
                    Dim FilterClass As New DB.ElementClassFilter(GetType(DB.ElementType), True)
                    ' Construct logical and filter with category and typefilters
                    Dim AndFilter As New DB.LogicalAndFilter(SheetFilter, FilterClass)
                    ' Apply and filter to the collector
                    GlobalSheetElementResult = collector.WherePasses(AndFilter).ToElements()
                    ' The column layout is two match-value columns plus one per parameter: bounds
                    ' 0 To Length+1 give Length+2 columns. The array returned by
                    ' TransferElementSetToParameterArray then replaces it.
                    ReDim MyTransferArray(0 To ElementsToModifyList.Count - 1, 0 To ParameterNamesToWrite.Length + 1)
                    MyTransferArray = TransferElementSetToParameterArray(ElementsToModifyList)
                    Dim NumberOfInstancesToExport As Integer = 0
                    ' In one-instance-per-type mode, the row count is the number of leading rows
                    ' whose first cell is filled, ending at the first empty one. For example, if 4
                    ' of 10 rows come back filled, 4 rows are exported. Otherwise every collected
                    ' element counts.
                    If ExportOneInstancePerTypeCheckBox.Checked = True Then
                        For z As Integer = 0 To MyTransferArray.GetLength(0) - 1
                            If MyTransferArray(z, 0) Is Nothing Then
                                Exit For
                            Else
                                NumberOfInstancesToExport = NumberOfInstancesToExport + 1
                            End If
                        Next
                    Else
                        NumberOfInstancesToExport = ElementsToModifyList.Count
                    End If
                    Dim ColumnLetterLast As String
                    ' Writing the whole array in one Range assignment avoids a COM call per cell.
                    ' For 4 rows and 3 parameters the block is A7:E10.
                    Dim rg As Excel.Range = mExcelWorksheet.Range("A7")
                    rg = rg.Resize(NumberOfInstancesToExport, ParameterNamesToWrite.Length + 2)
                    rg.Value = MyTransferArray
                    Try
                        ' The name is deleted and re-added so that it covers exactly the new data
                        ' block (A7:E10 in the example above).
                        For Each TempName As Excel.Name In mExcelWorkbook.Names
                            If TempName.Name = "ParameterValueList" Then
                                TempName.Delete()
                                Exit For
                            End If
                        Next
                        ColumnLetterLast = ColumnLetter(ParameterNamesToWrite.Length + 2)
                        mExcelWorkbook.Names.Add("ParameterValueList", mExcelWorksheet.Range("A7:" & ColumnLetterLast & CStr(NumberOfInstancesToExport + 6)), True)
                        ' Table1 is resized from the header row, so in the example it spans
                        ' A6:E10, keeping headers and data in one table.
                        For Each mSmartTable As Excel.ListObject In mExcelWorksheet.ListObjects
                            If mSmartTable.Name = "Table1" Then
                                mSmartTable.Resize(mExcelWorksheet.Range("A6:" & ColumnLetterLast & CStr(NumberOfInstancesToExport + 6)))
                                Exit For
                            End If
                        Next
                    Catch ex As Exception
                        MsgBox(ex.Message)
                    End Try

                    ' Window visibility is stored with the workbook, so every window is made
                    ' visible before saving, falling back to a loop if indexing the first window
                    ' fails.
                    Try
                        mExcelWorkbook.Windows(1).Visible = True
                    Catch ex As Exception
                        Try
                            For Each mWindow As Excel.Window In mExcelWorkbook.Windows
                                mWindow.Visible = True
                            Next
                        Catch ex2 As Exception
                        End Try
                    End Try
                    Try
                        mExcelApplication.ScreenUpdating = True
                    Catch ex As Exception
                        Dim TestString As String = ""
                    End Try
                    mExcelWorkbook.Save()
                    mExcelWorkbook.Close()
                    ' DoEvents lets pending clicks, including the cancel button, be handled.
                    ' HasCancelled is therefore checked only between schedules, never in the
                    ' middle of one.
                    ProgressBar1.Value = counter
                    ProgressBar1.Refresh()
                    ProgCurrent = 0
                    Me.Refresh()
                    System.Windows.Forms.Application.DoEvents()
                    If HasCancelled = True Then
                        MsgBox("User Cancelled.", MsgBoxStyle.OkOnly, "User Cancelled")
                        HasCancelled = False
                        ProgressBar1.Visible = False
                        ExcelCancelButton.Visible = False
                        ProgressBar1.Value = 0
                        Me.Refresh()
                        ' Exit For skips the FinalizeExcel call at the bottom of the loop, so it
                        ' is called here on cancel.
                        FinalizeExcel()
                        Exit For
                    End If
                Catch ex As Exception
                    MsgBox("Failed to write to Excel file: " & MyFilePath & vbCrLf & "Error: " & ex.ToString)
                    ' Each clean-up step has its own Try, so a failed ScreenUpdating or Save still
                    ' lets Close run.
                    Try
                        mExcelApplication.ScreenUpdating = True
                    Catch ex2 As Exception
                    End Try
                    Try
                        mExcelWorkbook.Save()
                    Catch ex2 As Exception
                    End Try
                    Try
                        mExcelWorkbook.Close()
                    Catch ex2 As Exception
                    End Try
                End Try
                ' Runs after every schedule, whether it succeeded or failed, so each workbook's
                ' Excel session is finalised before the next template is set up.
                FinalizeExcel()
            Next
            ' Reached after a cancel too, because Exit For only leaves the loop. Shell execution
            ' on a folder path opens it in the file browser.
            FinishedLabel.Visible = True
            Try
                Dim myInfo As New System.Diagnostics.ProcessStartInfo()
                myInfo.UseShellExecute = True
                myInfo.FileName = TempFolderPath
                System.Diagnostics.Process.Start(myInfo)
            Catch ex As Exception
                MsgBox("Cannot open location: " & TempFolderPath & vbCrLf & "Error: " & ex.ToString & vbCrLf & vbCrLf & "Try running the tool again while the file is not busy.")
            End Try
        End If

        Try
            ' Errors gathered in InstanceErrorsList are shown together in one dialog once all
            ' schedules are done, even if no folder was chosen.
            If InstanceErrorsList.Count > 0 Then
                'Open the error list.  Otherwise you won't know about it.
                Dim ErrorForm As New ErrorViewer()
                For Each ErrorString As String In InstanceErrorsList
                    ErrorForm.CircuitsListBox.Items.Add(ErrorString)
                Next
                ErrorForm.ShowDialog()
            End If
        Catch ex As Exception
            MsgBox("Unable to display list of errors.")
        End Try
        ' Shared lists and progress controls are reset so that the next export or single-schedule
        ' action starts empty.
        ElementsToModifyList.Clear()
        ListBoxParamsToExport.Items.Clear()
        ExcelCancelButton.Visible = False
        ProgressBar1.Visible = False
        ProgressBar1.Refresh()
        Me.Refresh()
    End Sub

End Class
