' These handlers on the project setup form move data between an Excel workbook, the sheet and view
' grids, and the Revit model. The Excel reload reads worksheet rows from row 2 until column A is
' empty, matches each sheet number to a row of the sheets grid, and marks differing cells in red
' without touching the model. Computing selected viewports reads the chosen views from the views
' grid and finds each view's viewport on its sheet. It can hide annotations inside a transaction
' that is always rolled back, then writes position and label values into the grid. The
' hasCancelled flag, set by the cancel button, stops both long loops and is cleared when each one
' ends, and DoneInitializing is switched off around programmatic control changes.
Imports Microsoft.Office.Interop
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI.Selection
Imports System.Text.RegularExpressions
Imports System.IO


Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Pulls sheet values from Excel into ManageSheetsDataGridView only, and the model changes
    ''' later through Apply Changes. Rows are matched by the sheet number in column A against grid
    ''' cell 0, so Excel rows whose number is not already in the grid are read but ignored.
    ''' </summary>
    Private Sub ManageSheetsReloadExcelButton_Click(sender As Object, e As EventArgs) Handles ManageSheetsReloadExcelButton.Click
        Try
            'Get latest Excel template to work off of.
            Dim pathString As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            Dim BradeRiaFolder As String = pathString & "\BradeRia Files\"
            ' CreateDirectory does nothing when the folder already exists, so the default workbook
            ' path always has a folder behind it.
            My.Computer.FileSystem.CreateDirectory(BradeRiaFolder)
            Dim ExcelPath As String = BradeRiaFolder & "ManageSheets.xlsx"
            ' A previously used workbook path takes precedence over the default ManageSheets.xlsx
            ' in the folder above.
            If LastUsedSheetFilePath <> "" Then ExcelPath = LastUsedSheetFilePath
            InitializeExcel(ExcelPath, True, Excel.XlWindowState.xlMinimized, True)

            Dim mExcelWorkSheetSheet1 As Excel.Worksheet
            For Each wrkSht As Excel.Worksheet In mExcelWorkbook.Worksheets
                If wrkSht.Name = "Sheet1" Then
                    mExcelWorkSheetSheet1 = wrkSht
                End If
            Next
            ' If no worksheet is current after InitializeExcel, the first worksheet of the
            ' workbook is used.
            If mExcelWorksheet Is Nothing Then
                For Each wrkSht As Excel.Worksheet In mExcelWorkbook.Worksheets
                    mExcelWorksheet = wrkSht
                    Exit For
                Next
            End If

            ' The grids are switched to static while cells are bulk-written, and
            ' SetDataGridViewsBackToDynamic after the loop restores them.
            SetDataGridViewstoStaticTemprorarily()
            Dim DataSoFar As Integer = 0
            Dim ProgressBarAddition As Integer = 0
            ' The Excel row read is StartingRow + ProgressBarAddition, so the first pass reads row
            ' 2 and the fourth pass reads row 5, which skips the header row.
            Dim StartingRow As Integer = 2
            Try
                'Only imports to those we have in the SheetsDataGridView.

                ProgressBottomLabel.Text = "Importing Data.."
                ' The maximum is the grid row count, and the value only advances when an Excel row
                ' matches a grid row, not for every Excel row read.
                ProgressBarBottom.Maximum = ManageSheetsDataGridView.Rows.Count
                ProgressBarBottom.Value = 0
                ProgressBottomLabel.Visible = True
                ProgressBarBottom.Visible = True
                ProgressBottomLabel.Refresh()
                ProgressCancelButton.Visible = True

                ' The loop stops at the first empty cell in column A, so rows below a gap are
                ' never read.
                While mExcelWorksheet.Range("A" & (ProgressBarAddition + StartingRow)).Value IsNot Nothing
                    Dim SheetNumberStr As String = ""
                    Try
                        SheetNumberStr = mExcelWorksheet.Range("A" & (ProgressBarAddition + StartingRow)).Value.ToString
                    Catch ex As Exception
                        Exit While
                    End Try
                    If SheetNumberStr = "" Then
                        Exit While
                    End If

                    ' Cancellation is checked once per Excel row, and again inside the grid scan
                    ' so a long scan can stop early.
                    If hasCancelled = True Then
                        MsgBox("User Cancelled.", Title:="User Cancelled")
                        ProgressCancelButton.Visible = False
                        Exit While
                    End If

                    For Each TheRow As DataGridViewRow In ManageSheetsDataGridView.Rows
                        If hasCancelled = True Then
                            ProgressCancelButton.Visible = False
                            Exit For
                        End If
                        ' Exit For after the first match means only the first grid row with this
                        ' sheet number is updated.
                        If TheRow.Cells(0).Value.ToString = SheetNumberStr Then
                            ProgressBarBottom.Value += 1
                            ' Repainting and pumping messages on every fifth match keeps the form
                            ' responsive and lets a cancel click be processed, without paying that
                            ' cost on every row.
                            If ProgressBarBottom.Value Mod 5 = 0 Then
                                ProgressBarBottom.Refresh()
                                Application.DoEvents()
                            End If

                            'TheRow contains a Sheet
                            Dim ColumnOffset As Integer = 6
                            ' Column H is imported only while grid column 7 is shown. Otherwise z
                            ' stops at 6.
                            If ManageSheetsDataGridView.Columns(7).Visible = True Then ColumnOffset = 7
                            For z = 1 To ColumnOffset
                                Dim ExcelColumnName As String
                                ' Grid cell index z maps to an Excel column letter. Cases 3 and 5
                                ' skip, so those grid cells are never overwritten. For example, z
                                ' = 6 on the third pass reads G4 into TheRow.Cells(6).
                                Select Case z
                                    Case 1 : ExcelColumnName = "B" 'Sheet Name
                                    Case 2 : ExcelColumnName = "C" 'Titleblock 
                                    Case 3 : Continue For 'Revision Numbers "D"
                                    Case 4 : ExcelColumnName = "E" 'Drawn By
                                    Case 5 : Continue For 'Checked By "F"
                                    Case 6 : ExcelColumnName = "G" 'Sheet Group 
                                    Case 7 : ExcelColumnName = "H" 'A0 Equivalent Cost
                                End Select

                                Dim TheCell = TheRow.Cells(z)
                                Dim OLDDataGridViewCellValue As String
                                ' EditedFormattedValue is the text the grid currently shows,
                                ' including an edit in progress, so the comparison is against what
                                ' the user sees.
                                OLDDataGridViewCellValue = TheCell.EditedFormattedValue

                                Dim RevitValue As String
                                ' An empty Excel cell becomes "", which clears a grid cell that
                                ' currently holds text.
                                If mExcelWorksheet.Range(ExcelColumnName & (ProgressBarAddition + StartingRow)).Value IsNot Nothing Then
                                    RevitValue = mExcelWorksheet.Range(ExcelColumnName & (ProgressBarAddition + StartingRow)).Value.ToString
                                Else
                                    RevitValue = ""
                                End If

                                ' Normalizing the case lets "TRUE" or "false" from Excel equal the
                                ' "True"/"False" text of boolean cells, so unchanged booleans are
                                ' not flagged as changes.
                                If RevitValue.ToLower = "true" Then RevitValue = "True"
                                If RevitValue.ToLower = "false" Then RevitValue = "False"
                                If OLDDataGridViewCellValue <> RevitValue Then
                                    TheCell.Value = RevitValue
                                    ' The red mark and the highlighted Discard and Apply buttons
                                    ' appear only when the cell shows the new value after
                                    ' assignment. If the grid formats it into something else, the
                                    ' colour is cleared.
                                    If TheCell.EditedFormattedValue = RevitValue Then
                                        TheCell.Style.ForeColor = System.Drawing.Color.Red
                                        ManageSheetsDiscardButton.BackColor = System.Drawing.Color.LightPink
                                        ManageSheetsApplyChangesButton.BackColor = System.Drawing.Color.LightGreen
                                    Else
                                        TheCell.Style.ForeColor = Nothing
                                    End If
                                End If
                            Next
                            Exit For
                        End If
                    Next
                    ' The loop advances to the next Excel row whether or not a grid row matched.
                    ProgressBarAddition += 1
                End While

            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
            ' This cleanup still runs after a loop error, because the inner Try catches it.
            ' Resetting hasCancelled keeps the next operation from stopping immediately.
            SetDataGridViewsBackToDynamic()
            hasCancelled = False
            ProgressBottomLabel.Text = "Idle..."
            ProgressBarBottom.Value = 0
            ProgressBottomLabel.Visible = False
            ProgressBarBottom.Visible = False
            ProgressCancelButton.Visible = False

            'Turn screen updating back on.
            mExcelApplication.ScreenUpdating = True
            For Each xlWin As Excel.Window In mExcelWorkbook.Windows
                xlWin.Visible = True
            Next
            ' The workbook is closed without saving, so the reload never alters the Excel file.
            ' The form is then reactivated before the Excel references are released.
            CloseExcelWithoutSave()
            Me.Activate()
            ReleaseExcel()

            MsgBox("Finished reloading from Excel." & vbCrLf & vbCrLf & "You must click 'Apply Changes' to affect the Revit model.", Title:="Finished Reload")


        Catch ex As Exception
            ' Failures before the inner Try, such as opening the workbook, land here and only show
            ' the message.
            MsgBox(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Replaces grid column headers with the labels Revit returns for built-in parameters through
    ''' LabelUtils.GetLabelFor, so the headers follow the language of the running Revit session.
    ''' DoneInitializing is false while headers change, so handlers gated on that flag ignore the
    ''' updates.
    ''' </summary>
    Private Sub TranslateGridHeaders()
        DoneInitializing = False
        '**************************
        'Manage Views Tab
        '**************************

        'View Name
        ManageViewsDataGridView.Columns(1).HeaderText = LabelUtils.GetLabelFor(CType(-1005112, BuiltInParameter))

        'Sheet Number/Title
        ManageViewsDataGridView.Columns(2).HeaderText = LabelUtils.GetLabelFor(CType(-1006601, BuiltInParameter))

        'Detail Number
        ManageViewsDataGridView.Columns(3).HeaderText = LabelUtils.GetLabelFor(CType(-1012202, BuiltInParameter)) 'SheetDetailNumber

        'View Template
        ManageViewsDataGridView.Columns(4).HeaderText = LabelUtils.GetLabelFor(CType(-1005204, BuiltInParameter)) 'ViewDefaultTemplateName

        'Current View Scale (of Viewport) (Different from View Scale, this is on sheet in Excel (1" = 20'-0'))
        ManageViewsDataGridView.Columns(5).HeaderText = LabelUtils.GetLabelFor(CType(-1007101, BuiltInParameter)) 'ViewDefaultScale

        'Sheet Scale
        ManageViewsDataGridView.Columns(7).HeaderText = LabelUtils.GetLabelFor(CType(-1012102, BuiltInParameter)) 'SheetScale

        'View Scale
        ManageViewsDataGridView.Columns(8).HeaderText = LabelUtils.GetLabelFor(CType(-1012103, BuiltInParameter)) 'ViewDefaultScale

        'Detail Level
        ManageViewsDataGridView.Columns(11).HeaderText = LabelUtils.GetLabelFor(CType(-1005114, BuiltInParameter)) 'DetailLevel

        '**************************
        'Manage Sheets Tab
        '**************************

        'Sheet Title
        ManageSheetsDataGridView.Columns(1).HeaderText = LabelUtils.GetLabelFor(CType(-1006601, BuiltInParameter)) 'SheetTitle

        'View Family and Family and Type
        ManageSheetsDataGridView.Columns(2).HeaderText = LabelUtils.GetLabelFor(CType(-1007400, BuiltInParameter))

        'Drawn By
        ManageSheetsDataGridView.Columns(4).HeaderText = LabelUtils.GetLabelFor(CType(-1007406, BuiltInParameter)) 'SheetDrawnBy

        DoneInitializing = True
    End Sub


    Private Sub ComputeSelectedButton_Click(sender As Object, e As EventArgs) Handles ComputeSelectedButton.Click
        RunComputeSelected()
    End Sub


    ''' <summary>
    ''' For each distinct view selected in ManageViewsDataGridView, this finds its sheet by sheet
    ''' number and its viewport by view name. It then asks GetViewPositionOnSheetFromCrop for the
    ''' position at the chosen placement and writes X, Y and label values into that view's row.
    ''' Errors for single views are collected and shown together at the end, and other views are
    ''' still processed.
    ''' </summary>
    Private Sub RunComputeSelected()
        Dim myGeneralProcedures As New GeneralTools

        Dim ViewportWasCreated As Boolean = False
        Dim ComputeErrors As String = ""
        Dim collector As ICollection(Of Element)
        ' All sheet instances are collected once and then searched for each view by sheet number.
        collector = New FilteredElementCollector(MyDoc) _
              .OfCategory(BuiltInCategory.OST_Sheets) _
              .WhereElementIsNotElementType _
              .ToElements()

        Dim cats As Categories = MyDoc.Settings.Categories

        SetDataGridViewstoStaticTemprorarily()


        ' The placement keyword is passed to GetViewPositionOnSheetFromCrop. BottomLeft is used
        ' when none of the listed buttons is checked.
        Dim VPlacement As String
        If ViewportTopLeftRadioButton.Checked Then
            VPlacement = "TopLeft"
        ElseIf ViewportTopCenterRadioButton.Checked Then
            VPlacement = "TopCenter"
        ElseIf ViewportTopRightRadioButton.Checked Then
            VPlacement = "TopRight"

        ElseIf ViewportMiddleLeftRadioButton.Checked Then
            VPlacement = "MiddleLeft"
        ElseIf ViewportMiddleCenterRadioButton.Checked Then
            VPlacement = "MiddleCenter"
        ElseIf ViewportMiddleRightRadioButton.Checked Then
            VPlacement = "MiddleRight"

        ElseIf ViewportBottomCenterRadioButton.Checked Then
            VPlacement = "BottomCenter"
        ElseIf ViewportBottomRightRadioButton.Checked Then
            VPlacement = "BottomRight"
        Else
            VPlacement = "BottomLeft"
        End If


        Try

            Dim ViewIds As New List(Of ElementId)
            ' This first pass only counts distinct views so that the progress maximum matches the
            ' work. For example, three selected cells in the row of view 101 and two in the row of
            ' view 202 give a maximum of 2.
            For Each Cell As DataGridViewCell In ManageViewsDataGridView.SelectedCells
                'Determine which row is being selected
                Dim RowString As String = ""
                RowString = CType(ManageViewsDataGridView.Rows(Cell.RowIndex).Cells(0).EditedFormattedValue, String)
                If RowString = "" Then Continue For
                ' CInt throws on a non-numeric id, which reaches the outer Catch and ends the
                ' whole run.
                Dim TheId = New ElementId(CInt(RowString))
                'Gather only one ElementId per view (so we don't run it for the same view 2, 3x, because a user selected a cell on 3 different columns.)
                If ViewIds.Contains(TheId) = False Then ViewIds.Add(TheId)
            Next

            ProgressBottomLabel.Text = "Computing positions.."
            ProgressBarBottom.Maximum = ViewIds.Count
            ProgressBarBottom.Value = 0
            ProgressBottomLabel.Visible = True
            ProgressBarBottom.Visible = True
            ProgressBottomLabel.Refresh()
            ProgressCancelButton.Visible = True
            ProgressCancelButton.Refresh()
            Application.DoEvents()

            Dim ViewIdsList As New List(Of ElementId)
            Dim CountOfViews As Integer = 0
            ' The second pass repeats the de-duplication. Each view is handled at the row of its
            ' first selected cell, and that row receives the results.
            For Each Cell As DataGridViewCell In ManageViewsDataGridView.SelectedCells
                ' CountOfViews counts every selected cell, including duplicates and blank ids, so
                ' messages are pumped on every tenth cell rather than every tenth view.
                CountOfViews = CountOfViews + 1
                'Determine which row is being selected
                Dim RowString As String = ""
                RowString = CType(ManageViewsDataGridView.Rows(Cell.RowIndex).Cells(0).EditedFormattedValue, String)
                If RowString = "" Then Continue For

                Dim TheId = New ElementId(CInt(RowString))
                If ViewIdsList.Contains(TheId) = False Then
                    ViewIdsList.Add(TheId)

                    ProgressBarBottom.Value = ProgressBarBottom.Value + 1
                    ProgressBarBottom.Refresh()
                    If CountOfViews Mod 10 = 0 Then Application.DoEvents()
                    If hasCancelled = True Then
                        MsgBox("User Cancelled.", Title:="User Cancelled")
                        ProgressCancelButton.Visible = False
                        Exit For
                    End If


                    ' Ids that do not resolve to a view are skipped and their rows are left
                    ' unchanged.
                    Dim TheView As Autodesk.Revit.DB.View = MyDoc.GetElement(TheId)
                    If TheView Is Nothing Then Continue For
                    Dim t As Transaction = Nothing
                    Try

                        Dim TheViewPort As Viewport = Nothing


                        Dim TheViewName As String = ""
                        ' The view's value for this parameter is matched against sheet numbers. An
                        ' empty value or "---" means no sheet is looked up, so no viewport is
                        ' found and nothing is written.
                        Dim tViewName As Parameter = TheView.Parameter(CType(-1006601, BuiltInParameter))
                        If Not tViewName Is Nothing Then TheViewName = tViewName.AsString

                        Dim RevitX As String = ""
                        Dim RevitY As String = ""
                        Dim ViewportName As String = ""
                        'Item 2:  Sheet Numbers
                        Dim SheetView As ViewSheet
                        If TheViewName <> "" And TheViewName <> "---" Then
                            SheetView = Nothing
                            ' Linear search over the collected sheets, where the first sheet whose
                            ' SheetNumber equals the value wins.
                            For Each ems As Element In collector
                                Dim vs As ViewSheet = TryCast(ems, ViewSheet)
                                If vs.SheetNumber = TheViewName Then
                                    SheetView = vs
                                    Exit For
                                End If
                            Next
                            If Not SheetView Is Nothing Then
                                ViewportName = SheetView.Name

                                ' The viewport is picked by its view-name parameter matching
                                ' TheView.Name, and the first match on the sheet wins.
                                Dim allVP As ICollection(Of ElementId) = SheetView.GetAllViewports
                                For Each vp As Autodesk.Revit.DB.ElementId In allVP
                                    Dim CurrentViewport As Viewport = MyDoc.GetElement(vp)
                                    Dim tViewportViewName As Parameter = CurrentViewport.Parameter(CType(-1005112, BuiltInParameter))
                                    If Not tViewportViewName Is Nothing Then
                                        If tViewportViewName.AsString = TheView.Name Then
                                            TheViewPort = CurrentViewport
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                        End If

                        ' Without a viewport the row keeps its previous values.
                        If Not TheViewPort Is Nothing Then

                            ' An invalid id (-1) means the view has no primary view. Otherwise
                            ' each visibility change is repeated on the primary view.
                            Dim PrimaryViewId As ElementId = TheView.GetPrimaryViewId
                            Dim ElemIdInvalid As New ElementId(-1)


                            ' The transaction is started only when hiding annotations is requested
                            ' and they are currently shown. Otherwise it is never started and the
                            ' position is computed on the view as it stands.
                            t = New Transaction(MyDoc, "Viewport Annotations Settings")
                            Dim AnnotationsAreAlreadyHidden As Boolean = True
                            Dim OldViewTemplate As ElementId = Nothing

                            If CheckBoxAnnotationsOff.Checked Then
                                AnnotationsAreAlreadyHidden = TheView.AreAnnotationCategoriesHidden
                                If AnnotationsAreAlreadyHidden = False Then
                                    t.Start()
                                    Try
                                        ' The template is cleared first because a view template
                                        ' can control visibility settings, and the old id is kept
                                        ' so it can be reassigned afterwards.
                                        OldViewTemplate = TheView.ViewTemplateId

                                        If OldViewTemplate <> ElemIdInvalid Then
                                            PrimaryViewId = TheView.GetPrimaryViewId
                                            If PrimaryViewId <> ElemIdInvalid Then
                                                Dim PrimaryView As Autodesk.Revit.DB.View = MyDoc.GetElement(PrimaryViewId)
                                                PrimaryView.ViewTemplateId = ElemIdInvalid
                                                TheView.ViewTemplateId = ElemIdInvalid
                                            Else
                                                TheView.ViewTemplateId = ElemIdInvalid
                                            End If
                                        End If

                                    Catch ex As Exception
                                        ' A failure while clearing the template is ignored, and
                                        ' hiding annotations is still attempted.
                                        Dim Failed As String = ""
                                    End Try

                                    If AnnotationsAreAlreadyHidden = False Then

                                        TheView.AreAnnotationCategoriesHidden = True
                                        If PrimaryViewId <> ElemIdInvalid Then
                                            Dim PrimaryView As Autodesk.Revit.DB.View = MyDoc.GetElement(PrimaryViewId)
                                            PrimaryView.AreAnnotationCategoriesHidden = True
                                        End If

                                    End If

                                    Try
                                        ' The category with this built-in id is also hidden in the
                                        ' view and in its primary view. A missing category or a
                                        ' failure here is ignored.
                                        Dim TheCategory As Category = cats(CType(-2001260, BuiltInCategory))
                                        If TheCategory IsNot Nothing Then
                                            TheView.SetCategoryHidden(TheCategory.Id, True)
                                            If PrimaryViewId <> ElemIdInvalid Then
                                                Dim PrimaryView As Autodesk.Revit.DB.View = MyDoc.GetElement(PrimaryViewId)
                                                PrimaryView.SetCategoryHidden(TheCategory.Id, True)
                                            End If

                                        End If
                                    Catch ex As Exception
                                        Dim Fail As String = ""
                                    End Try


                                    ' The two calls use swapped point pairs, from the origin to
                                    ' (0.25, 0.25, 0) and then back, inside the open transaction
                                    ' after the visibility changes.
                                    myGeneralProcedures.MoveAtoB(MyDoc, TheViewPort, New XYZ(0, 0, 0), New XYZ(0.25, 0.25, 0))
                                    myGeneralProcedures.MoveAtoB(MyDoc, TheViewPort, New XYZ(0.25, 0.25, 0), New XYZ(0, 0, 0))
                                End If
                            End If

                            ' The position depends on the view's crop, the viewport, the sheet and
                            ' the placement keyword.
                            Dim ThisXYZ As XYZ = myGeneralProcedures.GetViewPositionOnSheetFromCrop(TheView, TheViewPort, SheetView, VPlacement, True, MyDoc)

                            ' Revit's internal length unit is the foot, so the coordinates are
                            ' passed through ConvertFeetToProjectUnits before being stored as
                            ' text.
                            RevitX = ConvertFeetToProjectUnits(ThisXYZ.X).ToString
                            RevitY = ConvertFeetToProjectUnits(ThisXYZ.Y).ToString

                            ' Handlers that check DoneInitializing skip these programmatic cell
                            ' writes.
                            DoneInitializing = False
                            ManageViewsDataGridView.Rows(Cell.RowIndex).Cells(9).Value = RevitX
                            ManageViewsDataGridView.Rows(Cell.RowIndex).Cells(10).Value = RevitY
                            ' Cells 9 and 10 take the converted X and Y. Label line length and the
                            ' label offset X and Y in cells 13 to 15 are written unconverted.
                            ManageViewsDataGridView.Rows(Cell.RowIndex).Cells(13).Value = TheViewPort.LabelLineLength

                            ManageViewsDataGridView.Rows(Cell.RowIndex).Cells(14).Value = TheViewPort.LabelOffset.X
                            ManageViewsDataGridView.Rows(Cell.RowIndex).Cells(15).Value = TheViewPort.LabelOffset.Y

                            DoneInitializing = True


                            ' The restore steps run only when the transaction was started. They
                            ' are followed by RollBack, so none of the temporary template or
                            ' visibility edits reach the model.
                            If CheckBoxAnnotationsOff.Checked Then
                                If AnnotationsAreAlreadyHidden = False Then
                                    If AnnotationsAreAlreadyHidden = False Then
                                        TheView.AreAnnotationCategoriesHidden = False
                                        If PrimaryViewId <> ElemIdInvalid Then
                                            Dim PrimaryView As Autodesk.Revit.DB.View = MyDoc.GetElement(PrimaryViewId)
                                            PrimaryView.AreAnnotationCategoriesHidden = False
                                        End If
                                    End If

                                    Try
                                        If OldViewTemplate <> ElemIdInvalid Then
                                            PrimaryViewId = TheView.GetPrimaryViewId
                                            TheView.ViewTemplateId = OldViewTemplate
                                            If PrimaryViewId <> ElemIdInvalid Then
                                                Dim PrimaryView As Autodesk.Revit.DB.View = MyDoc.GetElement(PrimaryViewId)
                                                PrimaryView.ViewTemplateId = OldViewTemplate
                                            End If
                                        End If
                                    Catch ex As Exception
                                        Dim Fail As String = ""
                                    End Try
                                    t.RollBack()
                                End If
                            End If

                        End If
                    Catch ex As Exception
                        ' On failure, an open transaction is rolled back and disposed, a
                        ' "ViewName: message" line is added to the error text, and the loop
                        ' continues with the next view.
                        If t IsNot Nothing Then
                            If t.HasStarted() AndAlso Not t.HasEnded() Then t.RollBack()
                            t.Dispose()
                        End If
                        ComputeErrors &= TheView.Name & ": " & ex.Message & vbCrLf
                    End Try
                End If
            Next
        Catch ex As Exception
            ' Failures outside the per-view handling end the run but still reach the cleanup
            ' below.
            ComputeErrors &= ex.Message & vbCrLf
        End Try

        ' The grids are restored and the cancel flag and progress controls are reset. Any
        ' collected errors are then shown in one message box.
        SetDataGridViewsBackToDynamic()
        hasCancelled = False
        ProgressCancelButton.Visible = False
        ProgressBottomLabel.Text = "Idle..."
        ProgressBarBottom.Value = 0
        ProgressBottomLabel.Visible = False
        ProgressBarBottom.Visible = False
        If ComputeErrors <> "" Then MsgBox(ComputeErrors, Title:="Compute Selected Viewports")

        ' The completion notice is modeless, so it does not block the form.
        Dim ModelessForm As ModelessMessage = New ModelessMessage("Done computing selected viewports." & vbCrLf & vbCrLf & "Note: This message can be ignored and will automatically close.", "Compute Selected Viewports", 0.75, 3)
        ModelessForm.StartPosition = FormStartPosition.Manual
        Try
            ' The notice is placed at the bottom-right corner of the working area of its screen,
            ' and if that placement fails it is still shown.
            Dim workingArea As System.Drawing.Rectangle = Screen.GetWorkingArea(ModelessForm)
            ModelessForm.Location = New System.Drawing.Point(workingArea.Right - ModelessForm.Size.Width, workingArea.Bottom - ModelessForm.Size.Height)
        Catch ex As Exception
            Dim Failure As String = ex.Message
        End Try
        ModelessForm.Show()

    End Sub

    Private Sub SelectedTemplateOnViewTabComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SelectedTemplateOnViewTabComboBox.SelectedIndexChanged
        ' The DoneInitializing guard ignores programmatic selection changes. The flag is off while
        ' the text box and the stored path are updated, so their own handlers do not re-enter.
        If DoneInitializing = True Then
            DoneInitializing = False
            SelectedTemplateTextBox.Text = SelectedTemplateOnViewTabComboBox.Text
            MyFilePath = SelectedTemplateOnViewTabComboBox.Text
            UpdateIniWithLatestPath(MyFilePath, True)
            DoneInitializing = True
            ' The template arrays are loaded from the chosen workbook before the sheet and view
            ' lists are refreshed, because the refreshes read those arrays.
            SetTemplateArraysFromExcel(SelectedTemplateOnViewTabComboBox.Text)
            RefreshSheetListFromModifiedTemplate()
            RefreshViewListFromModifiedTemplate()
        End If
    End Sub


    Private Sub ResetOnViewTabButton_Click(sender As Object, e As EventArgs) Handles ResetOnViewTabButton.Click
        ResetTemplatesButtonAction()
    End Sub

    Private Sub BrowseOnViewTabButton_Click(sender As Object, e As EventArgs) Handles BrowseOnViewTabButton.Click
        BrowseForTemplateAction()
    End Sub

    ''' <summary>
    ''' Opens one of two video pages, chosen by the Windows user domain name. If the launch fails, a
    ''' fallback message is shown.
    ''' </summary>
    Private Sub WatchVideoButton_Click(sender As Object, e As EventArgs) Handles WatchVideoButton.Click
        Try
            If (System.Environment.UserDomainName.ToUpper.Contains("GARNETRA") = True) Or (System.Environment.UserDomainName.ToUpper = "TT") Then
                System.Diagnostics.Process.Start("https://youtu.be/np6o1TEbWZs")
            Else
                System.Diagnostics.Process.Start("https://www.youtube.com/watch?v=OecZ-h6rQhw&list=UUhjE1VN4k4gjyJ5-LXw6SQA")
            End If
        Catch ex As Exception
            MsgBox("Unable to open video.  Please go to www.zenvarexprojects.example and click on the video link.", Title:="Web error")
        End Try
    End Sub

    ''' <summary>
    ''' Opens the documentation page with the system's default handler, or shows a fallback message
    ''' if that fails.
    ''' </summary>
    Private Sub ViewUserGuideButton_Click(sender As Object, e As EventArgs) Handles ViewUserGuideButton.Click
        Try
            System.Diagnostics.Process.Start("http://www.zenvarexprojects.example/Revit_To_Excel_and_Shared_Parameters_Tools_Documentation.html")
        Catch ex As Exception
            MsgBox("Unable to open documentation.  Please go to www.zenvarexprojects.example and click on the documentation tab.", Title:="Web error")
        End Try
    End Sub

    ''' <summary>
    ''' Sets the shared flag that the reload and compute loops poll. Each loop clears it when it
    ''' ends.
    ''' </summary>
    Private Sub ProgressCancelButton_Click(sender As Object, e As EventArgs) Handles ProgressCancelButton.Click
        hasCancelled = True
        ProgressCancelButton.Visible = False
    End Sub

    ''' <summary>
    ''' The translation dialog is modal, and this form is retranslated as soon as it closes. Other
    ''' windows need the tool to be reopened, as the message says.
    ''' </summary>
    Private Sub LanguageOptionsButton_Click(sender As Object, e As EventArgs) Handles LanguageOptionsButton.Click
        Dim RFT As New RFTranslate("Parameter Linker")
        RFT.ShowDialog()
        MsgBox("You will need to close and reopen the tool to see all translation changes.", Title:="Translation Changes")
        FileRoutines.TranslateThisForm(Me, False)

    End Sub

End Class
