' Part of the ProjectSetup form: it locates the viewport that places a given view on a sheet,
' switches option groups and labels as checkboxes and radio buttons change, and exports
' ManageViewsDataGridView to an Excel workbook. The UI handlers act only once DoneInitializing is
' true, so setting control states while the form loads does not trigger them. The export copies
' the embedded ManageViews template to a chosen path and clears old rows in the first worksheet.
' It then writes one sheet row per grid row and saves the workbook. It relies on InitializeExcel
' having set the shared mExcelApplication and mExcelWorkbook fields, and it shares HasCancelled
' and the bottom progress controls with the cancel button.
Imports System.IO
Imports System.Runtime
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports System.Data.OleDb
Imports Autodesk
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Microsoft
Imports Microsoft.Office.Interop
Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

    'Excel Globals

    Private Function GetMatchedViewport(CurrentRow As DataGridViewRow, GlobalSheetElementResult As ICollection(Of Element), CurrentView As View) As Viewport
        'Gets the corresponding viewport object based on group's values in listbox
        Dim FoundViewport As Viewport = Nothing

        ' Cell 2 of the row holds the sheet number; a missing value becomes "" so the comparison
        ' below never sees Nothing.
        Dim SheetNumber As String
        SheetNumber = ""
        If Not CurrentRow.Cells(2).Value Is Nothing Then SheetNumber = CurrentRow.Cells(2).Value.ToString
        Dim SheetTitle As String
        SheetTitle = ""


        ' Blank and "---" both mean the row is not placed on a sheet, so the search is skipped and
        ' Nothing is returned.
        If SheetNumber <> "" And SheetNumber <> "---" Then

            Dim MatchedSheet As ViewSheet
            MatchedSheet = Nothing

            ' Linear search over the supplied sheet elements; the first sheet whose SheetNumber
            ' equals the cell text exactly wins.
            For Each ViewSheet As Element In GlobalSheetElementResult
                Dim ItemSheet As ViewSheet
                ItemSheet = TryCast(ViewSheet, ViewSheet)
                If ItemSheet.SheetNumber = SheetNumber Then
                    MatchedSheet = ItemSheet
                    Exit For
                End If
            Next

            If MatchedSheet IsNot Nothing Then
                'first figure out the viewport title
                SheetTitle = MatchedSheet.Name

                'Match the corresponding view based on the viewtitle
                Dim ViewPortIDs As ICollection(Of ElementId)
                ' GetAllViewports returns the element ids of every viewport on the matched sheet;
                ' each is resolved through MyDoc to read its view name.
                ViewPortIDs = MatchedSheet.GetAllViewports

                For Each PortID As ElementId In ViewPortIDs
                    Dim TestViewport As Viewport
                    TestViewport = TryCast(MyDoc.GetElement(PortID), Viewport)

                    Dim vpNameParam As Parameter
                    ' VIEWPORT_VIEW_NAME holds the name of the view a viewport shows, so comparing
                    ' it with CurrentView.Name finds where this view is placed; viewports lacking
                    ' the parameter are skipped.
                    vpNameParam = TestViewport.Parameter(BuiltInParameter.VIEWPORT_VIEW_NAME)

                    If vpNameParam IsNot Nothing Then
                        If vpNameParam.AsString = CurrentView.Name Then
                            'matched view
                            FoundViewport = TestViewport
                            ' Stop at the first match, e.g. row sheet number "A101" with a
                            ' viewport named like CurrentView returns that viewport; no match
                            ' leaves FoundViewport as Nothing.
                            Exit For
                        End If
                    End If
                Next
            End If

        End If

        'Should return nothing if there is no matched viewport
        Return FoundViewport
    End Function

    ''' <summary>
    ''' Shows or hides the linked-views group and shifts GroupBoxViewsToCreate beside it or back to
    ''' the left edge, scaling the fixed pixel offsets by the screen DPI.
    ''' </summary>
    Private Sub SeeLinkedViewsCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles SeeLinkedViewsCheckBox.CheckedChanged
        'changes to form sizing based on checkbox status
        If DoneInitializing Then
            Dim scaleX As Double = 1
            Dim scaleY As Double = 1

            'if using 120 or 144 dpi, adjust sizing
            Using graphics As System.Drawing.Graphics = Me.CreateGraphics
                Dim currentDpiX As Double = graphics.DpiX
                Dim currentDpiY As Double = graphics.DpiY

                ' Scaling applies only above the 96 dpi baseline; at 144 dpi both factors become
                ' 1.5, and at or below 96 they stay 1.
                If currentDpiX > 96 Or currentDpiY > 96 Then
                    scaleX = currentDpiX / 96
                    scaleY = currentDpiY / 96
                End If
            End Using

            GroupBoxLinkedViews.Visible = SeeLinkedViewsCheckBox.Checked
            If SeeLinkedViewsCheckBox.Checked Then
                Try
                    ' At 144 dpi, Left = 451*1.5 = 676.5, which rounds to 676 when stored in the
                    ' integer property, and Width = Me.Width - 1074, leaving room for the
                    ' linked-views group on the left.
                    GroupBoxViewsToCreate.Left = 451 * scaleX
                    GroupBoxViewsToCreate.Width = Me.Width - (716 * scaleX)
                Catch ex As Exception
                    Dim tempstr2 As String
                    tempstr2 = ""
                End Try
            Else
                'reverse above
                Try
                    ' At 144 dpi, Left = 30 and Width = Me.Width - 427.5, rounded to 428, so the
                    ' group spans most of the form again.
                    GroupBoxViewsToCreate.Left = 20 * scaleX
                    GroupBoxViewsToCreate.Width = Me.Width - (285 * scaleX)
                Catch ex As Exception
                    Dim tempstr2 As String
                    tempstr2 = ""
                End Try
            End If
        End If
    End Sub

    Private Sub ShowLinkedSheetsCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles ShowLinkedSheetsCheckBox.CheckedChanged
        If DoneInitializing Then LinkedSheetsGroupBox.Visible = ShowLinkedSheetsCheckBox.Checked
    End Sub

    ''' <summary>
    ''' Acts only when this button becomes checked; the partner button's unchecked event is ignored
    ''' by its own handler, so exactly one branch runs per switch.
    ''' </summary>
    Private Sub BuildSheetListRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles BuildSheetListRadioButton.CheckedChanged
        If DoneInitializing Then
            If BuildSheetListRadioButton.Checked Then
                SheetsPerProjectGroupBox.Visible = BuildSheetListRadioButton.Checked
                SelectedTemplateTextBox.Enabled = BuildSheetListRadioButton.Checked
                BaseTemplateLabel.Enabled = BuildSheetListRadioButton.Checked
                ResetButton.Enabled = BuildSheetListRadioButton.Checked
                BrowseButton.Enabled = BuildSheetListRadioButton.Checked
                ' Choosing to build the sheet list also forces the link-sheet-list option.
                LinkSheetListRadioButton.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' The reverse of the build option: hides and disables the template controls and forces manual
    ''' sheet input.
    ''' </summary>
    Private Sub InputSheetListRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles InputSheetListRadioButton.CheckedChanged
        If DoneInitializing Then
            If InputSheetListRadioButton.Checked Then
                SheetsPerProjectGroupBox.Visible = False
                SelectedTemplateTextBox.Enabled = False
                BaseTemplateLabel.Enabled = False
                ResetButton.Enabled = False
                BrowseButton.Enabled = False
                ManualInputSheetsRadioButton.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Link-based dependents and scope-box dependents use disjoint controls; this handler and the
    ''' next one each show their set and hide the other's.
    ''' </summary>
    Private Sub CreateDependentsFromLinkRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles CreateDependentsFromLinkRadioButton.CheckedChanged
        If DoneInitializing Then
            If CreateDependentsFromLinkRadioButton.Checked Then
                LinkedDependentsGroupBox.Visible = True
                SelectParentLabel.Visible = True
                DependentNamesDataGridView.Visible = True
                DepLinkNamingLabel.Visible = True
                SelectScopeBoxLabel.Visible = False
                ProjectScopeBoxesCheckedListBox.Visible = False
                DepScopeNamingLabel.Visible = False
            End If
        End If
    End Sub

    Private Sub CreateDependentsFromScopeRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles CreateDependentsFromScopeRadioButton.CheckedChanged
        If DoneInitializing Then
            If CreateDependentsFromScopeRadioButton.Checked Then
                LinkedDependentsGroupBox.Visible = False
                SelectParentLabel.Visible = False
                DependentNamesDataGridView.Visible = False
                DepLinkNamingLabel.Visible = False
                SelectScopeBoxLabel.Visible = True
                ProjectScopeBoxesCheckedListBox.Visible = True
                DepScopeNamingLabel.Visible = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Exports every ManageViewsDataGridView row into a fresh copy of the ManageViews template,
    ''' then saves it and brings Excel to the front.
    ''' </summary>
    Private Sub ManageViewsEditInExcelButton_Click(sender As Object, e As EventArgs) Handles ManageViewsEditInExcelButton.Click
        'edit in excel
        'Replace the manage views file w the resource
        Try

            Dim saveFileDialog1 As New SaveFileDialog()

            Dim personalDir As String = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            Dim FolderDir As String = personalDir & "\BradeRia Files\"
            '// Check for existence of directory and build as required
            My.Computer.FileSystem.CreateDirectory(FolderDir)
            Dim ExcelExportFileDir As String
            Dim ExcelExportFileNameimple As String

            'Default folder is documents, but default file name is the previously used file
            If LastUsedViewFilePath <> "" Then
                ExcelExportFileDir = ExtractFolderFromPath(LastUsedViewFilePath)
            Else
                ExcelExportFileDir = FolderDir
            End If
            If LastUsedViewFilePath <> "" Then
                saveFileDialog1.FileName = ExtractFilename(LastUsedViewFilePath)
            Else
                saveFileDialog1.FileName = "ManageViews.xlsx"
            End If
            saveFileDialog1.InitialDirectory = ExcelExportFileDir
            saveFileDialog1.Filter = "Excel files|*.xls;*.xlsx;*.xlsm|All files (*.*)|*.*"

            Dim result1 As DialogResult = saveFileDialog1.ShowDialog()

            Dim filePath As String
            If result1 = DialogResult.OK Then

                filePath = saveFileDialog1.FileName
                ' Remembered even if the export later fails, so the next dialog opens on the same
                ' file.
                LastUsedViewFilePath = saveFileDialog1.FileName

                Try
                    ' Overwrites the chosen file with the embedded template bytes; if the write
                    ' fails, for example because the file is open, the error is ignored and the
                    ' existing file is opened as it is.
                    File.WriteAllBytes(filePath, My.Resources.ManageViews)
                Catch ex As Exception

                End Try

                ' The code below reads mExcelWorkbook and mExcelApplication, so this call must
                ' leave both set for filePath.
                InitializeExcel(filePath, True, Excel.XlWindowState.xlMinimized, False)

                'I need to ID the worksheet 
                For Each mWorksheet As Excel.Worksheet In mExcelWorkbook.Worksheets
                    ' A worksheet named "Sheet1" is preferred; if none is found, the first
                    ' worksheet is used instead.
                    If mWorksheet.Name = "Sheet1" Then
                        mExcelWorksheet = mWorksheet
                    End If
                Next
                If mExcelWorksheet Is Nothing Then
                    For Each mWorksheet As Excel.Worksheet In mExcelWorkbook.Worksheets
                        mExcelWorksheet = mWorksheet
                        Exit For
                    Next
                End If
                mExcelWorksheet.Activate()

                Try
                    mExcelWorksheet.Range("A2").Select()
                    ' Goto with scroll set to True scrolls A1 to the top-left corner; failures
                    ' here only affect the view and are ignored.
                    mExcelApplication.Goto(mExcelWorksheet.Range("A1"), True)

                Catch ex As Exception

                End Try


                'I need to delete old rows (or clear range not sure which is more effective)
                Dim FirstEmptyRow As Integer = 0
                Dim MyRow = 0
                ' Row 1 holds headers, so grid row i goes to sheet row i + 2.
                Dim rowOffset As Integer = 2

                'Now that we know the first empty row, I need to delete everything after this
                Dim CheckVal As String
                Try
                    MyRow = 0
                    Try
                        ' Clears columns A to P from row 2 down until column A is empty, e.g.
                        ' filled A2:A5 and empty A6 clears rows 2 to 5; rows below the first gap
                        ' in column A are left untouched.
                        While (mExcelWorksheet.Range("A" & (MyRow + rowOffset)).Value) IsNot Nothing

                            CheckVal = ""

                            If mExcelWorksheet.Range("A" & MyRow + rowOffset).Value IsNot Nothing Then
                                CheckVal = mExcelWorksheet.Range("A" & MyRow + rowOffset).Value.ToString
                            End If
                            If CheckVal = "" Then
                                Exit While
                            Else
                                mExcelWorksheet.Range("A" & MyRow + rowOffset & ":" & "P" & MyRow + rowOffset).Clear()
                            End If
                            MyRow = MyRow + 1
                        End While
                    Catch ex As Exception
                        Dim KMP2 As String
                        KMP2 = ""
                    End Try


                    ProgressBottomLabel.Text = "Exporting Data.."
                    ' The bar's value runs from 0 to Rows.Count - 1, so it never quite reaches
                    ' Maximum.
                    ProgressBarBottom.Maximum = ManageViewsDataGridView.Rows.Count
                    ProgressBottomLabel.Visible = True
                    ProgressBarBottom.Visible = True
                    ProgressBottomLabel.Refresh()
                    ProgressCancelButton.Visible = True

                    ProgressBarBottom.Value = 0

                    'now insert values from datagrid
                    MyRow = 0
                    Dim i As Integer = 0
                    While i < ManageViewsDataGridView.Rows.Count
                        ProgressBarBottom.Value = i
                        ' Every fifth row repaints the bar and runs DoEvents so queued clicks,
                        ' such as ProgressCancelButton, are processed during the export.
                        If ProgressBarBottom.Value Mod 5 = 0 Then
                            ProgressBarBottom.Refresh()
                            System.Windows.Forms.Application.DoEvents()
                        End If

                        ' Cancelling stops further writes; rows already written remain and are
                        ' still saved below.
                        If HasCancelled = True Then
                            MsgBox("User Cancelled.", MsgBoxStyle.OkOnly, "User Cancelled")
                            ProgressCancelButton.Visible = False
                            Exit While
                        End If

                        Dim ForceQuote As String
                        If ManageViewsDataGridView.Rows(i).Cells(2).Value Is Nothing Then
                            ForceQuote = ""
                        Else
                            ForceQuote = ManageViewsDataGridView.Rows(i).Cells(2).Value.ToString
                        End If
                        If ForceQuote.Length > 0 Then
                            ForceQuote = "'" + ForceQuote
                        End If

                        ' Text format must be set before the values are written so Excel keeps
                        ' entries such as sheet numbers with leading zeros in C, J and K as text
                        ' instead of converting them to numbers or dates; column C carries cell 2,
                        ' the sheet-number cell GetMatchedViewport reads.
                        mExcelWorksheet.Range("C" & (MyRow + rowOffset)).NumberFormat = "@"
                        mExcelWorksheet.Range("J" & (MyRow + rowOffset)).NumberFormat = "@"
                        mExcelWorksheet.Range("K" & (MyRow + rowOffset)).NumberFormat = "@"

                        ' Columns A to P take grid cells 0 to 15 as displayed text; a grid with
                        ' fewer than 16 columns throws here, and the outer catch reports it after
                        ' the earlier rows have been written.
                        mExcelWorksheet.Range("A" & MyRow + rowOffset).Value = ManageViewsDataGridView.Rows(i).Cells(0).FormattedValue
                        mExcelWorksheet.Range("B" & MyRow + rowOffset).Value = ManageViewsDataGridView.Rows(i).Cells(1).FormattedValue
                        mExcelWorksheet.Range("C" & MyRow + rowOffset).Value = ManageViewsDataGridView.Rows(i).Cells(2).FormattedValue
                        mExcelWorksheet.Range("D" & MyRow + rowOffset).Value = ManageViewsDataGridView.Rows(i).Cells(3).FormattedValue
                        mExcelWorksheet.Range("E" & MyRow + rowOffset).Value = ManageViewsDataGridView.Rows(i).Cells(4).FormattedValue
                        mExcelWorksheet.Range("F" & MyRow + rowOffset).Value = ManageViewsDataGridView.Rows(i).Cells(5).FormattedValue
                        mExcelWorksheet.Range("G" & MyRow + rowOffset).Value = ManageViewsDataGridView.Rows(i).Cells(6).FormattedValue
                        mExcelWorksheet.Range("H" & MyRow + rowOffset).Value = ManageViewsDataGridView.Rows(i).Cells(7).FormattedValue
                        mExcelWorksheet.Range("I" & MyRow + rowOffset).Value = ManageViewsDataGridView.Rows(i).Cells(8).FormattedValue
                        mExcelWorksheet.Range("J" & MyRow + rowOffset).Value = ManageViewsDataGridView.Rows(i).Cells(9).FormattedValue
                        mExcelWorksheet.Range("K" & MyRow + rowOffset).Value = ManageViewsDataGridView.Rows(i).Cells(10).FormattedValue
                        mExcelWorksheet.Range("L" & MyRow + rowOffset).Value = ManageViewsDataGridView.Rows(i).Cells(11).FormattedValue
                        mExcelWorksheet.Range("M" & MyRow + rowOffset).Value = ManageViewsDataGridView.Rows(i).Cells(12).FormattedValue
                        mExcelWorksheet.Range("N" & MyRow + rowOffset).Value = ManageViewsDataGridView.Rows(i).Cells(13).FormattedValue
                        mExcelWorksheet.Range("O" & MyRow + rowOffset).Value = ManageViewsDataGridView.Rows(i).Cells(14).FormattedValue
                        mExcelWorksheet.Range("P" & MyRow + rowOffset).Value = ManageViewsDataGridView.Rows(i).Cells(15).FormattedValue

                        i = i + 1
                        MyRow = MyRow + 1
                    End While

                Catch ex As Exception
                    ' Shows the error, but the cleanup, save and display steps below still run.
                    MsgBox(ex.Message)
                End Try

                ProgressBottomLabel.Text = "Idle..."
                ProgressBarBottom.Value = 0
                ProgressBottomLabel.Visible = False
                ProgressBarBottom.Visible = False
                ' Resetting HasCancelled lets the next export start uncancelled, whether this one
                ' finished, was cancelled or failed.
                HasCancelled = False
                ProgressCancelButton.Visible = False

                Try
                    mExcelApplication.WindowState = Excel.XlWindowState.xlMaximized
                Catch ex As Exception

                End Try
                ' Saves to filePath, then turns screen updating on and makes every window of the
                ' workbook visible.
                mExcelWorkbook.Save()
                mExcelApplication.ScreenUpdating = True

                For Each activewin As Excel.Window In mExcelWorkbook.Windows
                    activewin.Visible = True
                Next

                Dim MyMessage As New ModelessMessage("Finished Writing to Excel." & vbCrLf & vbCrLf & "Note: This message can be ignored and will automatically close.", "Finished Write to Excel", 0.75, 3)
                MyMessage.Show()

                Dim TestFile As New FileInfo(filePath)
                ' FileInfo.Name is the file name with its extension, e.g. "ManageViews.xlsx", used
                ' as the title to find the workbook's window, which SetForegroundWindow then
                ' brings to the front.
                Dim hwnd As IntPtr = FindWindowByTitle(TestFile.Name)

                SetForegroundWindow(hwnd)

            End If

        Catch ex As Exception
            ' Catches failures anywhere in the export, including the dialog and the Excel startup,
            ' and shows their message.
            MsgBox(ex.Message)
        End Try

    End Sub

End Class
