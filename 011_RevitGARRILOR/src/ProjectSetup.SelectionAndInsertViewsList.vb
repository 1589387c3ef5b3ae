' Backs several tabs of the project setup form. On the sheets and views tabs it turns grid
' selections into Revit element ids, using column 0 of each selected row. It then either saves the
' selected sheets as a named print sheet set or shrinks the annotation crop of the selected views,
' each inside one Revit transaction. On the Insert Views tab it gathers printable views, schedules
' and view-free sheets from a chosen RVT file into CurrentListOfInsertViewsAvailable, shows them
' in a searchable grid, and copies picked rows into a second grid, where rows whose file is
' missing are marked red. The DoneInitializing flag is cleared around programmatic control changes
' so that handlers which check it do nothing while those changes are made.
Imports System.ComponentModel
Imports System.DirectoryServices.AccountManagement
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Saves the selected sheets as a named sheet set. Ids come from column 0 of each selected
    ''' cell's row. A row with several selected cells yields its id once, because the list is
    ''' checked before adding.
    ''' </summary>
    Private Sub ButtonSaveAsPrintSheetSet_Click(sender As Object, e As EventArgs) Handles ButtonSaveAsPrintSheetSet.Click

        Dim sheetids As New List(Of ElementId)
        For Each c As DataGridViewCell In ManageSheetsDataGridView.SelectedCells
            Dim myidstr As String = ""
            myidstr = ManageSheetsDataGridView.Rows(c.RowIndex).Cells(0).EditedFormattedValue
            If myidstr = "" Then Continue For
            Dim myid As New ElementId(CInt(myidstr))
            If Not sheetids.Contains(myid) Then
                sheetids.Add(myid)
            End If
        Next

        Dim newname As String = ""

        ' The prompt counts distinct ids, including any that later turn out not to be sheets.
        ' InputBox returns an empty string on Cancel, so cancelling and entering no name both stop
        ' here, before any transaction is started.
        newname = InputBox(CStr(sheetids.Count) & " sheets selected. New Sheet Set Name:", "Sheet Set Name")
        If newname = "" Then
            MsgBox("Sheet Set Not Saved.", , "Cancelled")
            Exit Sub
        End If

        Dim mytx As New Transaction(MyDoc, "Create Sheet Set")
        mytx.Start()

        Try

            Dim sheetset As New ViewSet
            For Each myid In sheetids
                Dim el As Element = MyDoc.GetElement(myid)
                ' Ids whose element is gone, or is not a ViewSheet, are skipped silently, so the
                ' saved set can hold fewer sheets than the prompt reported.
                If Not el Is Nothing Then
                    Dim mysheet As ViewSheet = TryCast(el, ViewSheet)
                    If mysheet IsNot Nothing Then
                        sheetset.Insert(mysheet)
                    End If
                End If
            Next

            Dim pm As PrintManager = MyDoc.PrintManager
            ' The print range is switched to Select so the view set assigned below is what the
            ' ViewSheetSetting stores under the new name.
            pm.PrintRange = PrintRange.Select
            Dim vss As ViewSheetSetting = pm.ViewSheetSetting
            vss.CurrentViewSheetSet.Views = sheetset
            vss.SaveAs(newname)

        Catch ex As Exception
            MsgBox("Unable to create Sheet Set: " & ex.Message, , "Unable to Create Sheet Set")
            mytx.RollBack()
            Exit Sub
        End Try

        mytx.Commit()

        MsgBox("Completed Sheet Set Creation.", , "Create Sheet Set")

    End Sub

#Region "Selection"

#Region "Manage Sheets"

    Private Sub ManageSheetsSearchBox_TextChanged(sender As Object, e As EventArgs) Handles ManageSheetsSearchBox.TextChanged
        ' Each keystroke restarts the timer, so the sheet lists are refreshed only once typing
        ' pauses for the timer's interval, not on every character.
        SheetsSearchTimer.Stop()
        SheetsSearchTimer.Start()
    End Sub

    Private Sub SheetsSearchTimer_Tick(sender As Object, e As EventArgs) Handles SheetsSearchTimer.Tick
        ' The timer is stopped first so one pause in typing causes exactly one refresh.
        SheetsSearchTimer.Stop()

        RefreshCurrentSheetsLists()

        ' Focus is put back in the search box and the caret moved to the end, so the user can keep
        ' typing after the refresh. A failure to place the caret is ignored.
        ManageSheetsSearchBox.Focus()
        Try
            ManageSheetsSearchBox.Select(ManageSheetsSearchBox.Text.Length, 0)
        Catch ex As Exception
            Dim x As String = "" ' no-op
        End Try

        ' A tinted background signals that a filter is active. Clearing the text restores the
        ' default color.
        If Not ManageSheetsSearchBox.Text = "" Then
            ManageSheetsSearchBox.BackColor = System.Drawing.Color.LightGoldenrodYellow
        Else
            ManageSheetsSearchBox.BackColor = System.Drawing.Color.Empty
        End If

    End Sub

    Private Sub ManageSheetsDataGridView_SelectionChanged(sender As Object, e As EventArgs) Handles ManageSheetsDataGridView.SelectionChanged

        ' SelectedCells has one entry per cell, so ids are deduplicated to count rows. For
        ' example, three selected cells in one row count as one sheet. Rows with a blank id are
        ' not counted.
        Dim sheetids As New List(Of String)
        For Each c As DataGridViewCell In ManageSheetsDataGridView.SelectedCells
            Dim myidstr As String = ""
            myidstr = ManageSheetsDataGridView.Rows(c.RowIndex).Cells(0).EditedFormattedValue
            If myidstr = "" Then Continue For
            If Not sheetids.Contains(myidstr) Then
                sheetids.Add(myidstr)
            End If
        Next

        LabelNumSelectedSheets.Text = CStr(sheetids.Count) & " Selected Sheets"

    End Sub

#End Region

#Region "Project Views"

    Private Sub ManageViewsDataGridView_SelectionChanged(sender As Object, e As EventArgs) Handles ManageViewsDataGridView.SelectionChanged

        ' Counts distinct view ids the same way as the sheets grid, so several selected cells in
        ' one row count as one view.
        Dim viewids As New List(Of String)
        For Each c As DataGridViewCell In ManageViewsDataGridView.SelectedCells
            Dim myidstr As String = ""
            myidstr = ManageViewsDataGridView.Rows(c.RowIndex).Cells(0).EditedFormattedValue
            If myidstr = "" Then Continue For
            If Not viewids.Contains(myidstr) Then
                viewids.Add(myidstr)
            End If
        Next

        LabelNumSelectedViews.Text = CStr(viewids.Count) & " Selected Views"

    End Sub

    Private Sub ButtonMinAnnotationCrop_Click(sender As Object, e As EventArgs) Handles ButtonMinAnnotationCrop.Click

        ' Messages are collected per view and shown together after the transaction ends. An
        ' identical message is stored only once.
        Dim errormsgs As New List(Of String)
        Dim myviewids As New List(Of ElementId)
        For Each c As DataGridViewCell In ManageViewsDataGridView.SelectedCells
            Dim myidstr As String = ""
            myidstr = ManageViewsDataGridView.Rows(c.RowIndex).Cells(0).EditedFormattedValue
            If myidstr = "" Then Continue For
            Dim myid As New ElementId(CInt(myidstr))
            If Not myviewids.Contains(myid) Then myviewids.Add(myid)
        Next

        Dim tx As New Transaction(MyDoc, "Minimize Annotation Crop")
        ' The button stays disabled for the whole run so the operation cannot be started again
        ' while it is in progress.
        ButtonMinAnnotationCrop.Enabled = False
        tx.Start()
        Dim report As String = ""

        Try
            ProgressBottomLabel.Text = "Minimize Annotation Crop.."
            ' The bar's maximum equals the number of distinct views, so it reaches full after the
            ' last view.
            ProgressBarBottom.Maximum = myviewids.Count
            ProgressBarBottom.Value = 0
            ProgressBottomLabel.Visible = True
            ProgressBarBottom.Visible = True
            ProgressBottomLabel.Refresh()
            Me.Refresh()
            Application.DoEvents()

            For Each myviewid In myviewids
                Try
                    ProgressBarBottom.Value = ProgressBarBottom.Value + 1
                    ProgressBarBottom.Refresh()
                    ' Messages are pumped every fifth view (values 5, 10, 15 and so on) to keep
                    ' the form responsive without yielding on every step.
                    If ProgressBarBottom.Value Mod 5 = 0 Then Application.DoEvents()

                    ' CType throws if the id names an element that is not a View. The per-view Try
                    ' catches this and moves on to the next id.
                    Dim myview As Autodesk.Revit.DB.View = CType(MyDoc.GetElement(myviewid), Autodesk.Revit.DB.View)
                    If Not myview Is Nothing Then

                        'Report Ownership if Workshared
                        If MyDoc.IsWorkshared = True Then
                            ' In a workshared model, a view checked out by someone else cannot be
                            ' edited, so it is skipped and its current owner is recorded for the
                            ' error list.
                            Dim status As CheckoutStatus = WorksharingUtils.GetCheckoutStatus(MyDoc, myviewid)
                            If status = CheckoutStatus.OwnedByOtherUser Then
                                Dim tooltipuser As WorksharingTooltipInfo = WorksharingUtils.GetWorksharingTooltipInfo(MyDoc, myviewid)
                                Dim viewerror As String = "View: " & myview.Name & " is owned by another user and was skipped. Current owner is " & tooltipuser.Owner
                                If errormsgs.Contains(viewerror) = False Then errormsgs.Add(viewerror)
                                Continue For
                            End If
                        End If

                        Dim vcrsm As ViewCropRegionShapeManager = myview.GetCropRegionShapeManager
                        If Not vcrsm Is Nothing Then
                            ' Views that cannot have an annotation crop are left untouched.
                            If vcrsm.CanHaveAnnotationCrop = True Then
                                ' Revit lengths are in feet, so 1/96 of a foot is one eighth of an
                                ' inch. Each of the four sides is set to that same small offset.
                                vcrsm.BottomAnnotationCropOffset = 1 / 96
                                vcrsm.TopAnnotationCropOffset = 1 / 96
                                vcrsm.LeftAnnotationCropOffset = 1 / 96
                                vcrsm.RightAnnotationCropOffset = 1 / 96
                            End If
                        End If

                    End If
                Catch ex As Exception
                    ' An exception on one view is swallowed, so the remaining views are still
                    ' processed within the same transaction.
                    Dim e2b As String = ""
                End Try
            Next
        Catch ex As Exception
            MsgBox("Error: " & ex.Message)
        End Try

        ProgressBottomLabel.Text = "Idle..."
        ProgressBarBottom.Value = 0
        ProgressBottomLabel.Visible = False
        ProgressBarBottom.Visible = False

        ' The commit runs even after the outer Catch, so offsets already applied to earlier views
        ' are kept.
        tx.Commit()
        ButtonMinAnnotationCrop.Enabled = True

        Try
            If errormsgs.Count > 0 Then
                ' Skipped views are listed in an ErrorViewer dialog, and the final message box
                ' appears only after that dialog is closed.
                Dim newform As New ErrorViewer
                For Each myerr In errormsgs
                    newform.CircuitsListBox.Items.Add(myerr)
                Next
                newform.ShowDialog()
            End If
        Catch ex As Exception
            MsgBox("Unable to display list of errors.")
        End Try

        MsgBox("Done minimizing annotation crop." & vbCrLf & vbCrLf & report, , "Minimize Annotation Crop")

    End Sub

    Private Sub CheckBoxAnnotationsOff_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxAnnotationsOff.CheckedChanged
        ' Ignored while the form is still loading, so the initial checkbox setup does not trigger
        ' list refreshes.
        If Not DoneInitializing Then Exit Sub

        If ManageViewportLocationsCheckBox.Checked Then
            RefreshProjectViewsLists(ManageViewportLocationsCheckBox.Checked)
            RefreshLinkedViewsLists(ManageViewportLocationsCheckBox.Checked)

            If ManageViewportLocationsCheckBox.Checked Then
                ComputeSelectedButton.Visible = False
                ' With the linked viewports grid visible, the views grid is 290 pixels narrower
                ' (597 rather than 307 less than the form width) to make room for it.
                ManageViewsDataGridView.Width = Me.Width - 597
            Else
                ComputeSelectedButton.Visible = True
                ManageViewsDataGridView.Width = Me.Width - 307
            End If

            LinkedViewportsDataGridView.Visible = ManageViewportLocationsCheckBox.Checked
            LinkedViewportsLabel.Visible = ManageViewportLocationsCheckBox.Checked
            ManageViewsPasteXYButton.Visible = ManageViewportLocationsCheckBox.Checked
            ManageviewspasteLabel.Visible = ManageViewportLocationsCheckBox.Checked
        End If

    End Sub

#End Region

#End Region

#Region "Revit Document, Progress Bar"

    Private Sub CheckBoxUseCurrentModelForLink_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxUseCurrentModelForLink.CheckedChanged
        ' Ignored during initialization, like the other checkbox handlers.
        If Not DoneInitializing Then Exit Sub

        If CheckBoxUseCurrentModelForLink.Checked = True Then
            ' The current combo text is remembered so that unchecking restores the link that was
            ' chosen before.
            PreviouslySelectedLink = LinkedModelComboBox.Text
            LinkedModelComboBox.Text = GetDocCentralName(MyDoc)
        Else
            LinkedModelComboBox.Text = PreviouslySelectedLink
        End If

        ' The linked views list is rebuilt from whichever model name the combo box now shows.
        RefreshLinkedViewsLists(ManageViewportLocationsCheckBox.Checked)

    End Sub

#End Region

#Region "Insert Views Tab"

    Private Sub ButtonSelectRVTFile_Click(sender As Object, e As EventArgs) Handles ButtonSelectRVTFile.Click
        SelectRVTFile()
    End Sub

    Private Sub SelectRVTFile()
        Dim ofd As New OpenFileDialog

        ' The start folder is set only for users in this one domain, and only when the converted
        ' path exists. Otherwise the dialog opens in its default location.
        If Environment.UserDomainName.ToUpper = "TT" Then
            Dim startpath As String = "\\fileserver1.example\Revit\Details"
            startpath = FileRoutines.ConvertPathToClosestTTNetworkResource(startpath)
            If IO.Directory.Exists(startpath) Then ofd.InitialDirectory = startpath
        End If

        ofd.Filter = "Revit|*.rvt|All files (*.*)|*.*"
        Dim okd As DialogResult = ofd.ShowDialog()
        If okd = DialogResult.OK Then
            Try
                ' DoneInitializing is cleared while the path text is set, so handlers that check
                ' it ignore this change. The list is then loaded explicitly.
                DoneInitializing = False
                TextBoxRVTFilePath.Text = ofd.FileName
                DoneInitializing = True

                GetCurrentViewListFromRVTFile(TextBoxRVTFilePath.Text)
                FillDataGridFromCurrentViewList()
            Catch ex As Exception
                MsgBox("Cannot load File: " & ofd.FileName & vbCrLf & "Error: " & ex.ToString)
            End Try
        End If
    End Sub

    Private Sub GetCurrentViewListFromRVTFile(RVTFilePath As String)

        Dim SourceDoc As Autodesk.Revit.DB.Document = Nothing
        ' A document already open in the session is reused when its PathName matches the chosen
        ' path exactly. Otherwise the file is opened, if it exists.
        For Each curDoc As Document In MyApp.Application.Documents
            If RVTFilePath = curDoc.PathName Then SourceDoc = curDoc 'Found the doc already loaded in session
        Next

        'If not loaded in session, open doc
        If SourceDoc Is Nothing And IO.File.Exists(RVTFilePath) Then
            Try
                SourceDoc = RevitCommandData.Application.Application.OpenDocumentFile(RVTFilePath)
            Catch ex As Exception
                ' If opening fails, SourceDoc stays Nothing. The list below is still cleared, so
                ' the grid ends up empty.
                MsgBox("The following document failed to load: " & RVTFilePath & vbCrLf & ex.Message, , "Load Failed")
            End Try
        End If

        CurrentListOfInsertViewsAvailable.Clear()
        Dim mycat1 As Autodesk.Revit.DB.ElementId = New Autodesk.Revit.DB.ElementId(BuiltInCategory.OST_Sheets) 'All Sheets
        Dim mycat2 As Autodesk.Revit.DB.ElementId = New Autodesk.Revit.DB.ElementId(BuiltInCategory.OST_Schedules) 'All Schedules
        Dim mycat3 As Autodesk.Revit.DB.ElementId = New Autodesk.Revit.DB.ElementId(BuiltInCategory.OST_Views) 'All other Views
        ' The collector keeps only elements in the Sheets, Schedules or Views categories, those Insert Views finds them in.
        Dim mycategories As Autodesk.Revit.DB.LogicalOrFilter = New Autodesk.Revit.DB.LogicalOrFilter(New ElementCategoryFilter(mycat1), New LogicalOrFilter(New ElementCategoryFilter(mycat2), New ElementCategoryFilter(mycat3)))

        ' Each element can match at most one of the three blocks below, because their view types
        ' (elevation, section, 3D and detail; schedule; drawing sheet) do not overlap. No view is
        ' therefore added twice.
        If Not SourceDoc Is Nothing Then
            Dim mylist As IList(Of Autodesk.Revit.DB.Element) = New Autodesk.Revit.DB.FilteredElementCollector(SourceDoc).WherePasses(mycategories).WhereElementIsNotElementType.ToElements

            For Each myelem As Autodesk.Revit.DB.Element In mylist
                'Major Views and Perspective views
                If TypeOf myelem Is Autodesk.Revit.DB.View Then
                    Dim myview As Autodesk.Revit.DB.View = TryCast(myelem, Autodesk.Revit.DB.View)
                    ' Only non-template, printable elevation, section, 3D and detail views are
                    ' offered. Plans and other view types are left out.
                    If Not myview.IsTemplate And (myview.CanBePrinted = True) And (myview.ViewType = Autodesk.Revit.DB.ViewType.Elevation Or myview.ViewType = Autodesk.Revit.DB.ViewType.Section Or myview.ViewType = Autodesk.Revit.DB.ViewType.ThreeD Or myview.ViewType = Autodesk.Revit.DB.ViewType.Detail) Then
                        CurrentListOfInsertViewsAvailable.Add(myview)
                    End If
                End If

                'Add Schedules
                If TypeOf myelem Is Autodesk.Revit.DB.View And Not TypeOf myelem Is Autodesk.Revit.DB.ViewSheet Then
                    Dim myview As Autodesk.Revit.DB.View = TryCast(myelem, Autodesk.Revit.DB.View)
                    If Not myview.IsTemplate And myview.ViewType = Autodesk.Revit.DB.ViewType.Schedule Then
                        Dim myschedule As Autodesk.Revit.DB.ViewSchedule = TryCast(myelem, Autodesk.Revit.DB.ViewSchedule)
                        ' Only schedules that are not view specific are offered.
                        If (myschedule.ViewSpecific = False) Then
                            CurrentListOfInsertViewsAvailable.Add(myview)
                        End If
                    End If
                End If

                'Add only Sheets that have no Major, Perspective, Schedule or Legend Views Placed on Sheet.
                If TypeOf myelem Is Autodesk.Revit.DB.ViewSheet Then
                    Dim myview As Autodesk.Revit.DB.View = TryCast(myelem, Autodesk.Revit.DB.View)
                    If Not myview.IsTemplate And myview.CanBePrinted And myview.ViewType = Autodesk.Revit.DB.ViewType.DrawingSheet Then
                        Dim mysheet As Autodesk.Revit.DB.ViewSheet = TryCast(myelem, Autodesk.Revit.DB.ViewSheet)
                        ' A sheet is offered only if none of its placed views is anything other
                        ' than a legend, schedule or sheet. For example, a sheet holding just a
                        ' legend and a schedule is added, a sheet with a section is not, and a
                        ' sheet with no placed views is added.
                        Dim myplacedviews As HashSet(Of Autodesk.Revit.DB.ElementId) = mysheet.GetAllPlacedViews
                        Dim SheetHasValidViews As Boolean = False
                        For Each placedviewid In myplacedviews
                            Dim myel As Element = SourceDoc.GetElement(placedviewid)
                            If Not myel Is Nothing Then
                                Dim placedview As Autodesk.Revit.DB.View = TryCast(myel, Autodesk.Revit.DB.View)
                                If Not placedview Is Nothing Then
                                    If (Not placedview.ViewType = Autodesk.Revit.DB.ViewType.Legend) And (Not placedview.ViewType = Autodesk.Revit.DB.ViewType.Schedule) And (Not placedview.ViewType = Autodesk.Revit.DB.ViewType.DrawingSheet) Then
                                        SheetHasValidViews = True
                                    End If
                                End If
                            End If
                        Next
                        If SheetHasValidViews = False Then
                            CurrentListOfInsertViewsAvailable.Add(myview)
                        End If
                    End If
                End If

            Next
        End If
    End Sub

    Private Sub FillDataGridFromCurrentViewList()
        ' The grid is always rebuilt from CurrentListOfInsertViewsAvailable, so the search only
        ' hides rows and never changes the underlying list.
        DataGridInsertViewList.Rows.Clear()

        If InsertViewsSearchBox.Text = "" Then
            For Each myview In CurrentListOfInsertViewsAvailable
                Dim viewname As String = myview.Name
                If myview.ViewType = ViewType.DrawingSheet Then
                    Dim mysheet As ViewSheet = TryCast(myview, ViewSheet)
                    ' Sheets are shown as "number: name", and the search below matches against
                    ' that combined text.
                    viewname = mysheet.SheetNumber & ": " & myview.Name
                End If
                DataGridInsertViewList.Rows.Add(viewname, myview.ViewType.ToString, myview.Document.PathName)
            Next
        Else
            For Each myview In CurrentListOfInsertViewsAvailable
                Dim viewname As String = myview.Name
                If myview.ViewType = ViewType.DrawingSheet Then
                    Dim mysheet As ViewSheet = TryCast(myview, ViewSheet)
                    viewname = mysheet.SheetNumber & ": " & myview.Name
                End If
                ' The search is a case-insensitive substring match on any of the three columns.
                ' For example, typing "sec" matches every view whose type is Section.
                If viewname.ToLower.Contains(InsertViewsSearchBox.Text.ToLower) Or
                    myview.ViewType.ToString.ToLower.Contains(InsertViewsSearchBox.Text.ToLower) Or
                    myview.Document.PathName.ToLower.Contains(InsertViewsSearchBox.Text.ToLower) Then
                    DataGridInsertViewList.Rows.Add(viewname, myview.ViewType.ToString, myview.Document.PathName)
                End If
            Next
        End If
        DataGridInsertViewList.AutoResizeRows()
        DataGridInsertViewList.AutoResizeColumns()
        ' The grid is sorted ascending on its first column (Columns(0): Mono's GetFirstColumn(None) gives Nothing).
        DataGridInsertViewList.Sort(DataGridInsertViewList.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
    End Sub

    Private Sub AddToListButton_Click(sender As Object, e As EventArgs) Handles AddToListButton.Click
        AddSelectedViewsToList()
    End Sub

    Private Sub AddSelectedViewsToList()
        ' Only whole selected rows count. Selecting cells without selecting their rows adds
        ' nothing.
        Dim RowsSelected As Integer = DataGridInsertViewList.SelectedRows.Count
        If RowsSelected = 0 Then Exit Sub

        ' DoneInitializing stays False while rows are added and paths are converted, so handlers
        ' that check it stay idle until the list is complete.
        DoneInitializing = False

        For Index As Integer = 0 To RowsSelected - 1
            Dim mySelectedRow As DataGridViewRow = DataGridInsertViewList.SelectedRows(Index)
            Dim AlreadyExists As Boolean = False
            For Each item As DataGridViewRow In DataGridViewInsertViewsSelected.Rows
                ' A row counts as a duplicate only when name, type and file path all match. The
                ' same view name coming from two different files is therefore added twice.
                If item.Cells(0).Value = mySelectedRow.Cells(0).Value And
                                    item.Cells(1).Value = mySelectedRow.Cells(1).Value And
                                    item.Cells(2).Value = mySelectedRow.Cells(2).Value Then AlreadyExists = True : Exit For
            Next
            If AlreadyExists = False Then DataGridViewInsertViewsSelected.Rows.Add(mySelectedRow.Cells(0).Value, mySelectedRow.Cells(1).Value, mySelectedRow.Cells(2).Value)
        Next

        DataGridViewInsertViewsSelected.AutoResizeRows()
        DataGridViewInsertViewsSelected.AutoResizeColumns()
        DataGridViewInsertViewsSelected.Sort(DataGridViewInsertViewsSelected.Columns(0), System.ComponentModel.ListSortDirection.Ascending)

        ' Paths and versions are converted before the missing-file check at the end, so the red
        ' marking reflects the converted paths.
        If CheckBoxConvertPathAndVersion.Checked Then ConvertInsertViewsDataGridPathsAndVersions(True)

        DoneInitializing = True

        ' Previews are generated only after DoneInitializing is restored.
        If CheckBoxShowPreviews.Checked Then GeneratePreviewsOfSelectedViews()

        MarkMissingFileRowsRed()
    End Sub

    Private Sub MarkMissingFileRowsRed()
        ' The label is hidden first and shown again only if at least one row points to a file that
        ' does not exist.
        MissingFileLabel.Visible = False
        For Each item As DataGridViewRow In DataGridViewInsertViewsSelected.Rows

            ' Rows with no path value, such as a blank row, are left uncolored.
            If item.Cells(2).Value Is Nothing Then Continue For

            ' Rows whose file exists are reset to black, so a row that was red turns black again
            ' once its file is found.
            If Not System.IO.File.Exists(item.Cells(2).Value.ToString) Then 'Check for File Existance
                item.Cells(0).Style.ForeColor = System.Drawing.Color.Red
                item.Cells(1).Style.ForeColor = System.Drawing.Color.Red
                item.Cells(2).Style.ForeColor = System.Drawing.Color.Red
                MissingFileLabel.Visible = True
            Else
                item.Cells(0).Style.ForeColor = System.Drawing.Color.Black
                item.Cells(1).Style.ForeColor = System.Drawing.Color.Black
                item.Cells(2).Style.ForeColor = System.Drawing.Color.Black
            End If
        Next
        LinkedDependentViewsForReferenceDataGridView.Refresh()
    End Sub

    Private Sub InsertViewsSearchBox_TextChanged(sender As Object, e As EventArgs) Handles InsertViewsSearchBox.TextChanged
        ' Restarts the Insert Views search timer on each keystroke, so the filtering waits until
        ' typing pauses, the same way the sheets search box does.
        InsertViewsSearchTimer.Stop()
        InsertViewsSearchTimer.Start()
    End Sub

#End Region

End Class
