' Button handlers for a Revit project setup form that act on the rows behind the selected cells of
' the sheets grid and the views grid. Most handlers read the element id text from column 0 of each
' touched row and keep each id once, because several cells of one row can be selected.
' Find/replace only rewrites grid values in column 2 and leaves applying them to a separate 'Apply
' Changes' step. Delete, placeholder conversion, viewport reset and template application change
' MyDoc inside one Transaction each, count failures per element, and report them in a message box.
' Delete, conversion and template application then rebuild the grid lists through
' RefreshCurrentSheetsLists or RefreshProjectViewsLists.
Imports Autodesk.Revit.DB

Partial Public Class ProjectSetup
    Inherits Form

    ''' <summary>
    ''' Works on the grid only. For each row touched by the selection, every occurrence of the find
    ''' text in column 2 is replaced without regard to case (CompareMethod.Text, start 1, count -1
    ''' for all). For example, "Level 1 PLAN" with find "plan" and replace "Layout" becomes "Level 1
    ''' Layout".
    ''' </summary>
    Private Sub ManageSheetsReplaceButton_Click(sender As Object, e As EventArgs) Handles ManageSheetsReplaceButton.Click
        If Me.ManageSheetsDataGridView.SelectedCells.Count > 0 Then
            ' Rows already rewritten are skipped, so a row with several selected cells is replaced
            ' once. Without this, a replacement whose text contains the find text would be applied
            ' again to its own result.
            Dim alreadyUsedRowNumbersList As New List(Of Integer)
            For Each cell As DataGridViewCell In ManageSheetsDataGridView.SelectedCells
                If alreadyUsedRowNumbersList.Contains(cell.RowIndex) Then
                    'do nothing
                Else
                    Dim cellvalue As String = ""
                    ' EditedFormattedValue is read rather than Value, so text the user is still
                    ' typing in the cell is included.
                    cellvalue = ManageSheetsDataGridView.Rows(cell.RowIndex).Cells(2).EditedFormattedValue
                    ' With an empty find box no cell changes and no row is recorded, yet the
                    ' 'Done' message below still appears.
                    If ManageSheetsFindTextBox.Text <> "" Then
                        ManageSheetsDataGridView.Rows(cell.RowIndex).Cells(2).Value = Replace(cellvalue, ManageSheetsFindTextBox.Text, ManageSheetsReplaceTextBox.Text, 1, -1, CompareMethod.Text)
                        alreadyUsedRowNumbersList.Add(cell.RowIndex)
                    End If
                End If
            Next
        Else
            ' With nothing selected the handler stops here and no completion message is shown.
            MsgBox("Select multiple sheets above first by click-and-drag, CTRL key, or SHIFT key.", MsgBoxStyle.OkOnly, "No Sheets Selected")
            Exit Sub
        End If
        ' This counts cells, not rows.
        If Me.ManageSheetsDataGridView.SelectedCells.Count < 2 Then
            ' A count below 2 means a single cell, and so a single row, was processed, so the user
            ' is asked to check the selection.
            MsgBox("Select additional rows above to include them in Find/Replace." & vbCrLf & vbCrLf & "Done replacing values on SELECTED rows.  Review changes above and click 'Apply Changes' to apply them to the model.", MsgBoxStyle.OkOnly, "Done Replacing Values - VERIFY SHEET SELECTION")
        Else
            MsgBox("Done replacing values on selected rows.  Review changes above and click 'Apply Changes' to apply them to the model.", MsgBoxStyle.OkOnly, "Done Replacing Values")
        End If
    End Sub

    ''' <summary>
    ''' Only a Yes answer deletes. No and Cancel both leave the model untouched.
    ''' </summary>
    Private Sub ManageSheetsDeleteButton_Click(sender As Object, e As EventArgs) Handles ManageSheetsDeleteButton.Click
        Dim result1 As DialogResult = MessageBox.Show("Are you sure you want to delete all selected sheets?  This will also reset any changes not yet applied.", "Confirm Delete", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
        If result1 = DialogResult.Yes Then
            ' Deletion of all sheets shares one transaction. Deleting each id inside its own Try
            ' lets one failure be counted without stopping the others.
            Dim DeleteTransaction As New Transaction(MyDoc, "Delete Elements")
            DeleteTransaction.Start()
            Dim totalfails As Integer = 0

            Try
                Dim selectedListOfSheetsToBeDeleted As New List(Of ElementId)
                For Each cell As DataGridViewCell In ManageSheetsDataGridView.SelectedCells
                    Dim cellvalue As String = ""
                    cellvalue = ManageSheetsDataGridView.Rows(cell.RowIndex).Cells(0).EditedFormattedValue
                    If cellvalue = "" Then
                        'ignore cell
                    Else
                        ' Column 0 must hold the element id as integer text. Text that CInt cannot
                        ' convert throws to the outer Catch, which ends collection before any
                        ' deletion.
                        Dim elemid As New ElementId(CInt(cellvalue))
                        If Not selectedListOfSheetsToBeDeleted.Contains(elemid) Then selectedListOfSheetsToBeDeleted.Add(elemid)
                    End If
                Next

                For Each elementid2 As ElementId In selectedListOfSheetsToBeDeleted
                    Try
                        ' A failed delete adds one to totalfails, which is reported after the
                        ' commit.
                        MyDoc.Delete(elementid2)
                    Catch ex As Exception
                        totalfails = totalfails + 1
                    End Try
                Next
            Catch ex As Exception
                MsgBox("Unable to complete delete command: " & ex.Message)
            End Try

            ' The commit runs even after the outer Catch, so any deletions made before an error
            ' are kept.
            DeleteTransaction.Commit()
            ' The sheet lists are rebuilt from the model, which discards unapplied grid edits, as
            ' the confirmation text warns.
            RefreshCurrentSheetsLists()
            If totalfails > 0 Then
                MsgBox("Completed delete. " & totalfails & " sheet(s) could not be deleted.", MsgBoxStyle.OkOnly, "Delete Elements")
            Else
                MsgBox("Completed delete.", MsgBoxStyle.OkOnly, "Delete Elements")
            End If
        Else
            'do nothing
        End If
    End Sub

    ''' <summary>
    ''' Turns selected placeholder sheets into real sheets, all using the first title block type the
    ''' collector returns. Elements that are not ViewSheet are skipped without counting as failures.
    ''' The transaction is named "Delete Elements", and that is the name it carries in the model.
    ''' </summary>
    Private Sub ManageSheetsConvertPlaceholderButton_Click(sender As Object, e As EventArgs) Handles ManageSheetsConvertPlaceholderButton.Click
        Dim DeleteTransaction As New Transaction(MyDoc, "Delete Elements")
        DeleteTransaction.Start()
        Dim totalfails As Integer = 0

        Try
            Dim selectedListOfSheets As New List(Of ElementId)
            For Each cell As DataGridViewCell In ManageSheetsDataGridView.SelectedCells
                Dim cellvalue As String = ""
                cellvalue = ManageSheetsDataGridView.Rows(cell.RowIndex).Cells(0).EditedFormattedValue
                If cellvalue = "" Then
                    'ignore cell
                Else
                    Dim elemid As New ElementId(CInt(cellvalue))
                    If Not selectedListOfSheets.Contains(elemid) Then selectedListOfSheets.Add(elemid)
                End If
            Next

            ' get a titleblock family from the model
            Dim Collector As New FilteredElementCollector(MyDoc)
            Dim Filter1 As New ElementCategoryFilter(BuiltInCategory.OST_TitleBlocks) '-2000280 titleblocks
            Dim Filter2 As New ElementClassFilter(GetType(FamilySymbol))
            Dim Filter3 As New LogicalAndFilter(Filter1, Filter2)
            ' Stays Nothing when the model has no title block types, and is passed to
            ' ConvertToRealSheet as it is.
            Dim undeftype As ElementId
            Dim elements As ICollection(Of Element) = Collector.WherePasses(Filter3).ToElements
            ' Only the first element is taken. Which type that is depends on the collector's
            ' order, not on any choice by the user.
            For Each ele As FamilySymbol In elements
                undeftype = ele.Id
                Exit For
            Next

            For Each elementid2 As ElementId In selectedListOfSheets
                Try
                    Dim elem As Element = MyDoc.GetElement(elementid2)
                    Dim sheet As ViewSheet = TryCast(elem, ViewSheet)
                    If sheet IsNot Nothing Then
                        ' Any exception from the conversion is counted per sheet, and the loop
                        ' goes on with the next sheet.
                        sheet.ConvertToRealSheet(undeftype)
                    End If
                Catch ex As Exception
                    totalfails = totalfails + 1
                End Try
            Next
        Catch ex As Exception
            MsgBox("Unable to complete conversion command: " & ex.Message)
        End Try

        DeleteTransaction.Commit()
        RefreshCurrentSheetsLists()
        If totalfails > 0 Then
            MsgBox("Completed conversion. " & totalfails & " sheet(s) could not be converted.", MsgBoxStyle.OkOnly, "Convert Placeholder Sheets")
        Else
            MsgBox("Completed conversion.", MsgBoxStyle.OkOnly, "Convert Placeholder Sheets")
        End If
    End Sub

    ''' <summary>
    ''' Recreates the viewport of each selected view at the same centre and with the same type. The
    ''' aim is to reset the position of its title. Each view runs in its own SubTransaction inside
    ''' one Transaction, so a failing view is rolled back alone while earlier views are kept. When
    ''' CheckBoxAnnotationsOff is checked, the view's template is cleared first. Annotation
    ''' categories and the Site category are also hidden in the view and its primary view. These
    ''' settings are restored after the new viewport exists.
    ''' </summary>
    Private Sub ResetViewportButton_Click(sender As Object, e As EventArgs) Handles ResetViewportButton.Click
        Dim MyTransaction As New Transaction(MyDoc, "Reset Viewport Title Position")
        MyTransaction.Start()
        Dim totalfails As Integer = 0
        ' The category table is read once here and used to look up Site for every view.
        Dim progcats As Categories = MyDoc.Settings.Categories
        Dim GnlTools As New GeneralTools

        ' get all sheets from the model
        Dim Collector As New FilteredElementCollector(MyDoc)
        Dim Filter1 As New ElementCategoryFilter(BuiltInCategory.OST_Sheets) '-2003100 sheets
        ' The inverted class filter drops ElementType, so only sheet instances remain. The list is
        ' gathered once and searched linearly for every view.
        Dim Filter2 As New ElementClassFilter(GetType(ElementType), True) 'inverted, so element types are excluded
        Dim Filter3 As New LogicalAndFilter(Filter1, Filter2)
        Dim sheetElements As ICollection(Of Element) = Collector.WherePasses(Filter3).ToElements

        Try
            Dim selectedListOfViewTitles As New List(Of ElementId)
            For Each cell As DataGridViewCell In ManageViewsDataGridView.SelectedCells
                Dim cellvalue As String = ""
                cellvalue = ManageViewsDataGridView.Rows(cell.RowIndex).Cells(0).EditedFormattedValue
                If cellvalue = "" Then
                    'ignore cell
                Else
                    Dim elemid As New ElementId(CInt(cellvalue))
                    If Not selectedListOfViewTitles.Contains(elemid) Then selectedListOfViewTitles.Add(elemid)
                End If
            Next

            ProgressBottomLabel.Text = "Applying changes.."
            ' The bar's maximum is the number of unique views, and each view steps it by one, so
            ' it is full at the last view.
            ProgressBarBottom.Maximum = selectedListOfViewTitles.Count
            ProgressBarBottom.Value = 0
            ProgressBottomLabel.Visible = True
            ProgressBarBottom.Visible = True
            ProgressBottomLabel.Refresh()
            For Each thisViewTitleElementId As ElementId In selectedListOfViewTitles
                'step progress bar
                ProgressBarBottom.Value = ProgressBarBottom.Value + 1
                ProgressBarBottom.Refresh()
                Dim thisView As View = CType(MyDoc.GetElement(thisViewTitleElementId), View)
                If thisView IsNot Nothing Then
                    ' Everything changed for this view, including the viewport deletion, belongs
                    ' to this SubTransaction and can be undone on error.
                    Dim viewSubTransaction As New SubTransaction(MyDoc)
                    viewSubTransaction.Start()
                    Try

                        Dim origPrimaryViewIfExists As ElementId = thisView.GetPrimaryViewId
                        ' An ElementId of -1 stands for "none". It is compared with
                        ' GetPrimaryViewId and ViewTemplateId to tell whether a primary view or a
                        ' template exists.
                        Dim noneElementId As New ElementId(-1)
                        ' These defaults mean "already hidden", so the restore steps never unhide
                        ' anything that was not first read as shown.
                        Dim origAnnoCrops As Boolean = True
                        Dim origViewTemplate As ElementId = Nothing
                        Dim origVP As Viewport = Nothing
                        Dim origSiteHidden As Boolean = True
                        Dim origPrimarySiteHidden As Boolean = True

                        ' get all viewport titles from the view if a matching sheet number exists
                        Dim vSheetNumber As String = ""
                        Dim v1 As Parameter = thisView.Parameter(BuiltInParameter.VIEWPORT_SHEET_NUMBER)
                        If v1 IsNot Nothing Then vSheetNumber = v1.AsString
                        Dim OldSheetNum As String = ""
                        Dim NewSheetNum As String = ""
                        Dim OldSheetName As String = ""
                        Dim sheet As ViewSheet
                        ' An empty or "---" sheet number means the view is not on a sheet. origVP
                        ' then stays Nothing, and the view is committed unchanged without counting
                        ' as a failure.
                        If vSheetNumber <> "" And vSheetNumber <> "---" Then
                            sheet = Nothing
                            For Each sheetelem As Element In sheetElements
                                Dim sheettocheck As ViewSheet = TryCast(sheetelem, ViewSheet)
                                ' The first sheet whose number equals the view's sheet number is
                                ' used.
                                If sheettocheck.SheetNumber = vSheetNumber Then
                                    sheet = sheettocheck
                                    Exit For
                                End If
                            Next
                            If sheet IsNot Nothing Then
                                OldSheetName = sheet.Name
                                Dim allvptlocations As ICollection(Of ElementId) = sheet.GetAllViewports
                                For Each thisviewportid As ElementId In allvptlocations
                                    Dim vport As Viewport = MyDoc.GetElement(thisviewportid)
                                    Dim viewportviewnameparam As Parameter = vport.Parameter(BuiltInParameter.VIEWPORT_VIEW_NAME)
                                    If viewportviewnameparam IsNot Nothing Then
                                        ' The viewport is matched by the view name stored on it,
                                        ' and the first match on the sheet wins.
                                        If viewportviewnameparam.AsString = thisView.Name Then
                                            origVP = vport
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                        End If

                        If origVP IsNot Nothing Then ' only proceed if view is placed once or multiple times on sheets
                            If CheckBoxAnnotationsOff.Checked = True Then
                                origAnnoCrops = thisView.AreAnnotationCategoriesHidden

                                ' If annotations are already hidden, the template, hiding, Site
                                ' and nudge steps are all skipped. Only the delete and recreate
                                ' below take place.
                                If origAnnoCrops = False Then 'only turn off if not already turned off
                                    Try ' this try statement is in case the user does not have permission to change the view template on that view
                                        origViewTemplate = thisView.ViewTemplateId

                                        ' Changes to the template, which would otherwise govern
                                        ' these visibility settings, are made only when the view
                                        ' has one. Any error in this block is swallowed, and the
                                        ' hiding steps still run.
                                        If origViewTemplate <> noneElementId Then ' only bother if a view template exists
                                            ' get primary view template
                                            If origPrimaryViewIfExists = noneElementId Then
                                                'this view is NOT a dependent view, i.e. either a primary view or doesn't have a dependent

                                            Else
                                                'this view is a dependent view on a primary view

                                            End If
                                            ' get view template again in case it's inherited from the primary view
                                            origPrimaryViewIfExists = thisView.GetPrimaryViewId
                                            If origPrimaryViewIfExists <> noneElementId Then
                                                Dim primaryView As View = MyDoc.GetElement(origPrimaryViewIfExists)
                                                ' The primary view loses its template too. Later it
                                                ' is given back this view's template id, not its own
                                                ' earlier one.
                                                primaryView.ViewTemplateId = noneElementId
                                                thisView.ViewTemplateId = noneElementId
                                            Else
                                                thisView.ViewTemplateId = noneElementId
                                            End If

                                        End If
                                    Catch ex As Exception
                                        Dim yyyy = "" 'this is for adminship error
                                    End Try

                                    If origAnnoCrops = False Then
                                        ' The view and its primary view both get annotation
                                        ' categories hidden, so whichever one Revit draws has them
                                        ' off.
                                        thisView.AreAnnotationCategoriesHidden = True
                                        If origPrimaryViewIfExists <> noneElementId Then
                                            Dim primaryView As View = MyDoc.GetElement(origPrimaryViewIfExists)
                                            primaryView.AreAnnotationCategoriesHidden = True
                                        End If
                                    End If
                                    Try
                                        ' The Site category is hidden in the view and its primary
                                        ' view, and is shown again after the viewport is recreated
                                        ' wherever it was shown before.
                                        Dim siteCategory As Category = progcats(BuiltInCategory.OST_Site)
                                        If siteCategory IsNot Nothing Then
                                            ' The Site state is saved before hiding, so it can be
                                            ' restored per view. For example, a view that already
                                            ' hid Site keeps it hidden afterwards.
                                            origSiteHidden = thisView.GetCategoryHidden(siteCategory.Id)
                                            thisView.SetCategoryHidden(siteCategory.Id, True)
                                            If origPrimaryViewIfExists <> noneElementId Then
                                                Dim primaryView As View = MyDoc.GetElement(origPrimaryViewIfExists)
                                                origPrimarySiteHidden = primaryView.GetCategoryHidden(siteCategory.Id)
                                                primaryView.SetCategoryHidden(siteCategory.Id, True)
                                            End If
                                        End If
                                    Catch ex As Exception
                                        Dim yyyy = "" 'this is for adminship error
                                    End Try

                                    'temporarily move selected viewport by small distance to trigger redraw of viewport
                                    GnlTools.MoveAtoB(MyDoc, origVP, New XYZ(0.0, 0.0, 0.0), New XYZ(0.25, 0.25, 0.0))
                                    ' The two moves shift the viewport by (0.25, 0.25) in sheet
                                    ' coordinates and then straight back, a net move of zero.
                                    GnlTools.MoveAtoB(MyDoc, origVP, New XYZ(0.25, 0.25, 0.0), New XYZ(0.0, 0.0, 0.0))
                                End If

                            End If

                            Dim origtypeid As ElementId = origVP.GetTypeId
                            ' The centre is the midpoint of the box outline. For example, min (1,
                            ' 1, 0) and max (3, 2, 0) give (2, 1.5, 0), and Viewport.Create places
                            ' the new viewport with its centre there.
                            Dim originalVertex As XYZ = (origVP.GetBoxOutline.MaximumPoint + origVP.GetBoxOutline.MinimumPoint) / 2
                            ' The old viewport is deleted before the new one is created on the
                            ' same sheet.
                            MyDoc.Delete(origVP.Id)

                            Dim newbbuv As BoundingBoxUV = sheet.Outline
                            Dim swcorneruv1 As Double = newbbuv.Min.U
                            Dim swcorneruv2 As Double = newbbuv.Min.V
                            Dim newvp As Viewport = Viewport.Create(MyDoc, sheet.Id, thisView.Id, originalVertex)
                            Try 'this try statement is in case the user does not have permission to change the viewport type
                                ' The new viewport starts with a default type, so the saved type
                                ' id is reapplied. A failure here is ignored and leaves the
                                ' default type.
                                newvp.ChangeTypeId(origtypeid)
                            Catch ex As Exception
                                Dim yyyy = "" 'this is for adminship error
                            End Try

                            ' The restore runs in reverse order: annotations first, then Site,
                            ' then templates. It runs only when the hiding above ran, that is,
                            ' with the box checked and annotations first shown.
                            If CheckBoxAnnotationsOff.Checked = True Then
                                If origAnnoCrops = False Then
                                    If origAnnoCrops = False Then
                                        thisView.AreAnnotationCategoriesHidden = False
                                        If origPrimaryViewIfExists <> noneElementId Then
                                            Dim primaryView As View = MyDoc.GetElement(origPrimaryViewIfExists)
                                            primaryView.AreAnnotationCategoriesHidden = False
                                        End If
                                    End If
                                    Try
                                        Dim siteCategory As Category = progcats(BuiltInCategory.OST_Site)
                                        If siteCategory IsNot Nothing Then
                                            ' Site is shown again only where it was read as shown
                                            ' before the hiding.
                                            If Not origSiteHidden Then thisView.SetCategoryHidden(siteCategory.Id, False)
                                            If origPrimaryViewIfExists <> noneElementId AndAlso Not origPrimarySiteHidden Then
                                                Dim primaryView As View = MyDoc.GetElement(origPrimaryViewIfExists)
                                                primaryView.SetCategoryHidden(siteCategory.Id, False)
                                            End If
                                        End If
                                    Catch ex As Exception
                                        Dim yyyy = "" 'this is for adminship error
                                    End Try
                                    Try 'this try statement is in case the user does not have permission to change the view template on that view
                                        If origViewTemplate <> noneElementId Then
                                            ' get primary view template again
                                            origPrimaryViewIfExists = thisView.GetPrimaryViewId
                                            ' The template saved from this view is set again on it
                                            ' and on its primary view.
                                            thisView.ViewTemplateId = origViewTemplate
                                            If origPrimaryViewIfExists <> noneElementId Then
                                                Dim primaryView As View = MyDoc.GetElement(origPrimaryViewIfExists)
                                                primaryView.ViewTemplateId = origViewTemplate
                                            End If
                                        End If
                                    Catch ex As Exception
                                        Dim yyyy = "" 'this is for adminship error
                                    End Try
                                End If
                            End If
                        End If
                        viewSubTransaction.Commit()
                    Catch ex As Exception
                        Dim xxx = ""
                        ' On any error, the SubTransaction is rolled back if it is still open,
                        ' undoing this view's partial changes, including the viewport deletion.
                        ' The view is then counted as failed.
                        If viewSubTransaction.GetStatus() = TransactionStatus.Started Then viewSubTransaction.RollBack()
                        totalfails = totalfails + 1
                    End Try
                End If
            Next

        Catch ex As Exception
            ' Errors outside the per-view loop are swallowed, and the outer transaction is still
            ' committed below.
            Dim yyy = ""
        End Try

        ProgressBottomLabel.Text = "Idle..."
        ProgressBarBottom.Value = 0
        ProgressBottomLabel.Visible = False
        ProgressBarBottom.Visible = False

        ' Setting BackColor to Nothing returns both buttons to their default colour.
        ManageViewsDiscardButton.BackColor = Nothing
        ManageViewsApplyChangesButton.BackColor = Nothing

        ' Committing the outer transaction keeps every view whose SubTransaction was committed.
        MyTransaction.Commit()
        If totalfails > 0 Then
            MsgBox("Done resetting selected viewports. " & totalfails & " view(s) could not be reset and were left unchanged.  Verify viewport title positions on sheets.", MsgBoxStyle.OkOnly, "Reset Viewport Title Position")
        Else
            MsgBox("Done resetting selected viewports.  Verify viewport title positions on sheets.", MsgBoxStyle.OkOnly, "Reset Viewport Title Position")
        End If

    End Sub

    ''' <summary>
    ''' Lists every template view by name in a selector dialog. Each template chosen there is then
    ''' applied through ApplyViewTemplateToView to every view selected in the views grid.
    ''' </summary>
    Private Sub ManageViewsApplyTemplateButton_Click(sender As Object, e As EventArgs) Handles ManageViewsApplyTemplateButton.Click
        ' get view templates available
        CurrentListOfViewTemplates.Clear()
        Dim Collector2 As New FilteredElementCollector(MyDoc)
        Dim Filter3 As New ElementCategoryFilter(BuiltInCategory.OST_Views) '-2000279 Views
        ' The Views category also holds view templates, and IsTemplate keeps only those.
        Dim viewtemps As ICollection(Of Element) = Collector2.WherePasses(Filter3).ToElements
        For Each elem As Element In viewtemps
            Dim thisview As View = TryCast(elem, View)
            If thisview IsNot Nothing Then
                If thisview.IsTemplate = True Then CurrentListOfViewTemplates.Add(thisview.Name)
            End If
        Next

        Dim viewtemplateform As New ViewTemplateSelectorForm
        viewtemplateform.ViewTemplateListBox.Items.Clear()
        viewtemplateform.ViewTemplateListBox.Items.AddRange(CurrentListOfViewTemplates.ToArray)
        viewtemplateform.ShowDialog()

        ' StatusCancel comes from the selector form. A cancelled dialog starts no transaction and
        ' changes nothing.
        If viewtemplateform.StatusCancel = False Then
            Dim MyTransaction As New Transaction(MyDoc, "Apply View Template Properties")
            MyTransaction.Start()
            Dim totalfails As Integer = 0

            Try
                Dim selectedListOfViews As New List(Of ElementId)
                For Each cell As DataGridViewCell In ManageViewsDataGridView.SelectedCells
                    Dim cellvalue As String = ""
                    cellvalue = ManageViewsDataGridView.Rows(cell.RowIndex).Cells(0).EditedFormattedValue
                    If cellvalue = "" Then
                        'ignore cell
                    Else
                        Dim elemid As New ElementId(CInt(cellvalue))
                        If Not selectedListOfViews.Contains(elemid) Then selectedListOfViews.Add(elemid)
                    End If
                Next

                ProgressBottomLabel.Text = "Applying changes.."
                ProgressBarBottom.Maximum = selectedListOfViews.Count
                ProgressBarBottom.Value = 0
                ProgressBottomLabel.Visible = True
                ProgressBarBottom.Visible = True
                ProgressBottomLabel.Refresh()
                For Each elementid2 As ElementId In selectedListOfViews
                    'step progress bar
                    ProgressBarBottom.Value = ProgressBarBottom.Value + 1
                    ProgressBarBottom.Refresh()
                    Dim elem As Element = MyDoc.GetElement(elementid2)
                    Dim viewitem As View = CType(elem, View)
                    If viewitem IsNot Nothing Then
                        Try
                            ' With several templates selected, they are applied one after another
                            ' in the order the list box returns them. An error on a view is
                            ' swallowed without being counted.
                            For Each viewtemplate As String In viewtemplateform.ViewTemplateListBox.SelectedItems
                                ApplyViewTemplateToView(viewitem, viewtemplate, False)
                            Next
                        Catch ex As Exception
                            Dim xxx = ""
                        End Try
                    End If
                Next

            Catch ex As Exception
                MsgBox("Unable to complete command: " & ex.Message)
            End Try

            ProgressBottomLabel.Text = "Idle..."
            ProgressBarBottom.Value = 0
            ProgressBottomLabel.Visible = False
            ProgressBarBottom.Visible = False

            MyTransaction.Commit()
            ' The view lists are rebuilt, with the viewport-locations option passed from its
            ' checkbox, so the grid shows the applied template properties.
            RefreshProjectViewsLists(ManageViewportLocationsCheckBox.Checked)
            MsgBox("Completed applying view template properties.", MsgBoxStyle.OkOnly, "View Templates Complete")

        End If
    End Sub


End Class
