' Lets the user choose a shared folder for project settings and stores it in the Revit project's
' information as an extensible-storage entity. Reads a per-model text list from the user's
' Documents folder, checks each listed Excel source's last write time against the entry's recorded
' update time, and shows the results in the grid with each row coloured by status. For a chosen
' list entry, it finds the named range in the workbook opened through the form's shared Excel
' instance and converts the range into drawing commands. That conversion runs either on this
' thread or through a background worker, which the form polls until a completion or cancel flag is
' set.
Imports System.ComponentModel
Imports System.Threading
Imports System.IO
Imports Autodesk.Revit.DB.ExtensibleStorage

Partial Public Class DraftXL
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Asks for a shared folder, first with the folder browser and, if that is cancelled, with a
    ''' file dialog used as a folder picker, then stores the path on the project and returns it.
    ''' When both dialogs are cancelled nothing is stored and the result is an empty string.
    ''' </summary>
    Private Function GetAndStoreUserSelectedProjectFilesPath(MyDoc As Autodesk.Revit.DB.Document) As String

        Dim strFileName As String = ""

        Dim fdFolderDialog As New FolderBrowserDialog()
        ' Cancel here is not an abort: it falls through to the OpenFileDialog branch below.
        fdFolderDialog.Description = "Press Cancel to use the alternate browser."
        Dim FolderDialogResult As DialogResult = fdFolderDialog.ShowDialog()

        If FolderDialogResult = Windows.Forms.DialogResult.OK Then
            strFileName = fdFolderDialog.SelectedPath


            'Begin storage of project information
            Dim tx1 As New Autodesk.Revit.DB.Transaction(MyDoc, "StoreProjectPath")

            ' Building the schema and calling SetEntity change the document, so they run inside
            ' this transaction, which is committed after the Try block whether or not it raised an
            ' error.
            tx1.Start()

            'TryCatch to prevent write errors.
            Try
                ' Both branches build the same schema with the same GUID, name, access levels and
                ' single string field, so either dialog path writes the same kind of entity.
                Dim mySchemaBuilder0 As Autodesk.Revit.DB.ExtensibleStorage.SchemaBuilder = New Autodesk.Revit.DB.ExtensibleStorage.SchemaBuilder(New Guid("DF0080CB-DA99-40DC-9415-E53F280AA1FD"))

                mySchemaBuilder0.SetReadAccessLevel(AccessLevel.Public)
                ' Anyone may read the stored path, but writing is limited to the vendor id set on
                ' the next line.
                mySchemaBuilder0.SetWriteAccessLevel(AccessLevel.Vendor)

                mySchemaBuilder0.SetVendorId("RUSH")

                Dim myFieldBuilder0 As Autodesk.Revit.DB.ExtensibleStorage.FieldBuilder
                myFieldBuilder0 = mySchemaBuilder0.AddSimpleField("RFSharedFilesPath", GetType(String))

                mySchemaBuilder0.SetSchemaName("RFProjects")

                Dim myVCSchema0 As Autodesk.Revit.DB.ExtensibleStorage.Schema
                myVCSchema0 = mySchemaBuilder0.Finish

                Dim myVCEntity0 As Autodesk.Revit.DB.ExtensibleStorage.Entity
                myVCEntity0 = New Autodesk.Revit.DB.ExtensibleStorage.Entity(myVCSchema0)

                Dim myVCField0 As Autodesk.Revit.DB.ExtensibleStorage.Field
                myVCField0 = myVCSchema0.GetField("RFSharedFilesPath")
                Dim userProfilePath As String = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
                If strFileName.StartsWith(userProfilePath) Then
                    strFileName = strFileName.Replace(userProfilePath, "%UserProfile%")
                End If
                myVCEntity0.Set(myVCField0, strFileName)
                ' SetEntity attaches the entity to the project information element, replacing any
                ' earlier entity of this schema there.
                MyDoc.ProjectInformation.SetEntity(myVCEntity0)
            Catch myException As Exception
                ' The error is reported and swallowed; the chosen folder is still returned to the
                ' caller.
                MsgBox("Unable to store path information.  If this is the first time running the tools, try restarting Revit to correct the issue.  If you continue to receive this message, contact support.", MsgBoxStyle.OkOnly, "Unable To Store")
            End Try

            tx1.Commit()

        Else

            ' With CheckFileExists and ValidateNames off, the user can accept the placeholder file
            ' name in any folder, and only that folder is kept.
            Dim fd As OpenFileDialog = New OpenFileDialog()

            fd.CheckPathExists = True
            fd.ShowReadOnly = False
            fd.ReadOnlyChecked = True
            fd.CheckFileExists = False
            fd.ValidateNames = False
            fd.FileName = "[CURRENT FOLDER]"
            fd.Filter = "Folders Only|Folders"
            fd.Title = "Set common folder path for storing project settings.  Choose one folder for all project users."

            Dim DialogResult As DialogResult

            DialogResult = fd.ShowDialog()

            If DialogResult = Windows.Forms.DialogResult.OK Then
                ' For e.g. D:\Shared\[CURRENT FOLDER], Directory is D:\Shared, and that full name
                ' becomes the stored path.
                Dim myfile As New FileInfo(fd.FileName)

                Dim FolderDI As DirectoryInfo
                FolderDI = myfile.Directory
                strFileName = FolderDI.FullName

                'Begin storage of project information
                Dim tx1 As New Autodesk.Revit.DB.Transaction(MyDoc, "StoreProjectPath")

                ' Same storage steps as the first branch, with the same token substitution applied
                ' to the path.
                tx1.Start()

                'TryCatch to prevent write errors.
                Try
                    Dim mySchemaBuilder0 As Autodesk.Revit.DB.ExtensibleStorage.SchemaBuilder = New Autodesk.Revit.DB.ExtensibleStorage.SchemaBuilder(New Guid("DF0080CB-DA99-40DC-9415-E53F280AA1FD"))

                    mySchemaBuilder0.SetReadAccessLevel(AccessLevel.Public)
                    mySchemaBuilder0.SetWriteAccessLevel(AccessLevel.Vendor)

                    mySchemaBuilder0.SetVendorId("RUSH")

                    Dim myFieldBuilder0 As Autodesk.Revit.DB.ExtensibleStorage.FieldBuilder
                    myFieldBuilder0 = mySchemaBuilder0.AddSimpleField("RFSharedFilesPath", GetType(String))

                    mySchemaBuilder0.SetSchemaName("RFProjects")

                    Dim myVCSchema0 As Autodesk.Revit.DB.ExtensibleStorage.Schema
                    myVCSchema0 = mySchemaBuilder0.Finish

                    Dim myVCEntity0 As Autodesk.Revit.DB.ExtensibleStorage.Entity
                    myVCEntity0 = New Autodesk.Revit.DB.ExtensibleStorage.Entity(myVCSchema0)

                    Dim myVCField0 As Autodesk.Revit.DB.ExtensibleStorage.Field
                    myVCField0 = myVCSchema0.GetField("RFSharedFilesPath")
                    Dim userProfilePath As String = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
                    If strFileName.StartsWith(userProfilePath) Then
                        strFileName = strFileName.Replace(userProfilePath, "%UserProfile%")
                    End If
                    myVCEntity0.Set(myVCField0, strFileName)
                    MyDoc.ProjectInformation.SetEntity(myVCEntity0)
                Catch myException As Exception
                    MsgBox("Unable to store path information.  If this is the first time running the tools, try restarting Revit to correct the issue.  If you continue to receive this message, contact support.", MsgBoxStyle.OkOnly, "Unable To Store")
                End Try



                tx1.Commit()
            End If
        End If

        ' Empty when both dialogs were cancelled; otherwise the chosen path, tokenised if it was
        ' under the user profile.
        Return strFileName

    End Function

    ''' <summary>
    ''' The project's local list file goes in Documents\BradeRia Files. It is named after the central
    ''' model when there is one, so every local copy of a workshared model maps to the same list.
    ''' For example, "C:\Proj\Tower.rvt" gives "...\BradeRia Files\DraftXLProjectFiles_Tower.txt".
    ''' </summary>
    Private Function GetLocalDraftXLFilePath() As String
        ' Stays unset for a non-workshared document or one with no central path, which makes the
        ' document's own PathName the source below.
        Dim ProjCentralPath As String
        Dim LocalDoc1Path As String
        If MyDoc.IsWorkshared Then
            ' A workshared document can report no central model path, so it is checked before the
            ' conversion call.
            If Not MyDoc.GetWorksharingCentralModelPath Is Nothing Then  'added 9-22-21
                ProjCentralPath = Autodesk.Revit.DB.ModelPathUtils.ConvertModelPathToUserVisiblePath(MyDoc.GetWorksharingCentralModelPath())
            End If
        End If
        LocalDoc1Path = MyDoc.PathName


        Dim tempstring As String
        If ProjCentralPath = Nothing Then
            tempstring = LocalDoc1Path
        Else
            tempstring = ProjCentralPath
        End If
        Dim x As Integer
        Dim backslashposition As Integer
        ' Scans the whole string and keeps the last separator position (1-based), accepting both
        ' slash kinds.
        For x = 1 To Len(tempstring)
            If Mid(tempstring, x, 1) = "\" Or Mid(tempstring, x, 1) = "/" Then
                backslashposition = x
            End If
        Next
        Dim tempstring3 As String = ""
        Dim tempstring4 As String = ""
        ' With no separator, for example an empty PathName, the name part stays empty and the file
        ' becomes DraftXLProjectFiles_.txt.
        If backslashposition > 0 Then
            tempstring3 = Mid(tempstring, 1, backslashposition)
            tempstring4 = Mid(tempstring, backslashposition + 1, Len(tempstring))
            ' Drops four trailing characters, so Tower.rvt leaves Tower.
            tempstring4 = Microsoft.VisualBasic.Left(tempstring4, Len(tempstring4) - 4)
        End If


        Dim MyPersonalPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Dim MyDraftXLFilesPath4 As String = MyPersonalPath + "\BradeRia Files\"
        ' CreateDirectory does not fail when the folder already exists, so it runs on every call.
        My.Computer.FileSystem.CreateDirectory(MyDraftXLFilesPath4)

        Dim DraftXLFilePath As String = MyDraftXLFilesPath4 + "DraftXLProjectFiles_" + tempstring4 + ".txt"
        Return DraftXLFilePath
    End Function


    ''' <summary>
    ''' Reloads the grid from the list file, leaving it untouched if the reader returns Nothing, and
    ''' then resets the back colours of the discard and apply buttons.
    ''' </summary>
    Private Sub RefreshDataGridWithProjectFiles(DraftXLFilePath As String)

        Dim MyDraftXLProjectFileList As List(Of DraftXLProjectFile)
        MyDraftXLProjectFileList = GetDraftXLProjectFilesFromTxt(DraftXLFilePath)

        If Not MyDraftXLProjectFileList Is Nothing Then
            FillDataGridWithProjectFiles(MyDraftXLProjectFileList)
        End If

        DiscardButton.BackColor = Nothing
        ApplyChangesButton.BackColor = Nothing

    End Sub

    ''' <summary>
    ''' Rebuilds the grid from scratch; the argument order of Rows.Add below must match the grid's
    ''' column order, with the status column first.
    ''' </summary>
    Private Sub FillDataGridWithProjectFiles(MyDraftXLProjectFileList As List(Of DraftXLProjectFile))
        DataGridView1.Rows.Clear()
        For Each MyDraftXLProjectFile As DraftXLProjectFile In MyDraftXLProjectFileList

            Dim Status As String = ""
            Dim strFileName As String = MyDraftXLProjectFile.Source
            ' Reverses the %UserProfile% substitution so the existence and date checks use this
            ' user's real path.
            If MyDraftXLProjectFile.Source.StartsWith("%UserProfile%") Then
                Dim userProfilePath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
                strFileName = MyDraftXLProjectFile.Source.Replace("%UserProfile%", userProfilePath)
            End If

            If Not System.IO.File.Exists(strFileName) Then
                Status = "File Not Found"
            Else
                Try
                    Dim myFile As FileInfo
                    Dim FileModifiedDateTime As DateTime

                    myFile = New FileInfo(strFileName)
                    FileModifiedDateTime = myFile.LastWriteTime

                    ' DateUpdated must hold six underscore-separated numbers: year, month, day,
                    ' hour, minute and second; fewer parts or non-numeric text throws, and the row
                    ' shows Unknown.
                    Dim temp123 As String() = MyDraftXLProjectFile.DateUpdated.Split(New Char() {"_"c})
                    Dim myyear As String = temp123(0)
                    Dim mymonth As String = temp123(1)
                    Dim myday As String = temp123(2)
                    Dim myhour As String = temp123(3)
                    Dim myminute As String = temp123(4)
                    Dim mysecond As String = temp123(5)

                    ' The string parts are converted to Integer implicitly, and an out-of-range
                    ' value such as month 13 also lands in the Catch.
                    Dim RFProjFileDateTime As DateTime = New DateTime(myyear, mymonth, myday, myhour, myminute, mysecond)

                    ' DateDiff("s", a, b) is b minus a in seconds, so a negative value means the
                    ' workbook was saved after the recorded update; equal times count as Current.
                    If DateDiff("s", FileModifiedDateTime, RFProjFileDateTime) < 0 Then
                        Status = "Not Current"
                    Else
                        Status = "Current"
                    End If
                Catch ex As Exception
                    Status = "Unknown"
                End Try
            End If


            DataGridView1.Rows.Add(Status, MyDraftXLProjectFile.Source, MyDraftXLProjectFile.Range, MyDraftXLProjectFile.RevitView, MyDraftXLProjectFile.CADFile, MyDraftXLProjectFile.DateUpdated, MyDraftXLProjectFile.FontBaseSize, MyDraftXLProjectFile.FontNumerator, MyDraftXLProjectFile.FontDenominator, MyDraftXLProjectFile.FontUnits, MyDraftXLProjectFile.CellWidthScale, MyDraftXLProjectFile.CellHeightScale, MyDraftXLProjectFile.TextboxWidthScale, MyDraftXLProjectFile.ViewFactorScale, MyDraftXLProjectFile.LineStyleThin, MyDraftXLProjectFile.LineStyleMedium, MyDraftXLProjectFile.LineStyleThick, MyDraftXLProjectFile.UseShading, MyDraftXLProjectFile.UseColors)
        Next
        ' Colours are set after all rows exist: only Current is green, while Not Current, File Not
        ' Found and Unknown are red.
        For i As Integer = 0 To DataGridView1.Rows.Count - 1
            If DataGridView1.Rows(i).Cells(0).Value = "Current" Then
                DataGridView1.Rows(i).Cells(0).Style.ForeColor = Drawing.Color.Green
            Else
                DataGridView1.Rows(i).Cells(0).Style.ForeColor = Drawing.Color.Red
            End If
        Next
    End Sub

    ''' <summary>
    ''' Converts one list entry's named range into drawing commands. Returns Nothing if the name is
    ''' not found in the workbook, and an empty list if the range name is blank or the workbook file
    ''' is missing.
    ''' </summary>
    Private Function GetDrawingCommandsFromExcelNamedRange(CurrentDraftXLProjectFile As DraftXLProjectFile) As List(Of DrawingCommand)
        Dim CurrentExcelWorkbookName As String
        Dim MyNamedRange As String
        Dim CurrentExcelWorksheetName As String
        Dim MyNamedRangeExcelWorsheetIndex As Integer
        Dim tempNamedRange As Microsoft.Office.Interop.Excel.Range
        tempNamedRange = Nothing
        Dim tempDrawingCommandList As New List(Of DrawingCommand)
        If CurrentDraftXLProjectFile.Range <> "" Then
            MyNamedRange = CurrentDraftXLProjectFile.Range
            If MyNamedRange <> "" Then
                CurrentExcelWorkbookName = CurrentDraftXLProjectFile.Source
                If CurrentDraftXLProjectFile.Source.StartsWith("%UserProfile%") Then
                    Dim userProfilePath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
                    CurrentExcelWorkbookName = CurrentDraftXLProjectFile.Source.Replace("%UserProfile%", userProfilePath)
                End If
                ' A missing workbook shows no message here; the empty list is returned.
                If System.IO.File.Exists(CurrentExcelWorkbookName) Then
                    ' Open Excel Range, using same Excel.Application (mExcelApplication)
                    InitializeExcel(CurrentExcelWorkbookName, True, Microsoft.Office.Interop.Excel.XlWindowState.xlMinimized, CheckBoxOpenReadOnly.Checked)

                    ' Excel collections are 1-based, and the first name equal to the stored range
                    ' name wins.
                    For r As Integer = 1 To mExcelWorkbook.Names.Count
                        If mExcelWorkbook.Names(r).Name = MyNamedRange Then
                            MyNamedRangeExcelWorsheetIndex = mExcelWorkbook.Names(r).RefersToRange.Worksheet.index

                            Dim RangeLocationString As String = mExcelWorkbook.Names(r).RefersTo.ToString

                            CurrentExcelWorksheetName = mExcelWorkbook.Worksheets(MyNamedRangeExcelWorsheetIndex).Name
                            ' The range is resolved on the sheet that owns the name, from the
                            ' name's RefersTo text.
                            tempNamedRange = mExcelWorkbook.Worksheets(MyNamedRangeExcelWorsheetIndex).Range(RangeLocationString)
                            Exit For
                        End If
                    Next

                    If tempNamedRange Is Nothing Then
                        MsgBox("Error reading range " & MyNamedRange, MsgBoxStyle.OkOnly, "DraftXL Error")
                        Return Nothing
                    End If

                    Dim isMultiThreaded As Boolean = CheckBoxUseMultipleThreads.Checked
                    ProgCurrent = 0
                    ProgressBar1.Maximum = tempNamedRange.Rows.Count
                    ProgressLabel.Text = "Creating drawing commands from Excel file..." & mExcelWorkbook.Name

                    ' Applies the import options stored with this entry before either conversion
                    ' path runs.
                    SetGlobalXLImportOptionsFromDXLFile(CurrentDraftXLProjectFile)


                    If isMultiThreaded = False Then

                        tempDrawingCommandList = GetDrawingCommandsFromExcelRange(tempNamedRange, False, GlobalXLImportOptions)
                    Else ' multi
                        ' Clears the shared result list and publishes the range in
                        ' GlobalExcelRange before the worker starts, then waits in the loop below
                        ' until CompletedAllThreads or HasCancelled becomes true.
                        GlobalListOfDrawingCommands.Clear()

                        GlobalExcelRange = tempNamedRange

                        CompletedAllThreads = False
                        ReadRangeDataBackgroundWorker = New BackgroundWorker()
                        ReadRangeDataBackgroundWorker.RunWorkerAsync()
                        ' Polls every 100 ms on the UI thread. DoEvents keeps the form responsive,
                        ' and ProgCurrent is read under _lockObject so the read is synchronised
                        ' with any code holding that lock.
                        While (True)

                            If HasCancelled Then
                                Exit While
                            End If
                            If CompletedAllThreads Then
                                Exit While
                            End If

                            SyncLock _lockObject
                                ProgressBar1.Value = ProgCurrent
                            End SyncLock
                            ProgressBar1.Refresh()
                            Application.DoEvents()
                            Thread.Sleep(100)
                        End While
                        ' Takes the shared list as the result; after a cancel it holds only what
                        ' was gathered before the loop ended.
                        tempDrawingCommandList = GlobalListOfDrawingCommands
                    End If

                    ' Turns screen updating back on and shows every workbook window after the
                    ' read.
                    mExcelApplication.ScreenUpdating = True
                    Dim w As Microsoft.Office.Interop.Excel.Window
                    For Each w In mExcelWorkbook.Windows
                        w.Visible = True
                    Next

                    Try
                        System.Runtime.InteropServices.Marshal.ReleaseComObject(w)
                        System.Runtime.InteropServices.Marshal.ReleaseComObject(tempNamedRange)
                    Catch ex As Exception

                    End Try

                End If
            End If
        Else
            MsgBox("Please select a named range to export.")
        End If
        ' Empty unless a range was found and converted.
        Return tempDrawingCommandList
    End Function

End Class
