Imports Autodesk.Revit.DB
Imports ClosedXML.Excel

' Project Setup's tabs 5-8 (manage views and viewports, manage sheets, insert views, worksets), on a model made
' here, the form opened by the ribbon's command and driven through its controls.
Public Class ProjectSetupManageTabsTests

    ''' <summary>
    ''' Opens Project Setup on the model, shows the tab and drives it (answer drives the other windows it opens);
    ''' gives the dialogs seen after the form.
    ''' </summary>
    Private Shared Function Drive(host As RevitHost.HostSession, tab As Integer, work As Action(Of Form), Optional answer As Action(Of Form) = Nothing) As List(Of String)
        ' The handler receives each window as f: the main form gets its tab selected and the
        ' test's work, and any other window goes to answer. The strings Answering returns are the
        ' dialogs the tests compare.
        Dim dialogs = Answering(Sub() Run(host, "UpdateCreateViewsAndSheets"),
                                Sub(f)
                                    ' A window other than the main form goes to answer when one is
                                    ' given. With answer left as Nothing the handler returns
                                    ' without touching that window.
                                    If f.Text <> "Project Setup" Then
                                        If answer IsNot Nothing Then answer(f)
                                        Return
                                    End If
                                    ' Tab indexes count from zero, so 4 is manage views, 5 manage
                                    ' sheets, 6 insert views and 7 worksets, the header's tabs 5
                                    ' to 8.
                                    C(Of TabControl)(f, "TabControl1").SelectedIndex = tab
                                    ' Cells are set from here: Mono's grid would write an open edit's old text back.
                                    For Each grid In AllControls(f).OfType(Of DataGridView)()
                                        ' Every grid in the form is switched, nested ones
                                        ' included, and this happens before work runs.
                                        ' DiscardListsModelViewsAgain skips Drive so that it keeps
                                        ' the default edit mode and can type into the editing
                                        ' control.
                                        grid.EditMode = DataGridViewEditMode.EditProgrammatically
                                    Next
                                    ' Work runs only after the tab is selected and the grids are
                                    ' switched, so what it reads is what the form shows on that
                                    ' tab.
                                    work(f)
                                End Sub)
        ' The main form must be the first window recorded, or the test fails here. It is then
        ' dropped, so a test that opens no other window expects a single entry such as "Modify
        ' Views: Done setting parameters.".
        Assert.Equal("Project Setup", dialogs(0))
        Return dialogs.Skip(1).ToList()
    End Function

    ''' <summary>
    ''' A workshared model with a second plan, a view template, a title block, sheet E101 showing the plan "Power L1"
    ''' with a cloud of revision 1, and placeholder sheet E102.
    ''' </summary>
    Private Shared ReadOnly Model As String = ModelXml(
        "<Element id=""5"" class=""ViewPlan"" category=""OST_Views"" name=""Level 2"" level=""2"" viewType=""FloorPlan""/>" &
        "<Element id=""6"" class=""ViewPlan"" category=""OST_Views"" name=""Power Template"" viewType=""FloorPlan"" template=""true""/>" &
        "<Element id=""7"" class=""ViewPlan"" category=""OST_Views"" name=""Power L1"" level=""1"" viewType=""FloorPlan"">" &
        "<Parameter bip=""VIEWPORT_SHEET_NUMBER"">E101</Parameter></Element>" &
        "<Element id=""30"" class=""FamilySymbol"" category=""OST_TitleBlocks"" name=""A1"" family=""Titleblock""/>" &
        "<Element id=""31"" class=""ViewSheet"" category=""OST_Sheets"" name=""Power"" revisions=""34""><Parameter bip=""SHEET_NUMBER"">E101</Parameter></Element>" &
        "<Element id=""34"" class=""Revision"" name=""Rev 1"" sequence=""1"" description=""For Permit""/>" &
        "<Element id=""35"" class=""RevisionCloud"" name=""Cloud"" view=""31""><Parameter bip=""REVISION_CLOUD_REVISION_NUM"">1</Parameter>" &
        "<Parameter bip=""REVISION_CLOUD_REVISION_DESCRIPTION"">For Permit</Parameter></Element>" &
        "<Element id=""33"" class=""ViewSheet"" category=""OST_Sheets"" name=""Lighting"" placeholder=""true""><Parameter bip=""SHEET_NUMBER"">E102</Parameter></Element>" &
        "<Element id=""32"" class=""Viewport"" category=""OST_Viewports"" name=""Power L1"" view=""31"" viewId=""7"" center=""1.5 1 0""/>", central:="\\server\Tower.rvt")

    ''' <summary>The column's values, the new row left out.</summary>
    Private Shared Function Names(grid As DataGridView, column As Integer) As List(Of String)
        ' The trailing placeholder row a grid shows for adding is skipped, so two worksets give
        ' exactly two names.
        Return grid.Rows.Cast(Of DataGridViewRow)().Where(Function(r) Not r.IsNewRow).Select(Function(r) CStr(r.Cells(column).Value)).ToList()
    End Function

    ''' <summary>The cell of the row whose column 1 holds the name.</summary>
    Private Shared Function CellOf(grid As DataGridView, name As String, column As Integer) As DataGridViewCell
        ' Rows are matched on column 1 whatever column is asked for, and the first match wins.
        ' First throws when no row holds the name, so a missing name fails the test at this point.
        Return grid.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(1).Value) = name).Cells(column)
    End Function

    Private Shared Function ViewNames(host As RevitHost.HostSession) As List(Of String)
        ' Templates and sheets are left out, and the names are sorted so that assertions do not
        ' depend on collector order. After "Level 1" is renamed, the result reads Level 2,
        ' Lighting L1, Power L1.
        Return New FilteredElementCollector(host.ActiveDocument).WhereElementIsNotElementType().ToElements().OfType(Of View)().Where(Function(v) Not v.IsTemplate AndAlso Not TypeOf v Is ViewSheet).Select(Function(v) v.Name).OrderBy(Function(n) n).ToList()
    End Function

    ' Manage views: the model's views (not templates) are listed; a name edited in the grid is applied.
    <Fact>
    Public Sub ManagedViewNameIsApplied()
        Dim host = OpenModel(Model)
        Dim listed As List(Of String) = Nothing
        ' Tab 4 is manage views. No answer is given because this run opens no second window before
        ' its result message.
        Dim dialogs = Drive(host, 4, Sub(f)
                                         Dim grid = C(Of DataGridView)(f, "ManageViewsDataGridView")
                                         ' The list is captured before the edit, so it shows what
                                         ' the grid loaded from the model.
                                         listed = Names(grid, 1)
                                         ' The cell is made current before its value is set. With
                                         ' programmatic editing the value goes straight into the
                                         ' cell; no editor is involved.
                                         grid.CurrentCell = CellOf(grid, "Level 1", 1)
                                         grid.CurrentCell.Value = "Lighting L1"
                                         ' Apply writes the grid's names into the model. Its
                                         ' result message is the only window expected after the
                                         ' form.
                                         C(Of Button)(f, "ManageViewsApplyChangesButton").PerformClick()
                                     End Sub)

        ' "Power Template" is a template, so it is absent from the grid.
        Assert.Equal({"Level 1", "Level 2", "Power L1"}, listed)
        ' The list is read from the model, not the grid, so this proves the rename was applied.
        Assert.Equal({"Level 2", "Lighting L1", "Power L1"}, ViewNames(host))
        Assert.Equal({"Modify Views: Done setting parameters."}, dialogs)
    End Sub

    ' Find/replace changes the names of the selected rows only, in the grid; Apply Changes puts them in the model.
    <Fact>
    Public Sub FindReplaceRenamesSelectedViews()
        Dim host = OpenModel(Model)
        Dim dialogs = Drive(host, 4, Sub(f)
                                         Dim grid = C(Of DataGridView)(f, "ManageViewsDataGridView")
                                         ' The grid's current selection is dropped so that only
                                         ' the two cells chosen next are affected; "Power L1" must
                                         ' keep its name.
                                         grid.ClearSelection()
                                         CellOf(grid, "Level 1", 1).Selected = True
                                         CellOf(grid, "Level 2", 1).Selected = True
                                         ' The find text is lower case, yet "Level 1" becomes
                                         ' "Lighting 1", so the match ignores case and only the
                                         ' matched part is replaced.
                                         C(Of TextBox)(f, "ManageViewsFindTextBox").Text = "level"
                                         C(Of TextBox)(f, "ManageViewsReplaceTextBox").Text = "Lighting"
                                         C(Of Button)(f, "ManageViewsReplaceButton").PerformClick()
                                         ' Replace changes the grid only; without this Apply the
                                         ' model would keep "Level 1" and "Level 2".
                                         C(Of Button)(f, "ManageViewsApplyChangesButton").PerformClick()
                                     End Sub)

        Assert.Equal({"Lighting 1", "Lighting 2", "Power L1"}, ViewNames(host))
        ' Only the text before the first colon is compared, so the rest of the message is free to
        ' vary.
        Assert.Equal("Done Replacing Values", dialogs(0).Split(":"c)(0))
    End Sub

    ' Delete removes the selected views (and the viewport of the one on a sheet) once confirmed; Duplicate copies
    ' them under the names the options give.
    <Fact>
    Public Sub SelectedViewsAreDeletedOrDuplicated()
        Dim host = OpenModel(Model)
        Dim dialogs = Drive(host, 4, Sub(f)
                                         Dim grid = C(Of DataGridView)(f, "ManageViewsDataGridView")
                                         ' "Power L1" is placed on sheet E101 through viewport 32,
                                         ' so deleting it also exercises the viewport's removal.
                                         grid.ClearSelection()
                                         CellOf(grid, "Level 2", 1).Selected = True
                                         CellOf(grid, "Power L1", 1).Selected = True
                                         C(Of Button)(f, "ManageViewsDeleteButton").PerformClick()
                                         ' After the delete only "Level 1" remains to pick. The
                                         ' duplicate window's title, "Duplicate 1 Selected Views",
                                         ' carries the count of views it acts on.
                                         grid.CurrentCell = CellOf(grid, "Level 1", 1)
                                         C(Of Button)(f, "ManageViewsDuplicateButton").PerformClick()
                                     End Sub,
                                     Sub(f)
                                         ' Setting DialogResult on a modally shown form closes it
                                         ' with that answer, here Yes, so the delete goes ahead.
                                         If f.Text = "Confirm Delete" Then f.DialogResult = DialogResult.Yes
                                         If f.Text = "Duplicate 1 Selected Views" Then
                                             ' The third text box among the window's direct
                                             ' controls gets "E-", and the copy comes out as
                                             ' "E-Level 1", so that box acts as a name prefix.
                                             f.Controls.OfType(Of TextBox)().ElementAt(2).Text = "E-"
                                             f.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
                                         End If
                                     End Sub)

        ' Level 2 and Power L1 are gone; Level 1 remains beside its copy.
        Assert.Equal({"E-Level 1", "Level 1"}, ViewNames(host))
        ' Viewport 32 showed the deleted "Power L1", and no viewport is left.
        Assert.Empty(New FilteredElementCollector(host.ActiveDocument).OfClass(GetType(Viewport)))
        ' The windows come in the order of the clicks: the confirmation and delete report, then
        ' the duplicate options and their report.
        Assert.Equal({"Confirm Delete", "Delete Elements", "Duplicate 1 Selected Views", "Duplicate Selected Views"}, dialogs.Select(Function(d) d.Split(":"c)(0)))
    End Sub

    ' Manage views in Excel: the grid goes to the workbook chosen; a name edited there comes back marked and is applied.
    <Fact>
    Public Sub ManagedViewsRoundTripThroughExcel()
        Dim host = OpenModel(Model)
        ' Every window other than the main form is answered with this same path, so the export and
        ' the reload use one workbook.
        Dim book = Path.Combine(NewFolder(), "Views.xlsx")
        Dim written As List(Of String) = Nothing
        Dim dialogs = Drive(host, 4, Sub(f)
                                         C(Of Button)(f, "ManageViewsEditInExcelButton").PerformClick()
                                         ' The workbook is opened right after the click, so the
                                         ' export must be finished by the time PerformClick
                                         ' returns.
                                         Using wb As New XLWorkbook(book)
                                             Dim ws = wb.Worksheet("Sheet1")
                                             ' Row 1 is a header, so rows 2 to 4 hold the three
                                             ' views. Columns 1 to 3 are id, name and sheet
                                             ' number, and a view on no sheet leaves the third
                                             ' cell empty, giving the trailing space in "3 Level 1
                                             ' ".
                                             written = Enumerable.Range(2, 3).Select(Function(r) ws.Cell(r, 1).GetString() & " " & ws.Cell(r, 2).GetString() & " " & ws.Cell(r, 3).GetString()).ToList()
                                             ' Row 3 is the second view, "Level 2" (id 5), and
                                             ' column 2 is its name.
                                             ws.Cell(3, 2).Value = "Lighting L2"
                                             wb.Save()
                                         End Using
                                         ' Reload brings the edited name back into the grid; only
                                         ' Apply puts it into the model.
                                         C(Of Button)(f, "ManageViewsReloadExcelButton").PerformClick()
                                         C(Of Button)(f, "ManageViewsApplyChangesButton").PerformClick()
                                     End Sub, Sub(f) ChooseFile(f, book))

        Assert.Equal({"3 Level 1 ", "5 Level 2 ", "7 Power L1 E101"}, written)
        Assert.Equal({"Level 1", "Lighting L2", "Power L1"}, ViewNames(host))
        ' Only the last window is checked, because the file choosers and export windows come
        ' before it.
        Assert.Equal("Modify Views: Done setting parameters.", dialogs.Last())
    End Sub

    Private Shared Function Sheets(host As RevitHost.HostSession) As List(Of String)
        ' Sheets are sorted by number, so a sheet renumbered E201 follows E102. Placeholders carry
        ' a marker so that converting one shows in the list.
        Return New FilteredElementCollector(host.ActiveDocument).OfClass(GetType(ViewSheet)).Cast(Of ViewSheet)().OrderBy(Function(v) v.SheetNumber).Select(Function(v) v.SheetNumber & " " & v.Name & If(v.IsPlaceholder, " (placeholder)", "")).ToList()
    End Function

    ' Manage sheets: the sheets are listed (number, name, placeholder); a parameter chosen in the list fills the custom
    ' column with each sheet's value; a number and a name edited in the grid are applied.
    <Fact>
    Public Sub ManagedSheetNumberAndNameAreApplied()
        Dim host = OpenModel(Model)
        Dim listed As List(Of String) = Nothing
        Dim custom As List(Of String) = Nothing
        Dim dialogs = Drive(host, 5, Sub(f)
                                         Dim grid = C(Of DataGridView)(f, "ManageSheetsDataGridView")
                                         ' Columns 1 to 3 are number, name and placeholder flag,
                                         ' and the flag prints as "False" or "True".
                                         listed = grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(1).Value) & " " & CStr(r.Cells(2).Value) & " " & CStr(r.Cells(3).Value)).ToList()
                                         ' Choosing the parameter fills the custom column at once,
                                         ' since it is read on the very next line. SHEET_NUMBER
                                         ' makes each value equal to the sheet's number.
                                         C(Of ComboBox)(f, "ComboBoxSheetParams").SelectedItem = "SHEET_NUMBER"
                                         ' The custom column is found by its name, not by its
                                         ' index.
                                         custom = grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(1).Value) & " " & CStr(r.Cells("ColumnCustom").Value)).ToList()
                                         ' In this grid column 1 holds the sheet number, so CellOf
                                         ' finds the row by "E101".
                                         Dim row = CellOf(grid, "E101", 1).OwningRow
                                         ' Number and name are changed in the same row before a
                                         ' single Apply, and both must reach the model.
                                         row.Cells(1).Value = "E201"
                                         row.Cells(2).Value = "Power Plans"
                                         C(Of Button)(f, "ManageSheetsApplyChangesButton").PerformClick()
                                     End Sub)

        Assert.Equal({"E101 Power False", "E102 Lighting True"}, listed)
        Assert.Equal({"E101 E101", "E102 E102"}, custom)
        ' The renumbered sheet now sorts last, and E102 stays a placeholder.
        Assert.Equal({"E102 Lighting (placeholder)", "E201 Power Plans"}, Sheets(host))
        Assert.Equal({"Modify Sheets: Done setting parameters."}, dialogs)
    End Sub

    ' Find/replace renames the selected sheets; Delete removes them once confirmed; a placeholder is made a real sheet.
    <Fact>
    Public Sub SelectedSheetsAreRenamedDeletedOrConverted()
        Dim host = OpenModel(Model)
        Dim dialogs = Drive(host, 5, Sub(f)
                                         Dim grid = C(Of DataGridView)(f, "ManageSheetsDataGridView")
                                         ' Only the current cell is set; the grid's selection is
                                         ' not cleared first. The sheet name is in column 2.
                                         grid.CurrentCell = CellOf(grid, "E101", 2)
                                         C(Of TextBox)(f, "ManageSheetsFindTextBox").Text = "power"
                                         C(Of TextBox)(f, "ManageSheetsReplaceTextBox").Text = "Lighting"
                                         ' "power" matches "Power" regardless of case, so E101's
                                         ' name becomes "Lighting" in the grid; Apply then writes
                                         ' it.
                                         C(Of Button)(f, "ManageSheetsReplaceButton").PerformClick()
                                         C(Of Button)(f, "ManageSheetsApplyChangesButton").PerformClick()
                                         grid.CurrentCell = CellOf(grid, "E102", 2)
                                         ' E102 is turned from a placeholder into a real sheet;
                                         ' afterwards the list shows it without the marker.
                                         C(Of Button)(f, "ManageSheetsConvertPlaceholderButton").PerformClick()
                                         ' E101 is still found by its number, because only its
                                         ' name was replaced.
                                         grid.CurrentCell = CellOf(grid, "E101", 2)
                                         C(Of Button)(f, "ManageSheetsDeleteButton").PerformClick()
                                     End Sub, Sub(f) If f.Text = "Confirm Delete" Then f.DialogResult = DialogResult.Yes)

        ' E101 was deleted and E102 converted; both sheets are now named "Lighting", and only E102
        ' is left.
        Assert.Equal({"E102 Lighting"}, Sheets(host))
        ' The replace message carries a warning about the selection. The five windows follow the
        ' order of the clicks.
        Assert.Equal({"Done Replacing Values - VERIFY SHEET SELECTION", "Modify Sheets", "Convert Placeholder Sheets", "Confirm Delete", "Delete Elements"}, dialogs.Select(Function(d) d.Split(":"c)(0)))
    End Sub

    ' View templates: Apply takes the chosen template's settings (its scale) into the selected view; Lock ties the
    ' selected view to the template. Both outlast saving and reopening the model.
    <Fact>
    Public Sub TemplatesAreAppliedOrLockedToSelectedViews()
        ' Only the template element carries template="true", so scale 48 is added to it alone.
        Dim host = OpenModel(Model.Replace("template=""true""", "template=""true"" scale=""48"""))
        Dim doc = host.ActiveDocument
        Dim dialogs = Drive(host, 4, Sub(f)
                                         Dim grid = C(Of DataGridView)(f, "ManageViewsDataGridView")
                                         grid.CurrentCell = CellOf(grid, "Level 1", 1)
                                         ' Apply copies the template's settings and leaves the
                                         ' view unbound, which the assertions show as scale 48
                                         ' with no template id.
                                         C(Of Button)(f, "ManageViewsApplyTemplateButton").PerformClick()
                                         grid.CurrentCell = CellOf(grid, "Level 2", 1)
                                         ' Lock binds "Level 2" to template 6.
                                         C(Of Button)(f, "ManageViewsLockTemplateButton").PerformClick()
                                     End Sub,
                                     Sub(f)
                                         ' Both clicks open "Select View Templates", and both are
                                         ' answered with the same template.
                                         If f.Text <> "Select View Templates" Then Return
                                         ' Single throws unless the window holds exactly one list
                                         ' box.
                                         AllControls(f).OfType(Of ListBox)().Single().SelectedItem = "Power Template"
                                         AllControls(f).OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
                                     End Sub)

        ' The same checks run on the live document and on a copy reopened from the saved file, so
        ' both changes must survive the save.
        host.SaveDocument()
        Dim saved = host.Application.OpenDocumentFile(doc.PathName)

        For Each d In {doc, saved}
            ' Elements 3 and 5 are "Level 1" and "Level 2".
            Dim level1 = DirectCast(d.GetElement(New ElementId(3)), View), level2 = DirectCast(d.GetElement(New ElementId(5)), View)
            ' An id of -1 means no template is bound, so "Level 1" keeps the copied scale 48
            ' without a lock.
            Assert.Equal({48, -1}, {level1.Scale, level1.ViewTemplateId.IntegerValue})
            Assert.Equal({96, 6}, {level2.Scale, level2.ViewTemplateId.IntegerValue})
        Next
        ' Only the first three windows are compared; any later ones are not fixed by this test.
        Assert.Equal({"Select View Templates", "View Templates Complete", "Select View Templates"}, dialogs.Take(3).Select(Function(d) d.Split(":"c)(0)))
    End Sub

    ' Tag rooms: each room on the selected plan's level gets a tag of the chosen type in that plan.
    <Fact>
    Public Sub RoomsAreTaggedInSelectedViews()
        ' The room is on level 1, the level of "Level 1" (id 3), and 41 is the only room tag type.
        Dim host = OpenModel(Model.Replace("</Model>", "<Element id=""40"" class=""Room"" category=""OST_Rooms"" name=""Lab"" level=""1""><Location point=""2 3 0""/><BoundingBox min=""0 0 0"" max=""4 6 9""/></Element>" &
            "<Element id=""41"" class=""FamilySymbol"" category=""OST_RoomTags"" name=""Name Only"" family=""Room Tag""/></Model>"))
        Dim dialogs = Drive(host, 4, Sub(f)
                                         Dim grid = C(Of DataGridView)(f, "ManageViewsDataGridView")
                                         grid.CurrentCell = CellOf(grid, "Level 1", 1)
                                         C(Of Button)(f, "ManageViewsTagRoomsButton").PerformClick()
                                     End Sub,
                                     Sub(f)
                                         If f.Text <> "Room/Space Tag Options" Then Return
                                         ' The host-rooms option is chosen before OK, so the tags
                                         ' go on the model's own rooms.
                                         C(Of RadioButton)(f, "TagHostRoomsRadioButton").Checked = True
                                         C(Of Button)(f, "OKButton").PerformClick()
                                     End Sub)

        Dim tags = New FilteredElementCollector(host.ActiveDocument).OfCategory(BuiltInCategory.OST_RoomTags).WhereElementIsNotElementType().Cast(Of Architecture.RoomTag)().ToList()
        Assert.Equal({"Room/Space Tag Options", "Tag All: Done tagging elements in the views selected."}, dialogs)
        ' "Lab 3 41" reads as room Lab, owned by view 3 ("Level 1"), with tag type 41: one tag, on
        ' the selected plan, of the chosen type.
        Assert.Equal({"Lab 3 41"}, tags.Select(Function(t) t.Room.Name & " " & t.OwnerViewId.IntegerValue & " " & t.GetTypeId().IntegerValue))
    End Sub

    ' Minimize annotation crop: the selected views' annotation crop offsets become 1/96 ft (1/8"); others keep theirs.
    <Fact>
    Public Sub AnnotationCropIsMinimizedOnSelectedViews()
        Dim host = OpenModel(Model)
        Dim dialogs = Drive(host, 4, Sub(f)
                                         Dim grid = C(Of DataGridView)(f, "ManageViewsDataGridView")
                                         grid.ClearSelection()
                                         CellOf(grid, "Level 1", 1).Selected = True
                                         CellOf(grid, "Power L1", 1).Selected = True
                                         C(Of Button)(f, "ButtonMinAnnotationCrop").PerformClick()
                                     End Sub)

        ' Offsets are in feet, so multiplying by 96 counts eighths of an inch, and rounding to 3
        ' places absorbs float noise. A selected view gives "1 1".
        Dim offsets = {3, 5, 7}.Select(Function(id) DirectCast(host.ActiveDocument.GetElement(New ElementId(id)), View).GetCropRegionShapeManager()).
            Select(Function(m) Math.Round(m.BottomAnnotationCropOffset * 96, 3) & " " & Math.Round(m.RightAnnotationCropOffset * 96, 3))
        ' "Level 2" (id 5) was not selected and keeps its offsets of about 1.997 eighths.
        Assert.Equal({"1 1", "1.997 1.997", "1 1"}, offsets)
        Assert.Equal({"Minimize Annotation Crop"}, dialogs.Select(Function(d) d.Split(":"c)(0)))
    End Sub

    ' Viewport locations: the grid shows a placed view's viewport X/Y (bottom left) and title offset; a moved viewport and
    ' a changed title offset are applied and read back from the model; Reset Viewport Title puts the title back in place.
    <Fact>
    Public Sub ViewportPositionAndTitleOffsetAreApplied()
        ' The self-closing viewport element is opened up so that it can carry the view-name
        ' parameters the location columns read.
        Dim host = OpenModel(Model.Replace("center=""1.5 1 0""/>", "center=""1.5 1 0""><Parameter bip=""VIEW_NAME"">Power L1</Parameter><Parameter bip=""VIEWPORT_VIEW_NAME"">Power L1</Parameter></Element>"))
        Dim read As New List(Of String)
        Dim dialogs = Drive(host, 4, Sub(f)
                                         Dim grid = C(Of DataGridView)(f, "ManageViewsDataGridView")
                                         ' Ticking the box brings in the viewport columns 9, 10,
                                         ' 14 and 15: X, Y, title X offset and title Y offset.
                                         C(Of CheckBox)(f, "ManageViewportLocationsCheckBox").Checked = True
                                         Dim row = CellOf(grid, "Power L1", 1).OwningRow
                                         ' The first read is "1 0.5 0 0": a box centred at (1.5,
                                         ' 1) with bottom left at (1, 0.5), so the box is 1 by 1
                                         ' and the title has no offset.
                                         read.Add(String.Join(" ", {9, 10, 14, 15}.Select(Function(i) row.Cells(i).Value)))
                                         ' Values are typed as text, as a user would enter them;
                                         ' the form converts them on Apply.
                                         row.Cells(9).Value = "3"
                                         row.Cells(14).Value = "0.5"
                                         C(Of Button)(f, "ManageViewsApplyChangesButton").PerformClick()
                                         ' The row is looked up again, so the read does not depend
                                         ' on the old row object surviving Apply.
                                         row = CellOf(grid, "Power L1", 1).OwningRow
                                         read.Add(String.Join(" ", {9, 10, 14, 15}.Select(Function(i) row.Cells(i).Value)))
                                         Dim vp = New FilteredElementCollector(host.ActiveDocument).OfClass(GetType(Viewport)).Cast(Of Viewport)().Single()
                                         ' Moving the bottom left X from 1 to 3 moves the centre
                                         ' from 1.5 to 3.5. The title offset reads back as 0.5.
                                         read.Add(vp.GetBoxCenter().X & " " & vp.LabelOffset.X)
                                         grid.CurrentCell = row.Cells(1)
                                         ' Reset puts the title offset back to 0 while the
                                         ' viewport stays at X 3.5.
                                         C(Of Button)(f, "ResetViewportButton").PerformClick()
                                     End Sub)

        Dim reset = New FilteredElementCollector(host.ActiveDocument).OfClass(GetType(Viewport)).Cast(Of Viewport)().Single()
        Assert.Equal({"1 0.5 0 0", "3 0.5 0.5 0", "3.5 0.5"}, read)
        Assert.Equal("3.5 0", reset.GetBoxCenter().X & " " & reset.LabelOffset.X)
        Assert.Equal({"Modify Views: Done setting parameters.", "Reset Viewport Title Position: Done resetting selected viewports.  Verify viewport title positions on sheets."}, dialogs)
    End Sub

    ' Reset Viewport Title with annotations off: the viewport is made again, and the view shows its annotations and
    ' site as before.
    <Fact>
    Public Sub ResetViewportWithAnnotationsOffLeavesTheViewShowingAsBefore()
        ' Only the viewport's view-name parameter is added; the location columns are not used
        ' here.
        Dim host = OpenModel(Model.Replace("center=""1.5 1 0""/>", "center=""1.5 1 0""><Parameter bip=""VIEWPORT_VIEW_NAME"">Power L1</Parameter></Element>"))
        Dim dialogs = Drive(host, 4, Sub(f)
                                         ' The annotations-off option is set before the reset.
                                         C(Of CheckBox)(f, "CheckBoxAnnotationsOff").Checked = True
                                         Dim grid = C(Of DataGridView)(f, "ManageViewsDataGridView")
                                         grid.CurrentCell = CellOf(grid, "Power L1", 1)
                                         C(Of Button)(f, "ResetViewportButton").PerformClick()
                                     End Sub)

        Dim doc = host.ActiveDocument
        Dim view = DirectCast(doc.GetElement(New ElementId(7)), View)
        ' After the reset "Power L1" (id 7) shows its annotation categories and the Site category,
        ' as it did before.
        Assert.Equal({False, False}, {view.AreAnnotationCategoriesHidden, view.GetCategoryHidden(doc.Settings.Categories.Item(BuiltInCategory.OST_Site).Id)})
        ' The viewport is made again, yet exactly one remains, so the old one does not survive
        ' next to the new one.
        Assert.Single(New FilteredElementCollector(doc).OfClass(GetType(Viewport)))
        Assert.Equal({"Reset Viewport Title Position: Done resetting selected viewports.  Verify viewport title positions on sheets."}, dialogs)
    End Sub

    ' Discard Changes drops an edit and lists the model's views again, unmarked (the grid as the user has it: editing
    ' on enter).
    <Fact>
    Public Sub DiscardListsModelViewsAgain()
        ' Drive is not used, so the grids keep the mode a user has, and this test answers no other
        ' window.
        Dim host = OpenModel(Model)
        Dim listed As String = Nothing
        Answering(Sub() Run(host, "UpdateCreateViewsAndSheets"),
                  Sub(f)
                      If f.Text <> "Project Setup" Then Return
                      C(Of TabControl)(f, "TabControl1").SelectedIndex = 4
                      Dim grid = C(Of DataGridView)(f, "ManageViewsDataGridView")
                      ' Making the cell current opens its editor, so EditingControl is available.
                      grid.CurrentCell = CellOf(grid, "Level 2", 1)
                      ' The text sits in the editor only until the edit is committed.
                      grid.EditingControl.Text = "Lighting L2"
                      ' Leaving the cell commits the edit, so "Level 2" is changed and marked in
                      ' the grid before Discard.
                      grid.CurrentCell = grid.Rows(0).Cells(2)
                      C(Of Button)(f, "ManageViewsDiscardButton").PerformClick()
                      ' Edited cells are marked in red; counting red cells after Discard shows
                      ' whether any mark survived.
                      listed = String.Join("|", Names(grid, 1)) & " " & grid.Rows.Cast(Of DataGridViewRow)().SelectMany(Function(r) r.Cells.Cast(Of DataGridViewCell)()).Count(Function(c) c.Style.ForeColor = Drawing.Color.Red)
                  End Sub)

        ' The list is back to the model's names and no cell is marked.
        Assert.Equal("Level 1|Level 2|Power L1 0", listed)
        ' Nothing was applied, so the model keeps its names.
        Assert.Equal({"Level 1", "Level 2", "Power L1"}, ViewNames(host))
    End Sub

    ' Manage sheets in Excel: the grid goes to the workbook chosen; a name edited there comes back marked and is applied.
    <Fact>
    Public Sub ManagedSheetsRoundTripThroughExcel()
        Dim host = OpenModel(Model)
        Dim book = Path.Combine(NewFolder(), "Sheets.xlsx")
        Dim written As List(Of String) = Nothing
        Dim dialogs = Drive(host, 5, Sub(f)
                                         C(Of Button)(f, "ManageSheetsEditInExcelButton").PerformClick()
                                         Using wb As New XLWorkbook(book)
                                             Dim ws = wb.Worksheet("Sheet1")
                                             ' Two data rows under the header; columns 1 to 3 are
                                             ' element id, sheet number and name ("31 E101
                                             ' Power").
                                             written = Enumerable.Range(2, 2).Select(Function(r) ws.Cell(r, 1).GetString() & " " & ws.Cell(r, 2).GetString() & " " & ws.Cell(r, 3).GetString()).ToList()
                                             ' Row 2 is E101, and column 3 is its name.
                                             ws.Cell(2, 3).Value = "Power Plans"
                                             wb.Save()
                                         End Using
                                         C(Of Button)(f, "ManageSheetsReloadExcelButton").PerformClick()
                                         C(Of Button)(f, "ManageSheetsApplyChangesButton").PerformClick()
                                     End Sub, Sub(f) ChooseFile(f, book))

        Assert.Equal({"31 E101 Power", "33 E102 Lighting"}, written)
        ' Only the name changed; E102 stays a placeholder.
        Assert.Equal({"E101 Power Plans", "E102 Lighting (placeholder)"}, Sheets(host))
        Assert.Equal("Modify Sheets: Done setting parameters.", dialogs.Last())
    End Sub

    ' The selected sheets are saved as a print set under the name asked for; the revision report lists the chosen
    ' revision's clouds on the selected sheets.
    <Fact>
    Public Sub SelectedSheetsMakePrintSetAndRevisionReport()
        Dim host = OpenModel(Model)
        Dim report As String = Nothing
        Dim dialogs = Drive(host, 5, Sub(f)
                                         Dim grid = C(Of DataGridView)(f, "ManageSheetsDataGridView")
                                         ' Both sheets are selected for the print set and for the
                                         ' report.
                                         grid.SelectAll()
                                         C(Of Button)(f, "ButtonSaveAsPrintSheetSet").PerformClick()
                                         C(Of Button)(f, "ButtonListSheetRevisionClouds").PerformClick()
                                     End Sub,
                                     Sub(f)
                                         If f.Text = "Sheet Set Name" Then
                                             ' The name goes into the window's first text box.
                                             AllControls(f).OfType(Of TextBox)().First().Text = "Electrical"
                                             AllControls(f).OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
                                         End If
                                         ' The report text is read from the report window's
                                         ' private StringToWrite field. If no such field exists,
                                         ' GetField gives Nothing and the call after it throws,
                                         ' failing the test.
                                         If f.Text = "Revion Report" Then report = CStr(f.GetType().GetField("StringToWrite", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f))
                                     End Sub)

        Dim sets = New FilteredElementCollector(host.ActiveDocument).OfClass(GetType(ViewSheetSet)).Cast(Of ViewSheetSet)().ToList()
        Assert.Equal({"Electrical"}, sets.Select(Function(v) v.Name))
        ' The set holds both selected sheets; they are sorted because the set's order is not
        ' fixed.
        Assert.Equal({"E101", "E102"}, sets(0).Views.Cast(Of ViewSheet)().Select(Function(v) v.SheetNumber).OrderBy(Function(n) n))
        ' Revision cloud 35 is on E101 and carries "For Permit", so the report finds one cloud.
        Assert.Contains("REVISION CLOUDS FOUND: 1", report)
        Assert.Contains("For Permit", report)
        Assert.Equal({"Sheet Set Name", "Create Sheet Set", "Revion Report"}, dialogs.Select(Function(d) d.Split(":"c)(0)))
    End Sub

    ''' <summary>Answers the preset name dialog with the name.</summary>
    Private Shared Sub NamePreset(f As Form, name As String)
        ' The combo's text is set rather than an item selected, so a name not yet in the list can
        ' be given.
        f.Controls.OfType(Of ComboBox)().Single().Text = name
        f.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
    End Sub

    ' Insert views: a presets file is chosen; the views of another model are listed, a sheet saved as a preset and copied in.
    <Fact>
    Public Sub ViewsOfAnotherModelAreSavedAsPresetAndInserted()
        Dim host = OpenModel(Model)
        Dim folder = NewFolder()
        ' The test writes nothing to this path; it is chosen in the first Open window.
        Dim presets = Path.Combine(folder, "Presets.txt")
        Dim source = Path.Combine(folder, "Details.xml")
        ' The source holds one section and one sheet, G001, with a title block of type A0 placed
        ' on it.
        File.WriteAllText(source, "<Model title=""Details""><Element id=""1"" class=""ViewSection"" category=""OST_Views"" name=""Typical Detail"" viewType=""Section""/>" &
                          "<Element id=""2"" class=""ViewSheet"" category=""OST_Sheets"" name=""Notes""><Parameter bip=""SHEET_NUMBER"">G001</Parameter></Element>" &
                          "<Element id=""3"" class=""FamilySymbol"" category=""OST_TitleBlocks"" name=""A0"" family=""Titleblock""/>" &
                          "<Element id=""4"" class=""FamilyInstance"" category=""OST_TitleBlocks"" name=""A0"" type=""3"" view=""2""/></Model>")
        Dim available As List(Of String) = Nothing
        Dim dialogs = Drive(host, 6, Sub(f)
                                         ' Browse opens an Open window, answered with the presets
                                         ' file.
                                         C(Of Button)(f, "PresetsFileBrowseButton").PerformClick()
                                         ' Choosing a Revit file opens a second Open window, which
                                         ' is answered with the source model.
                                         C(Of RadioButton)(f, "RadioButtonRVTFile").Checked = True
                                         Dim list = C(Of DataGridView)(f, "DataGridInsertViewList")
                                         ' Columns 0 and 1 are name and type, paired row by row.
                                         available = Names(list, 0).Zip(Names(list, 1), Function(a, b) a & " " & b).ToList()
                                         list.ClearSelection()
                                         ' Only the sheet row is selected, found by its type in
                                         ' column 1.
                                         list.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(1).Value) = "DrawingSheet").Selected = True
                                         C(Of Button)(f, "AddToListButton").PerformClick()
                                         C(Of Button)(f, "SavePresetButton").PerformClick()
                                         ' Saving the preset comes before inserting, so both the
                                         ' file and the model are checked afterwards.
                                         C(Of Button)(f, "ApplySelectedParametersButton").PerformClick()
                                     End Sub,
                                     Sub(f)
                                         ' A file-type combo mentioning "Revit" tells the model
                                         ' chooser apart from the presets chooser.
                                         If f.Text = "Open" Then ChooseFile(f, If(f.Controls.OfType(Of ComboBox)().Any(Function(c) c.Text.Contains("Revit")), source, presets))
                                         If f.Text = "Save As Preset" Then NamePreset(f, "Details")
                                     End Sub)

        Assert.Equal({"G001: Notes DrawingSheet", "Typical Detail Section"}, available)
        ' A preset line is tab-separated: marker, preset name, view name, view type and source
        ' path.
        Assert.Equal({"InsertViewsPreset|Details|G001: Notes|DrawingSheet|" & source}, File.ReadAllLines(presets).Select(Function(l) l.Replace(vbTab, "|")))
        Assert.Equal({"E101 Power", "E102 Lighting (placeholder)", "G001 Notes"}, Sheets(host))
        ' The sheet's title block came with it, of a type the model holds: the source's family and type.
        Dim doc = host.ActiveDocument
        ' Single demands exactly one title block instance on the sheet named "Notes".
        Dim block = New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_TitleBlocks).WhereElementIsNotElementType().Single(Function(e) doc.GetElement(e.OwnerViewId).Name = "Notes")
        Dim blockType = Assert.IsType(Of FamilySymbol)(doc.GetElement(block.GetTypeId()))
        Assert.Equal({"Titleblock", "A0"}, {blockType.FamilyName, blockType.Name})
        Assert.Equal({"Open", "Open", "Save As Preset", "Finished Inserting Views"}, dialogs.Select(Function(d) d.Split(":"c)(0)))
    End Sub

    ' Insert views: a sheet of another model that this model has already (same number and name) is reported, not copied again.
    <Fact>
    Public Sub ASheetTheModelHasIsNotInsertedAgain()
        Dim host = OpenModel(Model)
        Dim source = Path.Combine(NewFolder(), "Details.xml")
        ' The source sheet has the same number and name as E101 in the model.
        File.WriteAllText(source, "<Model title=""Details""><Element id=""2"" class=""ViewSheet"" category=""OST_Sheets"" name=""Power""><Parameter bip=""SHEET_NUMBER"">E101</Parameter></Element></Model>")
        Dim dialogs = Drive(host, 6, Sub(f)
                                         C(Of RadioButton)(f, "RadioButtonRVTFile").Checked = True
                                         Dim list = C(Of DataGridView)(f, "DataGridInsertViewList")
                                         list.ClearSelection()
                                         ' The only row in the list is that sheet.
                                         list.Rows(0).Selected = True
                                         C(Of Button)(f, "AddToListButton").PerformClick()
                                         C(Of Button)(f, "ApplySelectedParametersButton").PerformClick()
                                     End Sub, Sub(f) If f.Text = "Open" Then ChooseFile(f, source))

        Assert.Equal({"E101 Power", "E102 Lighting (placeholder)"}, Sheets(host))
        ' The last window ends with the skip notice naming the sheet that was not copied.
        Assert.EndsWith("Existing View Skipped: E101: Power", dialogs.Last())
    End Sub

    ' Presets: a preset saved while no preset is selected is listed and selected.
    <Fact>
    Public Sub APresetSavedWithNoneSelectedIsListedAndSelected()
        Dim host = OpenModel(Model)
        Dim folder = NewFolder()
        Dim presets = Path.Combine(folder, "Presets.txt")
        Dim source = Path.Combine(folder, "Details.xml")
        File.WriteAllText(source, "<Model title=""Details""><Element id=""1"" class=""ViewSection"" category=""OST_Views"" name=""Typical Detail"" viewType=""Section""/></Model>")
        Dim selected As List(Of String) = Nothing
        Drive(host, 6, Sub(f)
                           C(Of Button)(f, "PresetsFileBrowseButton").PerformClick()
                           Dim box = C(Of ListBox)(f, "ListBoxInsertViewsPresets")
                           ' No preset is selected when the new one is saved, the case this test
                           ' covers.
                           box.ClearSelected()
                           C(Of RadioButton)(f, "RadioButtonRVTFile").Checked = True
                           C(Of DataGridView)(f, "DataGridInsertViewList").Rows(0).Selected = True
                           C(Of Button)(f, "AddToListButton").PerformClick()
                           C(Of Button)(f, "SavePresetButton").PerformClick()
                           ' The selection is read after the save and must hold only the new
                           ' preset.
                           selected = box.SelectedItems.Cast(Of String)().ToList()
                       End Sub,
                       Sub(f)
                           If f.Text = "Open" Then ChooseFile(f, If(f.Controls.OfType(Of ComboBox)().Any(Function(c) c.Text.Contains("Revit")), source, presets))
                           If f.Text = "Save As Preset" Then NamePreset(f, "Details")
                       End Sub)

        Assert.Equal({"Details"}, selected)
    End Sub

    ' Presets: choosing a preset lists its views; a preset is renamed, a view deleted from it, a preset deleted
    ' (once confirmed); the file keeps each change (UTF-16, "%UserProfile%" for the home folder).
    <Fact>
    Public Sub PresetsAreRenamedTrimmedAndDeleted()
        Dim host = OpenModel(Model)
        Dim presets = Path.Combine(NewFolder(), "Presets.txt")
        ' Preset A has two views and B one. The lines are written in UTF-16, and A's path uses the
        ' %UserProfile% token.
        File.WriteAllLines(presets, {"InsertViewsPreset" & vbTab & "A" & vbTab & "One" & vbTab & "Section" & vbTab & "%UserProfile%" & "/m.rvt",
                                     "InsertViewsPreset" & vbTab & "A" & vbTab & "Two" & vbTab & "Section" & vbTab & "%UserProfile%" & "/m.rvt",
                                     "InsertViewsPreset" & vbTab & "B" & vbTab & "Three" & vbTab & "Section" & vbTab & "/x.rvt"}, Text.Encoding.Unicode)
        Dim shown As List(Of String) = Nothing
        Dim afterRename As String() = Nothing
        Dim dialogs = Drive(host, 6, Sub(f)
                                         C(Of Button)(f, "PresetsFileBrowseButton").PerformClick()
                                         Dim box = C(Of ListBox)(f, "ListBoxInsertViewsPresets")
                                         Dim list = C(Of DataGridView)(f, "DataGridInsertViewList")
                                         box.ClearSelected()
                                         ' Choosing A lists its two views in the grid.
                                         box.SelectedItem = "A"
                                         shown = Names(list, 0)
                                         C(Of Button)(f, "RenameButton").PerformClick()
                                         ' ReadAllLines detects the UTF-16 byte order mark, so
                                         ' this read needs no encoding.
                                         afterRename = File.ReadAllLines(presets)
                                         list.ClearSelection()
                                         ' Column 0 holds the view name.
                                         list.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(0).Value) = "One").Selected = True
                                         ' "One" is removed from the renamed preset, leaving
                                         ' "Two".
                                         C(Of Button)(f, "DeleteFromSourceButton").PerformClick()
                                         box.ClearSelected()
                                         box.SelectedItem = "B"
                                         ' Deleting B asks for confirmation, answered Yes.
                                         C(Of Button)(f, "DeletePresetButton").PerformClick()
                                     End Sub,
                                     Sub(f)
                                         If f.Text = "Open" Then ChooseFile(f, presets)
                                         If f.Text = "Rename Preset" Then NamePreset(f, "C")
                                         If f.Text = "Delete Presets" Then f.DialogResult = DialogResult.Yes
                                     End Sub)

        Assert.Equal({"One", "Two"}, shown)
        ' The second and third tab fields are preset and view name: both of A's lines now say C,
        ' and B is untouched.
        Assert.Equal({"C|One", "C|Two", "B|Three"}, afterRename.Select(Function(l) l.Split(vbTab(0))(1) & "|" & l.Split(vbTab(0))(2)))
        ' One line remains, still UTF-16, with the %UserProfile% token kept as written.
        Assert.Equal({"InsertViewsPreset" & vbTab & "C" & vbTab & "Two" & vbTab & "Section" & vbTab & "%UserProfile%/m.rvt"}, File.ReadAllLines(presets, Text.Encoding.Unicode))
        Assert.Equal({"Open", "Rename Preset", "Delete Presets"}, dialogs.Select(Function(d) d.Split(":"c)(0)))
    End Sub

    ' Worksets: a name typed in a new row is created, a changed name renames its workset.
    <Fact>
    Public Sub WorksetsAreCreatedAndRenamed()
        ' A model with no elements, workshared through the central path, holding the two default
        ' worksets.
        Dim host = OpenModel(ModelXml(central:="\\server\Tower.rvt"))
        Dim listed As List(Of String) = Nothing
        Dim dialogs = Drive(host, 7, Sub(f)
                                         Dim grid = C(Of DataGridView)(f, "WorksetsDataGridView")
                                         listed = Names(grid, 1)
                                         ' Row 1 is "Workset1", renamed here.
                                         grid.Rows(1).Cells(1).Value = "Lighting"
                                         ' The added row goes in at index 2, ahead of the
                                         ' placeholder row for adding.
                                         grid.Rows.Add()
                                         grid.Rows(2).Cells(1).Value = "Power"
                                         C(Of Button)(f, "WorksetsApplyChangesButton").PerformClick()
                                     End Sub)

        Assert.Equal({"Shared Levels and Grids", "Workset1"}, listed)
        ' "Workset1" became "Lighting", and "Power" was created.
        Assert.Equal({"Shared Levels and Grids", "Lighting", "Power"}, Worksets(host))
        Assert.Equal({"Modify Worksets: Done applying changes."}, dialogs)
    End Sub

    Private Shared Function Worksets(host As RevitHost.HostSession) As List(Of String)
        ' Names come in collector order; the assertions expect the creation order.
        Return New FilteredWorksetCollector(host.ActiveDocument).Select(Function(w) w.Name).ToList()
    End Function

    ' Worksets in Excel: the grid goes to the workbook chosen; a renamed and an added line come back marked and are applied.
    <Fact>
    Public Sub WorksetsRoundTripThroughExcel()
        Dim host = OpenModel(Model)
        Dim book = Path.Combine(NewFolder(), "Worksets.xlsx")
        Dim written As List(Of String) = Nothing
        Dim dialogs = Drive(host, 7, Sub(f)
                                         C(Of Button)(f, "WorksetsEditInExcelButton").PerformClick()
                                         Using wb As New XLWorkbook(book)
                                             Dim ws = wb.Worksheet("Sheet1")
                                             ' Row 1 is a header; rows 2 and 3 hold id and name.
                                             written = Enumerable.Range(1, 3).Select(Function(r) ws.Cell(r, 1).GetString() & "|" & ws.Cell(r, 2).GetString()).ToList()
                                             ' Row 3 renames "Workset1". Row 4 is a new line with
                                             ' a name and no id, so it becomes a new workset.
                                             ws.Cell(3, 2).Value = "Lighting"
                                             ws.Cell(4, 2).Value = "Power"
                                             wb.Save()
                                         End Using
                                         C(Of Button)(f, "WorksetsReloadFromExcelButton").PerformClick()
                                         C(Of Button)(f, "WorksetsApplyChangesButton").PerformClick()
                                     End Sub, Sub(f) ChooseFile(f, book))

        Assert.Equal({"Workset Id|Workset Name", "1|Shared Levels and Grids", "2|Workset1"}, written)
        Assert.Equal({"Shared Levels and Grids", "Lighting", "Power"}, Worksets(host))
        Assert.Equal("Modify Worksets: Done applying changes.", dialogs.Last())
    End Sub

    ' Worksets from the link (the form picks the only link): a name the model lacks is appended (marked), Discard lists the model's again, and an
    ' appended name is created on Apply.
    <Fact>
    Public Sub LinkWorksetsAreAppendedDiscardedAndCreated()
        Dim shell = Path.Combine(NewFolder(), "Shell.xml")
        File.WriteAllText(shell, "<Model title=""Shell""/>")
        ' A link type pointing at the empty Shell model, and its single instance, so the form has
        ' one link to pick.
        Dim host = OpenModel(Model.Replace("</Model>", "<Element id=""40"" class=""RevitLinkType"" category=""OST_RvtLinks"" name=""Shell"" path=""" & shell & """/>" &
            "<Element id=""41"" class=""RevitLinkInstance"" category=""OST_RvtLinks"" name=""Shell"" type=""40""/></Model>"))
        ' A workset is made in the link's own document, inside a transaction, so the link lists a
        ' name the host lacks.
        Dim link = DirectCast(host.ActiveDocument.GetElement(New ElementId(41)), RevitLinkInstance).GetLinkDocument()
        Dim t As New Transaction(link, "Worksets")
        t.Start()
        Workset.Create(link, "Fire Alarm")
        t.Commit()
        Dim linked As List(Of String) = Nothing
        Dim discarded As List(Of String) = Nothing
        Dim dialogs = Drive(host, 7, Sub(f)
                                         Dim fromLink = C(Of DataGridView)(f, "WorksetsLinkDataGridView")
                                         Dim grid = C(Of DataGridView)(f, "WorksetsDataGridView")
                                         ' The link grid holds names in column 0.
                                         linked = Names(fromLink, 0)
                                         fromLink.ClearSelection()
                                         ' Row 2 is "Fire Alarm", the name the host lacks.
                                         fromLink.Rows(2).Cells(0).Selected = True
                                         C(Of Button)(f, "WorksetsAppendLinkButton").PerformClick()
                                         ' Discard drops the appended row, and the grid lists the
                                         ' model's worksets again.
                                         C(Of Button)(f, "WorksetsDiscardButton").PerformClick()
                                         discarded = Names(grid, 1)
                                         fromLink.ClearSelection()
                                         fromLink.Rows(2).Cells(0).Selected = True
                                         ' The name is appended again so that Apply has something
                                         ' to create.
                                         C(Of Button)(f, "WorksetsAppendLinkButton").PerformClick()
                                         C(Of Button)(f, "WorksetsApplyChangesButton").PerformClick()
                                     End Sub)

        Assert.Equal({"Shared Levels and Grids", "Workset1", "Fire Alarm"}, linked)
        Assert.Equal({"Shared Levels and Grids", "Workset1"}, discarded)
        ' Only the name appended after the discard is created; Discard itself changed nothing in
        ' the model.
        Assert.Equal({"Shared Levels and Grids", "Workset1", "Fire Alarm"}, Worksets(host))
        Assert.Equal({"Modify Worksets: Done applying changes."}, dialogs)
    End Sub

End Class
