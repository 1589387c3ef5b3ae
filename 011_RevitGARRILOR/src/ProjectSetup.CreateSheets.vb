' Handles the sheets-and-views part of the ProjectSetup form. It covers editing events for the
' views grid, loading or resetting the Excel template workbook, keeping a three-entry
' recent-template list in an ini file, and creating Revit sheets from the sheets grid. The shared
' flag DoneInitializing is cleared while the code fills text and combo boxes, so handlers that
' check it exit early, and it is set again afterwards. Mouse handlers store the grid's cell
' selection in the shared field selected. The value-change handlers read it to choose between a
' single-cell edit that refreshes at once and a multi-cell fill that refreshes when the cell is
' left. A template change runs through UpdateIniWithLatestPath, SetTemplateArraysFromExcel and
' then the sheet and view list refreshes, in that order.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.UI.Selection
Imports System.IO

Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

    'DataGrid Variables

    'Shared form variables

    Private Sub ViewsPerProjectDataGrid_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles ViewsPerProjectDataGrid.CellContentClick
    End Sub

    ''' <summary>
    ''' Puts a data cell straight into edit mode when no whole row is selected, so typing goes into
    ''' the cell; BeginEdit(True) selects the cell's existing text.
    ''' </summary>
    Private Sub ViewsPerProjectDataGrid_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles ViewsPerProjectDataGrid.CellEnter
        ' Exits while the form is still loading or while code is filling controls.
        If DoneInitializing = False Then Exit Sub
        If e.ColumnIndex < 0 Then
            'Do nothing, clicking on Header
        Else
            ' Skipped when a full row is selected, so a row selection made through the row header
            ' is not turned into a cell edit.
            If ViewsPerProjectDataGrid.SelectedRows.Count = 0 Then ViewsPerProjectDataGrid.BeginEdit(True)
        End If
    End Sub

    ''' <summary>
    ''' Finishes the deferred refresh flagged by CellValueChanged after a multi-cell edit, once the
    ''' user moves off the cell.
    ''' </summary>
    Private Sub ViewsPerProjectDataGrid_CellLeave(sender As Object, e As DataGridViewCellEventArgs) Handles ViewsPerProjectDataGrid.CellLeave
        If NeedsViewsRefreshed = True Then
            RefreshViewListFromModifiedTemplate()
            ' The refresh can move focus away from the grid, so focus is put back on it.
            ViewsPerProjectDataGrid.Focus()
        End If
    End Sub

    ''' <summary>
    ''' A negative column index means the row header was pressed; a negative row index means the
    ''' column header row, which is ignored.
    ''' </summary>
    Private Sub ViewsPerProjectDataGrid_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles ViewsPerProjectDataGrid.CellMouseDown
        If e.ColumnIndex < 0 Then
            'Clicking on a row header selects the row
            If e.RowIndex >= 0 Then ViewsPerProjectDataGrid.Rows(e.RowIndex).Selected = True
        Else
            'Copy selected cells to new collection as this can be a volotile list that may change.
            selected = ViewsPerProjectDataGrid.SelectedCells
        End If
    End Sub

    ''' <summary>
    ''' Stores the selection again on mouse up, because a drag between mouse down and up can widen
    ''' it.
    ''' </summary>
    Private Sub ViewsPerProjectDataGrid_CellMouseUp(sender As Object, e As DataGridViewCellMouseEventArgs) Handles ViewsPerProjectDataGrid.CellMouseUp
        If e.ColumnIndex < 0 Then
            'Do nothing, clicking on Header
        Else
            'Copy selected cells to new collection as this can be a volotile list that may change.
            selected = ViewsPerProjectDataGrid.SelectedCells
        End If
    End Sub

    ''' <summary>
    ''' Decides when the view list is rebuilt after a cell changes.
    ''' </summary>
    Private Sub ViewsPerProjectDataGrid_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles ViewsPerProjectDataGrid.CellValueChanged
        If DoneInitializing = False Then Exit Sub


        'Handle Program changing values
        If selected Is Nothing Then
            ' A null selected means no mouse action has stored a selection, so the change came
            ' from code and the list is refreshed at once.
            RefreshViewListFromModifiedTemplate()
            ViewsPerProjectDataGrid.Focus()
            Exit Sub
        End If
        ' A single-cell edit refreshes immediately. For example, with three selected cells the
        ' copy-down in CurrentCellDirtyStateChanged raises this event once per cell, so the
        ' refresh waits for CellLeave instead of running three times.
        If selected.Count < 2 Then
            'Refresh Views list if you leave the cell
            RefreshViewListFromModifiedTemplate()
            ViewsPerProjectDataGrid.Focus()
        Else
            ' Read by CellLeave, which performs the refresh.
            NeedsViewsRefreshed = True
        End If
    End Sub

    Private Sub ViewsPerProjectDataGrid_ColumnHeadersDefaultCellStyleChanged(sender As Object, e As EventArgs) Handles ViewsPerProjectDataGrid.ColumnHeadersDefaultCellStyleChanged
    End Sub

    ''' <summary>
    ''' Gives multi-cell fill: when the edited cell turns dirty and more than one cell is selected,
    ''' its pending value is copied to every selected cell that is not read-only.
    ''' </summary>
    Private Sub ViewsPerProjectDataGrid_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles ViewsPerProjectDataGrid.CurrentCellDirtyStateChanged
        Dim dgv As System.Windows.Forms.DataGridView
        Dim nCell As System.Windows.Forms.DataGridViewCell
        Dim newCellValue As String = Nothing  'New value of the Edited Cells being copied down.

        ' If selected is Nothing, reading Count throws, and the outer handler ignores it, so
        ' nothing is copied.
        Try
            If selected.Count > 1 Then
                'Make sure the New Value Exists 
                dgv = DirectCast(sender, System.Windows.Forms.DataGridView)
                nCell = dgv.CurrentCell
                If nCell.RowIndex >= 0 Then

                    ' EditedFormattedValue is the text still being typed or picked, which differs
                    ' from Value until the edit is committed.
                    If dgv.Rows(nCell.RowIndex).Cells(nCell.ColumnIndex).EditedFormattedValue IsNot Nothing And _
                    dgv.Rows(nCell.RowIndex).Cells(nCell.ColumnIndex).EditedFormattedValue <> _
                    dgv.Rows(nCell.RowIndex).Cells(nCell.ColumnIndex).Value Then

                        newCellValue = dgv.Rows(nCell.RowIndex).Cells(nCell.ColumnIndex).EditedFormattedValue
                    End If
                End If

                'Set Every item in group to the new cell value
                If newCellValue IsNot Nothing Then
                    ' Uses the selection stored at mouse down or up rather than the grid's live
                    ' SelectedCells.
                    For arg = 0 To (selected.Count - 1)
                        Try
                            ' Read-only cells in the selection keep their value.
                            If dgv.Rows(selected.Item(arg).RowIndex).Cells(selected.Item(arg).ColumnIndex).ReadOnly = True Then
                            Else
                                dgv.Rows(selected.Item(arg).RowIndex).Cells(selected.Item(arg).ColumnIndex).Value = newCellValue
                            End If
                        Catch ex As Exception
                            ' A failure on one cell is discarded so the remaining cells are still
                            ' filled.
                            Dim sMsg As String = ""
                        End Try
                    Next

                    'Only do the following if you changed something in the loop before this was run.
                    ViewsPerProjectDataGrid.CommitEdit(DataGridViewDataErrorContexts.Commit)
                End If
            End If

        Catch ex As Exception
            ' Any other failure abandons the fill with no message.
            Dim winErrorMessage As String = ""
        End Try

    End Sub

    ''' <summary>
    ''' Hides the grid's default data-error dialog when a cell value does not fit its column type.
    ''' </summary>
    Private Sub ViewsPerProjectDataGrid_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles ViewsPerProjectDataGrid.DataError
        e.ThrowException = False
    End Sub

    ''' <summary>
    ''' Ends any open cell edit so its value is committed before the row becomes the selection.
    ''' </summary>
    Private Sub ViewsPerProjectDataGrid_RowHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles ViewsPerProjectDataGrid.RowHeaderMouseClick
        ViewsPerProjectDataGrid.EndEdit()
        ViewsPerProjectDataGrid.Focus()
    End Sub

    ''' <summary>
    ''' Refreshes the view list only when nothing, or only the empty new row, is left selected after
    ''' rows are removed.
    ''' </summary>
    Private Sub ViewsPerProjectDataGrid_RowsRemoved(sender As Object, e As DataGridViewRowsRemovedEventArgs) Handles ViewsPerProjectDataGrid.RowsRemoved
        'Handle the case where the last row was removed
        If ViewsPerProjectDataGrid.SelectedRows.Count = 0 Then
            RefreshViewListFromModifiedTemplate()
        ElseIf (ViewsPerProjectDataGrid.SelectedRows.Count = 1 AndAlso _
               ViewsPerProjectDataGrid.SelectedRows(0).IsNewRow) Then
            RefreshViewListFromModifiedTemplate()
        End If

    End Sub

    Private Sub ResetButton_Click(sender As Object, e As EventArgs) Handles ResetButton.Click
        ResetTemplatesButtonAction()
    End Sub

    ''' <summary>
    ''' Overwrites the working workbook with the copy embedded in the resources, then reloads
    ''' everything from it.
    ''' </summary>
    Private Sub ResetTemplatesButtonAction()
        'Get Default File from Resources
        'Get To File Location
        Dim sFilePath_MyDocs As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments)
        ' The folder is created if missing; CreateDirectory does nothing when it already exists.
        Dim sFileFolder As String = sFilePath_MyDocs & "\BradeRia Files\"
        My.Computer.FileSystem.CreateDirectory(sFileFolder)
        ' The user's domain name chooses between two workbook file names. The same test appears in
        ' BrowseForTemplateAction and UpdateIniWithLatestPath.
        If (System.Environment.UserDomainName.ToUpper.Contains("GARNETRA")) Or (System.Environment.UserDomainName.ToUpper = "TT") Then
            MyFilePath = sFileFolder & "View And Sheet Creator Data-GARNETRA.xlsx"
        Else
            MyFilePath = sFileFolder & "View And Sheet Creator Data.xlsx"
        End If

        Try
            ' Replaces any existing file with the embedded bytes.
            System.IO.File.WriteAllBytes(MyFilePath, My.Resources.View_And_Sheet_Creator_Data)
        Catch ex As Exception
            ' A file held open by another program gives an I/O error whose message contains this
            ' text, so the user gets a close-the-file prompt instead of the full error.
            If ex.Message.Contains("cannot access") Then
                MsgBox("Excel File is in use: '" & MyFilePath & "'." & vbCrLf & vbCrLf & "Please close the current Excel file before overwriting it.", , "File In Use")
            Else
                MsgBox("Failed to create new Excel File: " & MyFilePath & " from template." & vbCrLf & "Error: " & ex.ToString)
            End If
            ' Stops before reloading, so the form keeps its current template data.
            Exit Sub
        End Try

        ' Template arrays are read from the new file before the refreshes below use them.
        SetupLevelMapper()
        SetTemplateArraysFromExcel(MyFilePath)
        ' Cleared while the box text is set, so handlers that check the flag ignore this change
        ' made by code.
        DoneInitializing = False
        UpdateIniWithLatestPath(MyFilePath, True)
        SelectedTemplateTextBox.Text = MyFilePath
        DoneInitializing = True
        RefreshSheetListFromModifiedTemplate()
        RefreshViewListFromModifiedTemplate()

        MsgBox("Finished Reset.", MsgBoxStyle.OkOnly, "Reset to Defaults")
    End Sub

    ''' <summary>
    ''' Rebuilds the views list when this option becomes selected; clearing the option does nothing.
    ''' </summary>
    Private Sub LinkViewsListRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles LinkViewsListRadioButton.CheckedChanged
        If LinkViewsListRadioButton.Checked Then RefreshViewListFromModifiedTemplate()
    End Sub

    Private Sub LinkSheetListRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles LinkSheetListRadioButton.CheckedChanged
        ' Ignores the change made while the form sets its initial radio button state.
        If DoneInitializing = False Then Exit Sub
        If LinkSheetListRadioButton.Checked Then RefreshSheetListFromModifiedTemplate()
    End Sub

    Private Sub BrowseButton_Click(sender As Object, e As EventArgs) Handles BrowseButton.Click
        BrowseForTemplateAction()
    End Sub

    ''' <summary>
    ''' Lets the user pick a template workbook and loads it into the form.
    ''' </summary>
    Private Sub BrowseForTemplateAction()


        'Get To File Location part 1
        Dim sFilePath_MyDocs As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments)
        Dim sFileFolder As String = sFilePath_MyDocs & "\BradeRia Files\"
        My.Computer.FileSystem.CreateDirectory(sFileFolder)

        'Create file from local resources if it doesn't exist 
        If Dir(MyFilePath) = "" Then
            Try
                System.IO.File.WriteAllBytes(MyFilePath, My.Resources.View_And_Sheet_Creator_Data)
            Catch ex As Exception
                If ex.Message.Contains("cannot access") Then
                    MsgBox("Excel File is in use: '" & MyFilePath & "'." & vbCrLf & vbCrLf & "Please close the current Excel file before overwriting it.", , "File In Use")
                Else
                    MsgBox("Failed to create new Excel File: " & MyFilePath & " from template." & vbCrLf & "Error: " & ex.ToString)
                End If
            End Try
        End If

        'Create the Open Dialog Object
        Dim fd As OpenFileDialog = New OpenFileDialog
        fd.InitialDirectory = sFileFolder
        fd.FileName = "View And Sheet Creator Data.xlsx"
        ' Preselects the same domain-dependent file name used by ResetTemplatesButtonAction.
        If (System.Environment.UserDomainName.ToUpper.Contains("GARNETRA")) Or (System.Environment.UserDomainName.ToUpper = "TT") Then
            fd.FileName = "View And Sheet Creator Data-GARNETRA.xlsx"
        Else
            fd.FileName = "View And Sheet Creator Data.xlsx"
        End If

        fd.Filter = "Excel files|*.xls;*.xlsx;*.xlsm|All files (*.*)|*.*"
        'Acutally launch the Dialog
        Dim result As DialogResult = fd.ShowDialog()


        'Handle the DialogResult
        If result = Windows.Forms.DialogResult.OK Then
            ' The recent list and both template boxes are updated before the arrays are read from
            ' the chosen file. A load failure is reported, but the path stays in the recent list.
            Try
                DoneInitializing = False
                UpdateIniWithLatestPath(fd.FileName, True)
                SelectedTemplateTextBox.Text = fd.FileName
                SelectedTemplateOnViewTabComboBox.Text = fd.FileName
                DoneInitializing = True
                ' MyFilePath is taken from the text box after it has been set to the chosen file.
                MyFilePath = SelectedTemplateTextBox.Text
                SetTemplateArraysFromExcel(SelectedTemplateTextBox.Text)
                RefreshSheetListFromModifiedTemplate()
                RefreshViewListFromModifiedTemplate()
            Catch ex As Exception
                MsgBox("Cannot load Excel File: " & MyFilePath & vbCrLf & "Error: " & ex.ToString)
            End Try
        Else
            'No Selection Done.  User most likely Pressed Cancel.
        End If
    End Sub

    ''' <summary>
    ''' Keeps the three most recent template paths in the ini file, newest first, and reloads both
    ''' template combo boxes from that list.
    ''' </summary>
    Private Sub UpdateIniWithLatestPath(NewPath As String, SetValueToBox As Boolean)
        ' An empty or null path leaves the ini and the boxes unchanged.
        If NewPath Is Nothing Then Exit Sub
        If NewPath = "" Then Exit Sub

        'Get To File Location part 1
        Dim sFilePath_MyDocs As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments)
        Dim sFileFolder As String = sFilePath_MyDocs & "\BradeRia Files\"
        My.Computer.FileSystem.CreateDirectory(sFileFolder)

        'Get Ini Path
        Dim Path1 As String = ""
        Dim Path2 As String = ""
        Dim Path3 As String = ""
        Dim iniFile As String = sFileFolder & "RFSettings.ini"
        Dim ExcelPath As String
        If (System.Environment.UserDomainName.ToUpper.Contains("GARNETRA")) Or (System.Environment.UserDomainName.ToUpper = "TT") Then
            ExcelPath = sFileFolder & "View And Sheet Creator Data-GARNETRA.xlsx"
        Else
            ExcelPath = sFileFolder & "View And Sheet Creator Data.xlsx"
        End If

        'Write latest path into ini
        Try
            'Check if ini file currently exists.
            'If exists then put the new path in position 1 and move the previous paths down.
            If System.IO.File.Exists(iniFile) = True Then
                ' Missing keys are expected to come back empty, and empty entries are left out
                ' below.
                Path1 = FileRoutines.ReadValueFromIni("ProjectSetupTemplatePath1", iniFile)
                Path2 = FileRoutines.ReadValueFromIni("ProjectSetupTemplatePath2", iniFile)
                Path3 = FileRoutines.ReadValueFromIni("ProjectSetupTemplatePath3", iniFile)

                ' Builds the new order: the new path first, then the old entries in order,
                ' skipping duplicates. For example, old A,B,C with new B gives B,A,C; new D gives
                ' D,A,B,C and only D,A,B are written.
                Dim RecentTemplates As New List(Of String)
                RecentTemplates.Add(NewPath)
                ' Contains compares strings exactly, so the same path in different letter case is
                ' kept twice.
                If (RecentTemplates.Contains(Path1) = False) And (Path1 <> "") Then
                    RecentTemplates.Add(Path1)
                End If
                If (RecentTemplates.Contains(Path2) = False) And (Path2 <> "") Then
                    RecentTemplates.Add(Path2)
                End If
                If (RecentTemplates.Contains(Path3) = False) And (Path3 <> "") Then
                    RecentTemplates.Add(Path3)
                End If
                Dim iPathNum As Integer = 1
                For Each tmpStr As String In RecentTemplates
                    ' Stops after key 3. When the list is shorter than three, the higher keys keep
                    ' their old values.
                    If iPathNum > 3 Then
                        Exit For
                    Else
                        FileRoutines.WriteorCreateValueAndIni(iniFile, "ProjectSetupTemplatePath" & iPathNum, tmpStr)
                        iPathNum += 1
                    End If
                Next

            Else
                'Create ini file and assign value
                FileRoutines.WriteorCreateValueAndIni(iniFile, "ProjectSetupTemplatePath1", NewPath)
            End If


            'Update the view on the form
            Dim RecentTemplateList As List(Of String)
            ' The boxes are refilled from what was written, so they show the stored order.
            RecentTemplateList = GetRecentTemplatesListFromIni()
            ' Saves the caller's flag and restores it afterwards, because callers may already have
            ' cleared it.
            Dim tmpbool As Boolean = DoneInitializing
            DoneInitializing = False
            SelectedTemplateTextBox.Items.Clear()
            SelectedTemplateOnViewTabComboBox.Items.Clear()
            For Each Itm As String In RecentTemplateList
                SelectedTemplateTextBox.Items.Add(Itm)
                SelectedTemplateOnViewTabComboBox.Items.Add(Itm)
            Next
            ' When SetValueToBox is False, the boxes keep whatever text they already had, though
            ' their item lists are replaced.
            If SetValueToBox Then SelectedTemplateTextBox.Text = NewPath
            If SetValueToBox Then SelectedTemplateOnViewTabComboBox.Text = NewPath
            DoneInitializing = tmpbool
        Catch ex As Exception
            Dim sMessage As String = ""
        End Try
    End Sub


    Private Sub CreateViewsSheetsButton_Click(sender As Object, e As EventArgs) Handles CreateViewsSheetsButton.Click
        'Pop ups:
        CreateSheetsFromLists()
        'Refresh the current views tab
        RefreshCurrentSheetsLists()
    End Sub

    ''' <summary>
    ''' Creates one Revit sheet per grid row inside one outer transaction. Each sheet gets its own
    ''' subtransaction, so one failed sheet is rolled back without losing the others.
    ''' </summary>
    Private Sub CreateSheetsFromLists()
        ProgressBarBottom.Value = 0
        Dim ts As New Autodesk.Revit.DB.Transaction(MyDoc, "Create Sheets")
        ts.Start()


        NewSheetsToCreate = New List(Of SheetInfoToCreate)
        Dim nfs As Autodesk.Revit.DB.FamilySymbol
        Dim tblockName As String
        Dim cnt As Integer
        Try
            Try

                'Read the sheet numbers and names from the grid, skipping the new row
                For cnt = 0 To SheetsToCreateDataGrid.Rows.Count - 2
                    Dim nextSheetInfo As SheetInfoToCreate
                    ' Column 0 holds the sheet number and column 1 the sheet name; empty cells
                    ' become Nothing.
                    nextSheetInfo.Number = CType(SheetsToCreateDataGrid.Rows(cnt).Cells(0).Value, String)
                    nextSheetInfo.Name = CType(SheetsToCreateDataGrid.Rows(cnt).Cells(1).Value, String)
                    NewSheetsToCreate.Add(nextSheetInfo)
                Next
            Catch ex As Exception
                ' A read error ends the read, but the sheets read so far are still created.
                MsgBox(ex.Message)
            End Try


            Dim sfailureMessage As String = ""
            Dim boolSomeSheetNotcreated As Boolean = False
            Dim firstTBlockSelection As Boolean = False
            Dim NoTBlockDone As Boolean = False

            ProgressBottomLabel.Text = "Creating Sheets ..."
            ProgressBarBottom.Maximum = NewSheetsToCreate.Count
            ProgressBottomLabel.Visible = True
            ProgressBarBottom.Visible = True
            ProgressBottomLabel.Refresh()

            For cnt = 0 To NewSheetsToCreate.Count - 1
                nfs = Nothing
                tblockName = TitleBlockComboBox.Text
                ' Collects the title block types in the document: title-block category and
                ' FamilySymbol class together.
                Dim collector As FilteredElementCollector = New FilteredElementCollector(MyDoc)
                Dim collector1 As ElementCategoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_TitleBlocks)
                Dim collector2 As ElementClassFilter = New ElementClassFilter(GetType(Autodesk.Revit.DB.FamilySymbol))
                Dim collectorand As LogicalAndFilter = New LogicalAndFilter(collector1, collector2)
                Dim alltblocks = collector.WherePasses(collectorand).ToElements()
                If String.IsNullOrEmpty(tblockName) Then
                    'For TitleBlocks with no name listed.
                Else
                    For Each nthTitle As Autodesk.Revit.DB.FamilySymbol In alltblocks
                        ' Matches the combo box text against "Family: Type" without regard to
                        ' case.
                        If UCase(tblockName) = UCase(nthTitle.Family.Name & ": " & nthTitle.Name) Then
                            nfs = nthTitle
                            Exit For
                        End If
                    Next
                End If
                ' With no match, or an empty name, the first title block the collector returns is
                ' used. Each message is shown only once per run, using the two flags.
                If nfs Is Nothing Then
                    If alltblocks.Count = 0 And (Not NoTBlockDone) Then MsgBox("There are no title blocks found in the project.") : NoTBlockDone = True
                    For Each TBlock As Autodesk.Revit.DB.FamilySymbol In alltblocks
                        nfs = TBlock
                        If Not firstTBlockSelection Then MsgBox("A Valid Titleblock Name was not listed.  Using project title block '" & TBlock.Name & "'.") : firstTBlockSelection = True
                        Exit For
                    Next
                End If
                Dim trans As New Autodesk.Revit.DB.SubTransaction(MyDoc)
                trans.Start()
                Try
                    Dim newsheet As Autodesk.Revit.DB.ViewSheet
                    ' Placeholder sheets need no title block. Otherwise, if the project has no
                    ' title block, nfs stays Nothing, nfs.Id throws, and the sheet is listed as
                    ' not created.
                    If PlaceHoldersOnlyCheckBox.Checked Then
                        newsheet = Autodesk.Revit.DB.ViewSheet.CreatePlaceholder(MyDoc)
                    Else
                        newsheet = Autodesk.Revit.DB.ViewSheet.Create(MyDoc, nfs.Id)
                    End If

                    ' Setting a sheet number already in use throws, which rolls back this sheet's
                    ' subtransaction.
                    newsheet.Name = NewSheetsToCreate(cnt).Name
                    newsheet.SheetNumber = NewSheetsToCreate(cnt).Number
                    trans.Commit()
                Catch ex As Exception
                    boolSomeSheetNotcreated = True
                    sfailureMessage = sfailureMessage & vbCrLf & "Sheet " & NewSheetsToCreate(cnt).Number
                    trans.RollBack()
                End Try
                ProgressBarBottom.Value = ProgressBarBottom.Value + 1
                ProgressBarBottom.Refresh()
            Next
            ' Lists the numbers of every sheet that failed, one per line.
            If boolSomeSheetNotcreated Then MsgBox("The following sheets were not created because they either already exist or not enough information was supplied: " & vbCrLf & sfailureMessage, MsgBoxStyle.OkOnly, "Sheet Creation")
            MsgBox("Done creating new sheets.", MsgBoxStyle.OkOnly, "Sheet Creation")
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        ProgressBottomLabel.Text = "Idle..."
        ProgressBarBottom.Value = 0
        ProgressBottomLabel.Visible = False
        ProgressBarBottom.Visible = False
        ' The outer transaction is committed even after errors, so all sheets that succeeded are
        ' kept.
        ts.Commit()
    End Sub


End Class
