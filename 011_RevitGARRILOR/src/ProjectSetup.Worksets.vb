' Lets the user edit Revit worksets through a grid on this form and export that grid to an Excel
' workbook. Column 0 holds a workset id as text and column 1 its name, and a red fore-colour marks
' a cell whose edit has not been applied yet. The append handler adds red rows from the link grid
' and tints the Discard and Apply buttons. The apply handler turns red cells into created or
' renamed user worksets inside one transaction, then clears the colours. The export handler fills
' the sheet through the shared Excel fields that InitializeExcel sets up, and checks the
' HasCancelled flag between rows.
Imports System.Runtime.InteropServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.Plumbing
Imports System.IO
Imports Autodesk.Revit.Exceptions
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Microsoft.Office.Interop
Imports Color = System.Drawing.Color


Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Walks every grid row. A row with a blank id creates a workset from each red cell, and a row
    ''' with an id renames that workset from its red name cell.
    ''' </summary>
    Private Sub WorksetsApplyChangesButton_Click(sender As Object, e As EventArgs) Handles WorksetsApplyChangesButton.Click
        Dim listOfErrors As New List(Of String)()
        Dim theseTools As New GeneralTools()
        ' All creations and renames share this one transaction, which is committed after the
        ' catch, so changes made before an exception are kept.
        Dim worksetsTransaction As New Transaction(MyDoc, "Modify Worksets")
        worksetsTransaction.Start()
        Try
            ProgressBottomLabel.Text = "Applying changes.."
            ' Each row adds exactly one to Value, so the bar ends at Maximum and never goes past
            ' it.
            ProgressBarBottom.Maximum = WorksetsDataGridView.Rows.Count
            ProgressBarBottom.Value = 0
            ProgressBottomLabel.Visible = True
            ProgressBarBottom.Visible = True
            ProgressBottomLabel.Refresh()
            For Each myRow As DataGridViewRow In WorksetsDataGridView.Rows
                ProgressBarBottom.Value += 1
                ProgressBarBottom.Refresh()
                Dim worksetIdString As String = ""
                If (myRow.Cells(0).Value IsNot Nothing) Then
                    worksetIdString = myRow.Cells(0).Value.ToString
                End If
                ' A blank id means the row has no workset behind it yet.
                If worksetIdString = "" Then
                    Dim tempTargetValue As String = ""
                    'This is a blank/new line, let's check if the user wants to add a new line
                    ' If they do we create the new workset. Otherwise we skip it.
                    For Each newCell As DataGridViewCell In myRow.Cells
                        ' Only red cells are user edits, and every other cell in the row is
                        ' ignored.
                        If newCell.Style.ForeColor = Color.Red Then
                            tempTargetValue = newCell.Value
                            If tempTargetValue Is Nothing Then
                                tempTargetValue = ""
                            End If
                            If tempTargetValue <> "" Then
                                ' A name already used in the document is skipped silently, so its
                                ' cell stays red for the next apply.
                                If WorksetTable.IsWorksetNameUnique(MyDoc, tempTargetValue) Then
                                    Dim myWorkset = Workset.Create(MyDoc, tempTargetValue)
                                    Try
                                        ' New worksets are set hidden by default in views. If this
                                        ' fails the user sees a message and the workset still
                                        ' exists.
                                        Dim myWorksetDefaultVisibility = WorksetDefaultVisibilitySettings.GetWorksetDefaultVisibilitySettings(MyDoc)
                                        myWorksetDefaultVisibility.SetWorksetVisibility(myWorkset.Id, False)
                                    Catch ex As Exception
                                        MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Workset Visibility Override Failed")
                                    End Try
                                    ' Writing the id back makes the row count as an existing
                                    ' workset, so a second apply renames it instead of creating it
                                    ' again.
                                    myRow.Cells(0).Value = myWorkset.Id.ToString
                                    myRow.Cells(0).Style.ForeColor = Color.Empty
                                    newCell.Style.ForeColor = Color.Empty
                                End If
                            End If
                        End If
                    Next
                Else
                    Dim tempTargetValue As String = ""
                    'This is an existing workset, let's check if the user wants to rename it
                    For Each newCell As DataGridViewCell In myRow.Cells
                        'Name column is index 1
                        If newCell.Style.ForeColor = Color.Red Then
                            tempTargetValue = newCell.Value
                            If tempTargetValue Is Nothing Then
                                tempTargetValue = ""
                            End If

                            ' Looks up the Revit workset by comparing each user workset's id text
                            ' with the id stored in column 0.
                            Dim worksets = New FilteredWorksetCollector(MyDoc)
                            For Each myCheckWorkset As Workset In worksets
                                If myCheckWorkset.Kind = WorksetKind.UserWorkset Then
                                    If myCheckWorkset.Id.ToString = worksetIdString Then
                                        ' Only column 1 triggers a rename, and red cells in other
                                        ' columns just lose their colour.
                                        Select Case newCell.ColumnIndex
                                            Case 1
                                                WorksetTable.RenameWorkset(MyDoc, myCheckWorkset.Id, tempTargetValue)
                                                ' DoneInitializing is held False while the cell is
                                                ' rewritten with the name Revit now stores for the
                                                ' workset.
                                                DoneInitializing = False
                                                newCell.Value = myCheckWorkset.Name
                                                DoneInitializing = True
                                        End Select
                                        newCell.Style.ForeColor = Color.Empty
                                    End If
                                End If
                            Next
                        End If
                    Next
                End If
            Next
        Catch ex As Exception
            Dim compileFilesStep As String = ""
            ' Any exception ends the whole row loop. Its message is collected and shown after the
            ' commit.
            listOfErrors.Add(ex.Message)
        End Try

        'Finalize
        ProgressBottomLabel.Text = "Idle..."
        ProgressBarBottom.Value = 0
        ProgressBottomLabel.Visible = False
        ProgressBarBottom.Visible = False
        WorksetsDiscardButton.BackColor = Color.Empty
        WorksetsApplyChangesButton.BackColor = Color.Empty

        ' The commit runs whether or not errors were collected.
        worksetsTransaction.Commit()
        Try
            If listOfErrors.Count > 0 Then
                ' Each collected message becomes one entry in the viewer's list box.
                Dim errorForm As New ErrorViewer()
                For Each errorMessage As String In listOfErrors
                    errorForm.CircuitsListBox.Items.Add(errorMessage)
                Next
                errorForm.ShowDialog()
            End If
        Catch ex As Exception
            MsgBox("Unable to display list of errors.")
        End Try
        ' This message appears even after errors were listed.
        MsgBox("Done applying changes.", vbOKOnly, "Modify Worksets")
    End Sub

    ''' <summary>
    ''' Copies each selected link-grid name that is not yet a workset name in the document into the
    ''' workset grid as a pending new row.
    ''' </summary>
    Private Sub WorksetsAppendLinkButton_Click(sender As Object, e As EventArgs) Handles WorksetsAppendLinkButton.Click
        ' Select rows to cells
        For Each INDcol As DataGridViewCell In WorksetsLinkDataGridView.SelectedCells
            ' Selecting the whole row of every selected cell makes SelectedRows include rows where
            ' only a single cell was picked.
            WorksetsLinkDataGridView.Rows(INDcol.RowIndex).Selected = True
        Next

        ' ReSharper disable once PossibleNullReferenceException
        For Each INDRow As DataGridViewRow In WorksetsLinkDataGridView.SelectedRows
            ' ReSharper disable once PossibleNullReferenceException
            If INDRow.Cells(0).Value IsNot Nothing Then
                Dim mySource As String = INDRow.Cells(0).Value.ToString
                If WorksetTable.IsWorksetNameUnique(MyDoc, mySource) Then
                    WorksetsDataGridView.Rows.Add("", mySource)
                    ' Count - 2 picks the row just added, which sits above the grid's trailing
                    ' new-entry row. For example, with 5 rows after the add it picks index 3.
                    Dim addRowOnTop As DataGridViewRow = WorksetsDataGridView.Rows((WorksetsDataGridView.Rows.Count - 2))
                    Dim tempTargetValue As String = CType(addRowOnTop.Cells(1).Value, String)
                    ' Red plus the blank id makes Apply create this workset.
                    addRowOnTop.Cells(1).Style.ForeColor = Color.Red
                    ' These tints flag unapplied edits, and Apply resets both to Color.Empty.
                    WorksetsDiscardButton.BackColor = Color.LightPink
                    WorksetsApplyChangesButton.BackColor = Color.LightGreen
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes a template workbook to a user-chosen path, fills it with the grid's id and name
    ''' columns, saves it and brings Excel to the front.
    ''' </summary>
    Private Sub WorksetsEditInExcelButton_Click(sender As Object, e As EventArgs) Handles WorksetsEditInExcelButton.Click
        Try
            'Handle opening file
            Dim mySaveFileDialog As New SaveFileDialog()
            Dim documentsFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            Dim bradeRiaFolder As String = documentsFolder + "\BradeRia Files\"
            ' The default folder is created before the dialog opens, so the dialog can start there
            ' on first use.
            My.Computer.FileSystem.CreateDirectory(bradeRiaFolder)

            Dim initialSaveFolder As String
            ' After the first export, the dialog reopens at the last used folder and file name.
            If Not LastUsedWorksetsFilePath = "" Then
                initialSaveFolder = ExtractFolderFromPath(LastUsedWorksetsFilePath)
            Else
                initialSaveFolder = bradeRiaFolder
            End If

            If Not LastUsedWorksetsFilePath = "" Then
                mySaveFileDialog.FileName = ExtractFilename(LastUsedWorksetsFilePath)
            Else
                mySaveFileDialog.FileName = "ManageWorksets.xlsx"
            End If

            mySaveFileDialog.InitialDirectory = initialSaveFolder
            mySaveFileDialog.Filter = "Excel files|*.xls;*.xlsx;*.xlsm|All files (*.*)|*.*"
            Dim reply As DialogResult = mySaveFileDialog.ShowDialog()
            If reply = DialogResult.OK Then
                Dim fullPath As String = mySaveFileDialog.FileName
                LastUsedWorksetsFilePath = mySaveFileDialog.FileName

                Try
                    ' The embedded template overwrites the chosen file. A write failure is
                    ' ignored, and the export goes on into whatever file is already at that path.
                    File.WriteAllBytes(fullPath, My.Resources.ManageViews)
                Catch ex As Exception
                End Try

                'Proceed with exporting
                InitializeExcel(fullPath, True, Excel.XlWindowState.xlMinimized, False)

                'Get my worksheet data here
                For Each mySheet As Excel.Worksheet In mExcelWorkbook.Worksheets
                    ' A sheet named "Sheet1" is preferred. Otherwise the block below falls back to
                    ' the workbook's first sheet.
                    If mySheet.Name = "Sheet1" Then
                        mExcelWorksheet = mySheet
                    End If
                Next
                If mExcelWorksheet Is Nothing Then
                    'No Sheet1 exists
                    For Each mySheet As Excel.Worksheet In mExcelWorkbook.Worksheets
                        mExcelWorksheet = mySheet
                        Exit For
                    Next
                End If
                mExcelWorksheet.Activate()

                Try
                    mExcelWorksheet.Range("A2").Select()
                    mExcelApplication.Goto(mExcelWorksheet.Range("A1"), True)
                Catch ex As Exception
                End Try

                Dim mainIndex As Integer = 0
                Dim secondaryIndex As Integer = 0
                ' Data starts at sheet row 2, below the header row 1.
                Dim initialDynOffset As Integer = 2

                Try
                    'Clear out 
                    secondaryIndex = 0
                    Try
                        ' Clears columns A to Q row by row from row 2 until column A is blank. If
                        ' A2 to A4 hold values, rows 2 to 4 are cleared and the loop stops at A5.
                        Do Until mExcelWorksheet.Range("A" & (secondaryIndex + initialDynOffset)).Value Is Nothing
                            Dim keepDelete As String = ""
                            If Not mExcelWorksheet.Range("A" & (secondaryIndex + initialDynOffset)).Value Is Nothing Then
                                keepDelete = mExcelWorksheet.Range("A" & (secondaryIndex + initialDynOffset)).Value.ToString()
                            End If
                            If keepDelete = "" Then
                                Exit Do
                            End If
                            mExcelWorksheet.Range("A" & (secondaryIndex + initialDynOffset) & ":Q" & (secondaryIndex + initialDynOffset)).Clear()
                            secondaryIndex += 1
                        Loop
                    Catch ex As Exception
                        Dim holdingString As String = ""
                    End Try

                    'Export all rows:
                    ProgressBottomLabel.Text = "Exporting Data.."
                    ProgressBarBottom.Maximum = WorksetsDataGridView.Rows.Count
                    ProgressBottomLabel.Visible = True
                    ProgressBarBottom.Visible = True
                    ProgressBottomLabel.Refresh()
                    ProgressCancelButton.Visible = True
                    ' The headers are taken from the grid's first two column header texts.
                    mExcelWorksheet.Range("A1").Value = WorksetsDataGridView.Columns(0).HeaderText()
                    mExcelWorksheet.Range("B1").Value = WorksetsDataGridView.Columns(1).HeaderText()
                    mExcelWorksheet.Range("C1:Q1").Delete()
                    mainIndex = 0
                    secondaryIndex = 0
                    ProgressBarBottom.Value = 0
                    ' Both indexes rise together, so grid row i lands on sheet row i + 2.
                    Do Until secondaryIndex >= WorksetsDataGridView.Rows.Count
                        ProgressBarBottom.Value = secondaryIndex
                        ' Refreshing and pumping messages on every other row lets the cancel
                        ' button's click be processed during the loop.
                        If ProgressBarBottom.Value Mod 2 = 0 Then
                            ProgressBarBottom.Refresh()
                            System.Windows.Forms.Application.DoEvents()
                        End If
                        ' Cancelling stops the loop early, and the rows already written are still
                        ' saved below.
                        If HasCancelled = True Then
                            MsgBox("User Cancelled.", vbOKOnly, "User Cancelled")
                            ProgressCancelButton.Visible = False
                            Exit Do
                        End If
                        ' FormattedValue writes the text the grid displays, not the raw cell
                        ' value.
                        mExcelWorksheet.Range("A" & (mainIndex + initialDynOffset)).Value = WorksetsDataGridView.Rows(secondaryIndex).Cells(0).FormattedValue()
                        mExcelWorksheet.Range("B" & (mainIndex + initialDynOffset)).Value = WorksetsDataGridView.Rows(secondaryIndex).Cells(1).FormattedValue()
                        secondaryIndex += 1
                        mainIndex += 1
                    Loop
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try

                ProgressBottomLabel.Text = "Idle..."
                ProgressBarBottom.Value = 0
                ProgressBottomLabel.Visible = False
                ProgressBarBottom.Visible = False
                ' The flag is reset so that the next export does not stop at once.
                HasCancelled = False
                ProgressCancelButton.Visible = False

                Try
                    mExcelApplication.WindowState = Excel.XlWindowState.xlMaximized
                Catch ex As Exception
                End Try

                ' The workbook is saved before its windows are made visible again.
                mExcelWorkbook.Save()

                mExcelApplication.ScreenUpdating = True
                For Each myExcelWindow As Excel.Window In mExcelWorkbook.Windows
                    myExcelWindow.Visible = True
                Next
                ' Create an instance of the dialog
                Dim myMessage As ModelessMessage = New ModelessMessage("Finished Writing to Excel." & vbCrLf & vbCrLf &
             "Note: This message can be ignored and will automatically close.", "Finished Write to Excel", 0.75, 3)
                ' Display the dialog
                myMessage.Show()


                Dim excelFileInfo = New IO.FileInfo(fullPath)
                Dim excelPtr As IntPtr
                ' Finds the Excel window by the file's name in its title and brings it to the
                ' front.
                excelPtr = FindWindowByTitle(excelFileInfo.Name)
                SetForegroundWindow(excelPtr)
            End If

        Catch ex As Exception
            ' Any failure outside the inner handlers shows its message and ends the export.
            MsgBox(ex.Message)
            Return
        End Try
    End Sub

End Class
