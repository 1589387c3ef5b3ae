Imports Autodesk.Revit.DB
Imports ClosedXML.Excel

' Project Setup's first four tabs (project setup, create sheets, create views, dependent views), from its
' ribbon command, on a model with two levels, a title block, a floor plan type, a view template, a phase
' and a scope box; the form driven through its controls.
Public Class ProjectSetupTests

    Private Shared ReadOnly Model As String = ModelXml(
        "<Element id=""30"" class=""FamilySymbol"" category=""OST_TitleBlocks"" name=""A1"" family=""Title Block""/>" &
        "<Element id=""31"" class=""ViewFamilyType"" name=""Floor Plan"" viewFamily=""FloorPlan""/>" &
        "<Element id=""32"" class=""ViewPlan"" category=""OST_Views"" name=""Lighting Template"" viewType=""FloorPlan"" template=""true""/>" &
        "<Element id=""33"" class=""Phase"" category=""OST_Phases"" name=""New Construction""/>" &
        "<Element id=""34"" class=""Element"" category=""OST_VolumeOfInterest"" name=""Zone A""><BoundingBox min=""0 0 0"" max=""20 20 10""/><Parameter bip=""DATUM_TEXT"">Zone A</Parameter></Element>" &
        "<Element id=""35"" class=""ViewSheet"" category=""OST_Sheets"" name=""Existing""><Parameter bip=""SHEET_NUMBER"">E001</Parameter></Element>").
        Replace("viewType=""FloorPlan""/>", "viewType=""FloorPlan""><Parameter bip=""VIEW_PHASE"" storage=""ElementId"">33</Parameter>" &
                "<Parameter bip=""VIEWER_VOLUME_OF_INTEREST_CROP"" storage=""ElementId"">-1</Parameter></Element>")

    ''' <summary>Runs the Project Setup button's command; drive gets the form (message boxes are answered by Answering).</summary>
    Private Shared Function Open(host As RevitHost.HostSession, drive As Action(Of Form)) As List(Of String)
        Return Answering(Sub() Run(host, "UpdateCreateViewsAndSheets"), Sub(f) If f.GetType().Name = "ProjectSetup" Then drive(f))
    End Function

    ''' <summary>Shows the tab (its buttons click only while shown), as the user picks it.</summary>
    Private Shared Sub Tab(f As Form, index As Integer)
        C(Of TabControl)(f, "TabControl1").SelectedIndex = index
    End Sub

    Private Shared Sub Fill(grid As DataGridView, ParamArray rows As String()())
        For Each r In rows
            grid.Rows.Add(r)
        Next
    End Sub

    Private Shared Function Sheets(doc As Document) As List(Of String)
        Return New FilteredElementCollector(doc).OfClass(GetType(ViewSheet)).Cast(Of ViewSheet)().Select(
            Function(s) s.SheetNumber & " " & s.Name & " " & New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_TitleBlocks).WhereElementIsNotElementType().Where(Function(e) e.OwnerViewId = s.Id).Count()).ToList()
    End Function

    ''' <summary>The plans (not templates): name, level, template, and the sheet they stand on.</summary>
    Private Shared Function Plans(doc As Document) As List(Of String)
        Dim sheetOf = Function(v As View) New FilteredElementCollector(doc).OfClass(GetType(Viewport)).Cast(Of Viewport)().Where(Function(p) p.ViewId = v.Id).Select(Function(p) DirectCast(doc.GetElement(p.SheetId), ViewSheet).SheetNumber).FirstOrDefault()
        Return New FilteredElementCollector(doc).OfClass(GetType(ViewPlan)).Cast(Of ViewPlan)().Where(Function(v) Not v.IsTemplate).Select(
            Function(v) v.Name & "|" & v.GenLevel.Name & "|" & v.ViewTemplateId.ToString() & "|" & sheetOf(v)).ToList()
    End Function

    ''' <summary>The dependents of the plan Level 1: name and scope box.</summary>
    Private Shared Function Dependents(doc As Document) As List(Of String)
        Return DirectCast(doc.GetElement(New ElementId(3)), View).GetDependentViewIds().Select(Function(i) doc.GetElement(i).Name & "|" & doc.GetElement(i).Parameter(BuiltInParameter.VIEWER_VOLUME_OF_INTEREST_CROP).AsElementId().ToString()).ToList()
    End Function

    <Fact>
    Public Sub ButtonOpensTheFormWithAllItsTabs()
        Dim host = OpenModel(Model)
        Dim tabs As New List(Of String)
        Dim dialogs = Open(host, Sub(f) tabs.AddRange(C(Of TabControl)(f, "TabControl1").TabPages.Cast(Of TabPage)().Select(Function(p) p.Text)))

        Assert.Equal({"PROJECT SETUP", "CREATE SHEETS", "CREATE VIEWS", "DEPENDENT VIEWS", "MANAGE VIEWS AND VIEWPORTS", "MANAGE SHEETS", "INSERT VIEWS", "WORKSETS"}, tabs)
        Assert.Equal({"Project Setup"}, dialogs)
    End Sub

    ' Create sheets: sheets typed into the grid are made with the chosen title block (placeholders: none);
    ' a number the model has already, or a sheet with no name, is listed as not made, and the others stay.
    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub SheetsListedInTheFormAreCreatedWithTheTitleBlock(placeholders As Boolean)
        Dim host = OpenModel(Model)
        Dim dialogs = Open(host, Sub(f)
                                     Tab(f, 1)
                                     C(Of CheckBox)(f, "PlaceHoldersOnlyCheckBox").Checked = placeholders
                                     Fill(C(Of DataGridView)(f, "SheetsToCreateDataGrid"), {"A101", "Ground"}, {"E001", "Again"}, {"A102", "First"}, {"A103", ""})
                                     C(Of Button)(f, "CreateViewsSheetsButton").PerformClick()
                                 End Sub)

        Dim made = If(placeholders, "0", "1")
        Assert.Equal({"E001 Existing 0", "A101 Ground " & made, "A102 First " & made}, Sheets(host.ActiveDocument))
        Assert.Equal({False, placeholders, placeholders}, New FilteredElementCollector(host.ActiveDocument).OfClass(GetType(ViewSheet)).Cast(Of ViewSheet)().Select(Function(s) s.IsPlaceholder))
        Assert.Equal({"Project Setup", "Sheet Creation: The following sheets were not created because they either already exist or not enough information was supplied: " & vbCrLf & vbCrLf & "Sheet E001" & vbCrLf & "Sheet A103", "Sheet Creation: Done creating new sheets."}, dialogs)
    End Sub

    ' Create views: a plan with the template locked on and placed on its sheet, one without either; a name
    ' the model has already is listed and not made.
    <Fact>
    Public Sub ViewsListedInTheFormAreCreatedWithTemplatesAndPlacedOnSheets()
        Dim host = OpenModel(Model)
        Dim dialogs = Open(host, Sub(f)
                                     Tab(f, 2)
                                     C(Of CheckBox)(f, "PlaceViewOnSheetCheckBox").Checked = True
                                     C(Of CheckBox)(f, "LockViewTemplateCheckBox").Checked = True
                                     Fill(C(Of DataGridView)(f, "ViewsToCreateDataGrid"), {"L1 Lighting", "Level 1", "", "Lighting Template", "", "", "", "Plan", "E001"},
                                          {"L2 Lighting", "Level 2", "", "", "", "", "", "Plan", ""}, {"Level 1", "Level 1", "", "", "", "", "", "Plan", ""})
                                     C(Of Button)(f, "Button9").PerformClick()
                                 End Sub)

        Assert.Equal({"Level 1|Level 1|-1|", "L1 Lighting|Level 1|32|E001", "L2 Lighting|Level 2|-1|"}, Plans(host.ActiveDocument))
        Assert.Contains(dialogs, Function(d) d.StartsWith("View Creation: The following views were not created") AndAlso d.EndsWith(vbCrLf & "Level 1"))
    End Sub

    ' Create views from the template's lists: each per-level view once per level, named after the level, for
    ' the sheet of the level's number (# in the sheet column).
    <Fact>
    Public Sub ViewListIsBuiltFromTheTemplateListsPerLevel()
        Dim host = OpenModel(Model)
        Dim built As New List(Of String)
        Dim dialogs = Open(host, Sub(f)
                                     Tab(f, 2)
                                     Dim grid = C(Of DataGridView)(f, "ViewsPerLevelDataGrid")
                                     Dim row = grid.Rows(grid.Rows.Add())
                                     row.Selected = True
                                     row.Cells(0).Value = "Lighting"
                                     row.Cells(6).Value = "Plan"
                                     row.Cells(7).Value = "E#01"
                                     built.AddRange(C(Of DataGridView)(f, "ViewsToCreateDataGrid").Rows.Cast(Of DataGridViewRow)().Where(Function(r) Not r.IsNewRow).Select(Function(r) String.Join("|", {0, 1, 7, 8}.Select(Function(i) CStr(r.Cells(i).Value)))))
                                 End Sub)

        Assert.Equal({"Level 1 - Lighting|Level 1|Plan|E101", "Level 2 - Lighting|Level 2|Plan|E201"}, built)
    End Sub

    ' A view on a level the model lacks stops the run: nothing is made.
    <Fact>
    Public Sub AViewOnAnUnknownLevelCreatesNoViews()
        Dim host = OpenModel(Model)
        Dim dialogs = Open(host, Sub(f)
                                     Tab(f, 2)
                                     Fill(C(Of DataGridView)(f, "ViewsToCreateDataGrid"), {"L1 Power", "Level 1", "", "", "", "", "", "Plan", ""}, {"Roof Power", "Roof", "", "", "", "", "", "Plan", ""})
                                     C(Of Button)(f, "Button9").PerformClick()
                                 End Sub)

        Assert.Equal({"Level 1|Level 1|-1|"}, Plans(host.ActiveDocument))
        Assert.Contains(dialogs, Function(d) d.Contains("level called 'Roof'"))
    End Sub

    ' The sheet list written to the template workbook (Edit in Excel), edited there with a view added, is read
    ' back into the form and made.
    <Fact>
    Public Sub SheetsAndViewsEditedInTheWorkbookAreCreated()
        Dim host = OpenModel(Model)
        Dim dialogs = Open(host, Sub(f)
                                     Tab(f, 1)
                                     Fill(C(Of DataGridView)(f, "SheetsToCreateDataGrid"), {"P201", "Power"})
                                     C(Of Button)(f, "EditListsButton").PerformClick()
                                     Using wb As New XLWorkbook(C(Of ComboBox)(f, "SelectedTemplateTextBox").Text)
                                         Dim ws = wb.Worksheet("Sheet1")
                                         Assert.Equal("P201 Power", ws.Cell("K5").GetString() & " " & ws.Cell("L5").GetString())
                                         ws.Cell("L5").Value = "Power Level 2"
                                         ws.Cell("A5").Value = "L2 Power" : ws.Cell("B5").Value = "Level 2" : ws.Cell("H5").Value = "plan" : ws.Cell("I5").Value = "P201"
                                         wb.Save()
                                     End Using
                                     C(Of Button)(f, "ReloadListsButton").PerformClick()
                                     C(Of Button)(f, "CreateViewsSheetsButton").PerformClick()
                                     Tab(f, 2)
                                     C(Of CheckBox)(f, "PlaceViewOnSheetCheckBox").Checked = True
                                     C(Of Button)(f, "ReloadViewsToCreateFromExcelButton").PerformClick()
                                     C(Of Button)(f, "Button9").PerformClick()
                                 End Sub)

        Assert.Equal({"E001 Existing 0", "P201 Power Level 2 1"}, Sheets(host.ActiveDocument))
        Assert.Equal({"Level 1|Level 1|-1|", "L2 Power|Level 2|-1|P201"}, Plans(host.ActiveDocument))
        Assert.Equal({"Project Setup", "Finished Reload: Finished reloading from Excel.", "Sheet Creation: Done creating new sheets.", "Finished Reload: Finished reloading from Excel.", "View Creation: Done creating new views."}, dialogs)
    End Sub

    ' Dependent views: one per ticked scope box under the selected plan, named after it and cropped by it;
    ' Remove Dependents takes them away again.
    <Fact>
    Public Sub DependentsAreMadeFromScopeBoxesAndRemoved()
        Dim host = OpenModel(Model)
        Dim doc = host.ActiveDocument
        Dim made As List(Of String) = Nothing
        Dim dialogs = Open(host, Sub(f)
                                     Tab(f, 3)
                                     Dim parents = C(Of DataGridView)(f, "SelectParentViewsDataGridView")
                                     parents.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells(0).Value) = "Level 1").Cells(0).Selected = True
                                     Dim boxes = C(Of CheckedListBox)(f, "ProjectScopeBoxesCheckedListBox")
                                     boxes.SetItemChecked(boxes.Items.IndexOf("Zone A"), True)
                                     C(Of Button)(f, "CreateDependentsFromScopeBoxButton").PerformClick()
                                     made = Dependents(doc)
                                     parents.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells(0).Value) = "Level 1").Cells(0).Selected = True
                                     C(Of Button)(f, "RemoveDependentsButton").PerformClick()
                                 End Sub)

        Assert.Equal({"Level 1 - Zone A|34"}, made)
        Assert.Empty(Dependents(doc))
        Assert.Equal({"Project Setup", "Create Dependent Views: Finished creating dependent views.", "Remove Dependent Views: Finished Removing dependent views."}, dialogs)
    End Sub

    ' Project setup: rooms edited in the rooms workbook (Documents\BradeRia Files\RoomsToCreate.xlsx) are read
    ' into the list and made unplaced on the active view's phase, with their numbers and names.
    <Fact>
    Public Sub UnplacedRoomsFromTheWorkbookAreCreatedOnTheViewsPhase()
        Dim folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "BradeRia Files")
        Directory.CreateDirectory(folder)
        Using wb As New XLWorkbook()
            Dim ws = wb.AddWorksheet("Sheet1")
            ws.Cell("A1").Value = "Number" : ws.Cell("B1").Value = "Name"
            ws.Cell("A2").Value = "101" : ws.Cell("B2").Value = "Office"
            ws.Cell("A3").Value = "102" : ws.Cell("B3").Value = "Store"
            wb.SaveAs(Path.Combine(folder, "RoomsToCreate.xlsx"))
        End Using
        Dim host = OpenModel(Model)
        Dim dialogs = Open(host, Sub(f)
                                     C(Of Button)(f, "ReloadRoomsFromExcelButton").PerformClick()
                                     C(Of Button)(f, "CreateUnplacedRoomsButton").PerformClick()
                                 End Sub)

        Assert.Equal({"101 Office 33", "102 Store 33"}, New FilteredElementCollector(host.ActiveDocument).OfClass(GetType(Autodesk.Revit.DB.Architecture.Room)).Cast(Of Autodesk.Revit.DB.Architecture.Room)().Select(
            Function(r) r.Number & " " & r.Name & " " & r.Parameter(BuiltInParameter.ROOM_PHASE).AsElementId().ToString()))
    End Sub

    ''' <summary>
    ''' A model (Model, with a project base point) linking Shell.xml at 5 ft east: a scope box, true north turned, a room,
    ''' a sheet with an A2 title block of a family that also has A3, and a plan with a dependent on the scope box.
    ''' </summary>
    Private Shared Function OpenWithLink() As RevitHost.HostSession
        Dim shell = Path.Combine(NewFolder(), "Shell.xml")
        File.WriteAllText(shell, "<Model title=""Shell"">" &
            "<Element id=""1"" class=""Element"" category=""OST_VolumeOfInterest"" name=""Zone B""><BoundingBox min=""0 0 0"" max=""10 10 10""/></Element>" &
            "<Element id=""8"" class=""ProjectLocation"" name=""Internal"" angle=""0.5""/>" &
            "<Element id=""9"" class=""Phase"" category=""OST_Phases"" name=""New Construction""/>" &
            "<Element id=""10"" class=""Room"" category=""OST_Rooms"" name=""Lab""><Location point=""2 3 0""/><BoundingBox min=""0 0 0"" max=""4 6 9""/>" &
            "<Parameter bip=""ROOM_NUMBER"" name=""Number"">L1</Parameter><Parameter bip=""ROOM_NAME"" name=""Name"">Lab</Parameter></Element>" &
            "<Element id=""2"" class=""FamilySymbol"" category=""OST_TitleBlocks"" name=""A2"" family=""Shell Border""/>" &
            "<Element id=""3"" class=""FamilySymbol"" category=""OST_TitleBlocks"" name=""A3"" family=""Shell Border""/>" &
            "<Element id=""4"" class=""ViewSheet"" category=""OST_Sheets"" name=""Site""><Parameter bip=""SHEET_NUMBER"">S1</Parameter></Element>" &
            "<Element id=""5"" class=""FamilyInstance"" category=""OST_TitleBlocks"" name=""A2"" type=""2"" view=""4""/>" &
            "<Element id=""6"" class=""ViewPlan"" category=""OST_Views"" name=""Shell L1"" viewType=""FloorPlan""><Parameter bip=""VIEW_DEPENDENCY"">Primary</Parameter></Element>" &
            "<Element id=""7"" class=""ViewPlan"" category=""OST_Views"" name=""Shell L1 - Zone B"" viewType=""FloorPlan"" primary=""6""><Parameter bip=""VIEW_DEPENDENCY"">Dependent on Shell L1</Parameter>" &
            "<Parameter bip=""VIEWER_VOLUME_OF_INTEREST_CROP"" storage=""ElementId"">1</Parameter></Element></Model>")
        Return OpenModel(Model.Replace("</Model>", "<Element id=""36"" class=""BasePoint"" category=""OST_ProjectBasePoint"" name=""Project Base Point""><Parameter bip=""BASEPOINT_ANGLETON_PARAM"" storage=""Double"">0</Parameter>" &
            "<Parameter bip=""BASEPOINT_EASTWEST_PARAM"" storage=""Double"">0</Parameter><Parameter bip=""BASEPOINT_NORTHSOUTH_PARAM"" storage=""Double"">0</Parameter>" &
            "<Parameter bip=""BASEPOINT_ELEVATION_PARAM"" storage=""Double"">0</Parameter></Element>" &
            "<Element id=""40"" class=""RevitLinkType"" category=""OST_RvtLinks"" name=""Shell"" path=""" & shell & """><Parameter bip=""WALL_ATTR_ROOM_BOUNDING"" storage=""Integer"">0</Parameter></Element>" &
            "<Element id=""41"" class=""RevitLinkInstance"" category=""OST_RvtLinks"" name=""Shell"" type=""40""><Location point=""5 0 0""/></Element>" &
            "<Element id=""51"" class=""Space"" category=""OST_MEPSpaces"" name=""Space"" level=""1""><Location point=""7 3 0""/>" &
            "<Parameter bip=""ROOM_NUMBER"" name=""Number"">1</Parameter><Parameter bip=""ROOM_NAME"" name=""Name"">Space</Parameter></Element></Model>"))
    End Function

    ''' <summary>Picks the linked model (its scope boxes are then listed, all ticked).</summary>
    Private Shared Sub PickLink(f As Form)
        C(Of ComboBox)(f, "LinkedModelComboBox").SelectedItem = "Shell.xml"
    End Sub

    ' Project setup: the link's ticked scope boxes are copied in, placed as the link places them; a scope
    ' box given a new name in the list is renamed.
    <Fact>
    Public Sub ScopeBoxesAreCopiedFromTheLinkAndRenamed()
        Dim host = OpenWithLink()
        Dim listed As New List(Of String)
        Dim dialogs = Open(host, Sub(f)
                                     PickLink(f)
                                     listed.AddRange(C(Of CheckedListBox)(f, "ScopeBoxesInLinkCheckedListBox").CheckedItems.Cast(Of String)())
                                     C(Of Button)(f, "CopyScopeBoxesButton").PerformClick()
                                     Dim names = C(Of DataGridView)(f, "ScopeBoxDataGrid")
                                     names.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells(0).Value) = "Zone A").Cells(1).Value = "Zone North"
                                     C(Of Button)(f, "RenameScopeBoxesButton").PerformClick()
                                 End Sub)

        Dim boxes = New FilteredElementCollector(host.ActiveDocument).OfCategory(BuiltInCategory.OST_VolumeOfInterest).Select(Function(e) e.Name & " " & e.BoundingBox(Nothing).Min.X).ToList()
        Assert.Equal({"Zone B"}, listed)
        Assert.Equal({"Zone North 0", "Zone B 5"}, boxes)
        Assert.Equal({"Project Setup"}, dialogs)
    End Sub

    ' Project setup: picking the link shows whether it bounds rooms; choosing True makes it room bounding.
    <Fact>
    Public Sub PickingTheLinkShowsAndSetsItsRoomBounding()
        Dim host = OpenWithLink()
        Dim shown As String = Nothing
        Open(host, Sub(f)
                       PickLink(f)
                       Dim bounding = C(Of ComboBox)(f, "IsRoomBoundingComboBox")
                       shown = bounding.Text
                       bounding.SelectedItem = "True"
                   End Sub)

        Assert.Equal("False", shown)
        Assert.Equal(1, host.ActiveDocument.GetElement(New ElementId(40)).Parameter(BuiltInParameter.WALL_ATTR_ROOM_BOUNDING).AsInteger())
    End Sub

    ' Project setup: a space takes the name and number of the linked room it stands in.
    <Fact>
    Public Sub SpaceNamesAreUpdatedFromTheLinkedRooms()
        Dim host = OpenWithLink()
        Dim space = host.ActiveDocument.GetElement(New ElementId(51))
        Dim dialogs = Open(host, Sub(f)
                                     PickLink(f)
                                     C(Of Button)(f, "UpdateSpaceNamesButton").PerformClick()
                                 End Sub)

        Assert.Equal("L1 Lab", space.Parameter(BuiltInParameter.ROOM_NUMBER).AsString() & " " & space.Parameter(BuiltInParameter.ROOM_NAME).AsString())
        Assert.Equal({"Project Setup", "Refresh Space Names: Finished updating space names and numbers from linked room names and numbers."}, dialogs)
    End Sub

    ' Project setup: with the link turned a quarter about its origin, a space takes the name and number of the linked
    ' room it stands in.
    <Fact>
    Public Sub SpaceNamesAreUpdatedFromTheRoomsOfATurnedLink()
        Dim host = OpenWithLink()
        Dim doc = host.ActiveDocument
        Using t As New Transaction(doc, "Turn")
            t.Start()
            ElementTransformUtils.RotateElement(doc, New ElementId(41), Line.CreateBound(New XYZ(5, 0, 0), New XYZ(5, 0, 1)), Math.PI / 2)
            ElementTransformUtils.MoveElement(doc, New ElementId(51), New XYZ(-5, -1, 0))
            t.Commit()
        End Using
        Open(host, Sub(f)
                       PickLink(f)
                       C(Of Button)(f, "UpdateSpaceNamesButton").PerformClick()
                   End Sub)

        Dim space = doc.GetElement(New ElementId(51))
        Assert.Equal("L1 Lab", space.Parameter(BuiltInParameter.ROOM_NUMBER).AsString() & " " & space.Parameter(BuiltInParameter.ROOM_NAME).AsString())
    End Sub

    ' Project setup: batch copy brings the types of the title blocks the link uses (the whole family), and
    ' turns the project base point to the link's true north.
    <Fact>
    Public Sub TitleBlocksAndTrueNorthAreCopiedFromTheLink()
        Dim host = OpenWithLink()
        Dim dialogs = Open(host, Sub(f)
                                     PickLink(f)
                                     Dim items = C(Of CheckedListBox)(f, "LinkedItemsCheckedListBox")
                                     For i = 0 To items.Items.Count - 1
                                         items.SetItemChecked(i, CStr(items.Items(i)) <> "Match Lines")
                                     Next
                                     C(Of Button)(f, "BatchCopyFromLinkedButton").PerformClick()
                                 End Sub)

        Assert.Equal(-0.5, host.ActiveDocument.GetElement(New ElementId(36)).Parameter(BuiltInParameter.BASEPOINT_ANGLETON_PARAM).AsDouble())
        Assert.Equal({"Title Block: A1", "Shell Border: A2", "Shell Border: A3"}, New FilteredElementCollector(host.ActiveDocument).OfCategory(BuiltInCategory.OST_TitleBlocks).WhereElementIsElementType().Cast(Of FamilySymbol)().Select(Function(s) s.FamilyName & ": " & s.Name))
    End Sub

    ' Create sheets from the link: the link's selected sheets are put in the list and made here.
    <Fact>
    Public Sub LinkedSheetsAreListedAndCreated()
        Dim host = OpenWithLink()
        Dim dialogs = Open(host, Sub(f)
                                     PickLink(f)
                                     Tab(f, 1)
                                     C(Of CheckBox)(f, "ShowLinkedSheetsCheckBox").Checked = True
                                     C(Of DataGridView)(f, "LinkedModelSheetsDataGridView").Rows(0).Cells(0).Selected = True
                                     C(Of Button)(f, "AppendLinkedSheetsButton").PerformClick()
                                     C(Of Button)(f, "CreateViewsSheetsButton").PerformClick()
                                 End Sub)

        Assert.Equal({"E001 Existing 0", "S1 Site 1"}, Sheets(host.ActiveDocument))
    End Sub

    ' Create sheets from the template's lists: per-project sheets once, per-level sheets for each level with
    ' the level mapper's number for # ("second floor" maps to 2).
    <Fact>
    Public Sub SheetListIsBuiltFromTheTemplateListsAndTheLevelMapper()
        Dim host = OpenModel(Model.Replace("name=""Level 2""", "name=""second floor"""))
        Dim built As New List(Of String)
        Dim dialogs = Open(host, Sub(f)
                                     Tab(f, 1)
                                     C(Of RadioButton)(f, "BuildSheetListRadioButton").Checked = True
                                     For Each g In {Tuple.Create("SheetsPerProjectDataGrid", "G001", "Cover"), Tuple.Create("SheetsPerLevelDataGrid", "E#01", "Power")}
                                         Dim grid = C(Of DataGridView)(f, g.Item1)
                                         Dim row = grid.Rows(grid.Rows.Add())
                                         row.Cells(0).Value = g.Item2
                                         row.Cells(1).Value = g.Item3
                                     Next
                                     built.AddRange(C(Of DataGridView)(f, "SheetsToCreateDataGrid").Rows.Cast(Of DataGridViewRow)().Where(Function(r) Not r.IsNewRow).Select(Function(r) CStr(r.Cells(0).Value) & " " & CStr(r.Cells(1).Value)))
                                 End Sub)

        Assert.Equal({"E101 LEVEL 1 - Power", "E201 SECOND FLOOR - Power", "G001 Cover"}, built)
    End Sub

    ' A per-level sheet row with no number yet is listed once per level with an empty number, as a by-project
    ' row is; the rest of the list is still built and the grids are sized to their rows again.
    <Fact>
    Public Sub PerLevelSheetWithNoNumberIsListedForEachLevel()
        Dim host = OpenModel(Model)
        Dim built As New List(Of String)
        Dim sizing As DataGridViewAutoSizeColumnsMode
        Dim dialogs = Open(host, Sub(f)
                                     Tab(f, 1)
                                     C(Of RadioButton)(f, "BuildSheetListRadioButton").Checked = True
                                     For Each g In {Tuple.Create("SheetsPerProjectDataGrid", "G001", "Cover"), Tuple.Create("SheetsPerLevelDataGrid", CStr(Nothing), "Power")}
                                         Dim grid = C(Of DataGridView)(f, g.Item1)
                                         Dim row = grid.Rows(grid.Rows.Add())
                                         row.Cells(0).Value = g.Item2
                                         row.Cells(1).Value = g.Item3
                                     Next
                                     built.AddRange(C(Of DataGridView)(f, "SheetsToCreateDataGrid").Rows.Cast(Of DataGridViewRow)().Where(Function(r) Not r.IsNewRow).Select(Function(r) CStr(r.Cells(0).Value) & " " & CStr(r.Cells(1).Value)))
                                     sizing = C(Of DataGridView)(f, "SheetsToCreateDataGrid").AutoSizeColumnsMode
                                 End Sub)

        Assert.Equal({" LEVEL 1 - Power", " LEVEL 2 - Power", "G001 Cover"}, built.OrderBy(Function(s) s, StringComparer.Ordinal))
        Assert.Equal(DataGridViewAutoSizeColumnsMode.AllCells, sizing)
    End Sub

    ' Project setup: spaces are made from the model's rooms, with their numbers and names, on their level.
    <Fact>
    Public Sub SpacesAreCreatedFromRooms()
        Dim host = OpenModel(Model.Replace("</Model>", "<Element id=""50"" class=""Room"" category=""OST_Rooms"" name=""Office"" level=""1""><Location point=""5 4 0""/><BoundingBox min=""0 0 0"" max=""10 8 9""/>" &
            "<Parameter bip=""ROOM_NUMBER"" name=""Number"">101</Parameter><Parameter bip=""ROOM_PHASE"" name=""Phase"" storage=""ElementId"">33</Parameter></Element></Model>"))
        Dim dialogs = Open(host, Sub(f)
                                     C(Of RadioButton)(f, "CopyCurrentModelRoomsRadioButton").Checked = True
                                     C(Of Button)(f, "CreateSpacesButton").PerformClick()
                                 End Sub)

        Assert.Equal({"101 Office 1"}, New FilteredElementCollector(host.ActiveDocument).OfCategory(BuiltInCategory.OST_MEPSpaces).Cast(Of Autodesk.Revit.DB.Mechanical.Space)().Select(Function(s) s.Number & " " & s.Name & " " & s.LevelId.ToString()))
    End Sub

    ' Dependent views from the link: the dependents of the picked linked plan are listed, and the selected
    ' plan gets one of each, on the same scope box (copied in from the link).
    <Fact>
    Public Sub DependentsAreMadeLikeTheLinkedPlans()
        Dim host = OpenWithLink()
        Dim doc = host.ActiveDocument
        Dim names As New List(Of String)
        Dim dialogs = Open(host, Sub(f)
                                     PickLink(f)
                                     Tab(f, 3)
                                     C(Of RadioButton)(f, "CreateDependentsFromLinkRadioButton").Checked = True
                                     Dim linked = C(Of DataGridView)(f, "LinkedDependentViewsForReferenceDataGridView")
                                     For Each name In {"Shell L1 - Zone B", "Shell L1"}
                                         linked.CurrentCell = linked.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells(0).Value) = name).Cells(0)
                                     Next
                                     names.AddRange(C(Of DataGridView)(f, "DependentNamesDataGridView").Rows.Cast(Of DataGridViewRow)().Where(Function(r) Not r.IsNewRow).Select(Function(r) CStr(r.Cells(0).Value) & "|" & CStr(r.Cells(1).Value)))
                                     C(Of DataGridView)(f, "SelectParentViewsDataGridView").Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells(0).Value) = "Level 1").Cells(0).Selected = True
                                     C(Of Button)(f, "CreateDependentsFromScopeBoxButton").PerformClick()
                                 End Sub)

        Dim zoneB = New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_VolumeOfInterest).Single(Function(e) e.Name = "Zone B").Id
        Assert.Equal({"Zone B|[Scope Box]:Zone B"}, names)
        Assert.Equal({"Level 1 - Zone B|" & zoneB.ToString()}, Dependents(doc))
    End Sub

End Class
