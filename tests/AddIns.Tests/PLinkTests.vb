Imports Autodesk.Revit.DB
Imports RevitHost

' The Parameter Linker (PLinker, the PLink window, PlinkUpdater), run as the ribbon runs it (the Bridge's
' UpdatePLinker), on a model with two categories whose elements share the parameter "Tag". Links are kept in
' ParameterLinkerMaps_Tower.txt beside the model.
Public Class PLinkTests

    Private Shared Function Instance(id As Integer, type As Integer, category As String, tag As String) As String
        Return "<Element id=""" & id & """ class=""FamilyInstance"" category=""" & category & """ type=""" & type & """ level=""1"" uniqueId=""u" & id & """>" &
            "<Location point=""" & id & " 0 0""/><Parameter name=""Tag"" storage=""String"">" & tag & "</Parameter>" &
            "<Parameter name=""Note"" storage=""String"">n" & id & "</Parameter></Element>"
    End Function

    ''' <summary>An air handler (21, Tag T1) and two generic models (23 Tag T1, 25 Tag T9); each has a Note.</summary>
    Private Shared Function Model(Optional more As String = "", Optional central As String = "") As HostSession
        Return OpenModel(ModelXml(central:=central, more:=more &
            "<Element id=""20"" class=""FamilySymbol"" category=""OST_MechanicalEquipment"" name=""AHU-1"" family=""AHU""/>" & Instance(21, 20, "OST_MechanicalEquipment", "T1") &
            "<Element id=""22"" class=""FamilySymbol"" category=""OST_GenericModel"" name=""Box-1"" family=""Box""/>" & Instance(23, 22, "OST_GenericModel", "T1") &
            Instance(25, 22, "OST_GenericModel", "T9")))
    End Function

    Private Shared Function MapsFile(host As HostSession) As String
        Return Path.Combine(Path.GetDirectoryName(host.ActiveDocument.PathName), "ParameterLinkerMaps_Tower.txt")
    End Function

    ''' <summary>A maps file with the sets Default (Tag to Tag) and Notes (Note to Note) and, when given, links source to destination.</summary>
    Private Shared Sub WriteMaps(host As HostSession, ParamArray links As Integer())
        Dim lines As New List(Of String) From {"ParameterMap" & vbTab & "Default" & vbTab & "Tag" & vbTab & "Tag" & vbTab & vbTab & vbTab & vbTab,
                                               "ParameterMap" & vbTab & "Notes" & vbTab & "Note" & vbTab & "Note" & vbTab & vbTab & vbTab & vbTab}
        For i = 0 To links.Length - 1 Step 2
            lines.Add(String.Join(vbTab, "ElementMap", "u" & links(i), links(i), "Tower.xml", "Default-[Element1]", "u" & links(i + 1), links(i + 1), "Tower.xml", "Default-[Element2]"))
        Next
        File.WriteAllLines(MapsFile(host), lines, Text.Encoding.Unicode)
    End Sub

    Private Shared Function Tag(host As HostSession, id As Integer, Optional name As String = "Tag") As String
        Return host.ActiveDocument.GetElement(New ElementId(id)).LookupParameter(name).AsString()
    End Function

    Private Shared Sub SetTag(host As HostSession, id As Integer, value As String, Optional name As String = "Tag")
        Using t As New Transaction(host.ActiveDocument, "Edit Tag")
            t.Start()
            host.ActiveDocument.GetElement(New ElementId(id)).LookupParameter(name).Set(value)
            t.Commit()
        End Using
    End Sub

    Private Shared Function Ctl(f As Form, name As String) As Control
        Return f.Controls.Find(name, True).Single()
    End Function

    Private Shared Sub Click(f As Form, name As String)
        CType(Ctl(f, name), Button).PerformClick()
    End Sub

    ''' <summary>Turns auto-sync on (a click toggles it; an earlier test may have left it on).</summary>
    Private Shared Sub EnableAutoSync(f As Form)
        Click(f, "ToggleAutoUpdatesButton")
        If Ctl(f, "ToggleAutoUpdatesButton").Text.StartsWith("Enable") Then Click(f, "ToggleAutoUpdatesButton")
    End Sub

    Private Shared Sub SelectRow(f As Form, grid As String, row As Integer)
        Dim g = CType(Ctl(f, grid), DataGridView)
        g.ClearSelection()
        g.CurrentCell = g.Rows(row).Cells(2)
    End Sub

    ''' <summary>The maps file's lines but the sets WriteMaps writes, their first nine fields space-separated.</summary>
    Private Shared Function MapLines(host As HostSession) As String()
        Return File.ReadAllLines(MapsFile(host)).Where(Function(l) Not l.StartsWith("ParameterMap" & vbTab & "Default") AndAlso Not l.StartsWith("ParameterMap" & vbTab & "Notes")).Select(Function(l) String.Join(" ", l.Split(ControlChars.Tab).Take(9)).Trim()).ToArray()
    End Function

    Private Shared Sub SelectNode(f As Form, tree As String, key As String)
        Dim t = CType(Ctl(f, tree), TreeView)
        t.SelectedNode = t.Nodes.Find(key, True).First()
    End Sub

    ''' <summary>The element maps grid's rows as "source id > destination id" (map rows) or "name: value | value" (parameter rows).</summary>
    Private Shared Function GridRows(f As Form) As List(Of String)
        Return CType(Ctl(f, "ElementMapsDataGrid"), DataGridView).Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(If(CStr(r.Cells(0).Value) = "ElementMap",
            r.Cells(3).Value & " > " & r.Cells(6).Value, r.Cells(2).Value & ": " & r.Cells(3).Value & " | " & r.Cells(6).Value))).ToList()
    End Function

    ''' <summary>Selects a cell of the grid as a click does (the grid's CellMouseUp follows).</summary>
    Private Shared Sub ClickCell(grid As DataGridView, row As Integer, column As Integer)
        grid.ClearSelection()
        grid.Rows(row).Cells(column).Selected = True
        GetType(DataGridView).GetMethod("OnCellMouseUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(grid,
            {New DataGridViewCellMouseEventArgs(column, row, 0, 0, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))})
    End Sub

    Private ReadOnly Inputs As New Queue(Of String)

    ''' <summary>
    ''' Runs UpdatePLinker; each time the window shows, the next step drives it through its controls and it is
    ''' then closed. Other dialogs are answered OK (an input box with the next of Inputs); their texts come back.
    ''' </summary>
    Private Function RunLinker(host As HostSession, ParamArray steps As Action(Of Form)()) As List(Of String)
        Dim seen As New List(Of String)
        Dim nextStep = 0
        Dim driving As Form = Nothing
        Dim handled As New HashSet(Of Form)
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal AndAlso x.Visible).ToList()
                    If f.Name = "PLink" Then
                        If f Is driving Then Continue For
                        driving = f
                        Dim s = If(nextStep < steps.Length, steps(nextStep), Nothing)
                        nextStep += 1
                        f.BeginInvoke(Sub()
                                          If s IsNot Nothing Then s(f)
                                          If f.Visible Then f.Close()
                                          driving = Nothing
                                      End Sub)
                    ElseIf handled.Add(f) Then
                        Dim text = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                        seen.Add(f.Text & If(text Is Nothing, "", ": " & CStr(text.GetValue(f))))
                        Dim box = AllControls(f).OfType(Of TextBox)().FirstOrDefault()
                        f.BeginInvoke(Sub()
                                          If box IsNot Nothing AndAlso Inputs.Count > 0 Then box.Text = Inputs.Dequeue()
                                          f.DialogResult = DialogResult.OK
                                      End Sub)
                    End If
                Next
            End Sub
        timer.Start()
        Try
            Run(host, "UpdatePLinker")
        Finally
            timer.Dispose()
        End Try
        Return seen
    End Function

    <Fact>
    Public Sub PickedLinkIsSavedToTheMapsFileAndReadBackNextTime()
        Dim host = Model()
        WriteMaps(host)
        host.PickAnswers.Enqueue(New ElementId(21))
        host.PickAnswers.Enqueue(New ElementId(23))
        RunLinker(host, Sub(f)
                            CType(Ctl(f, "CreateByPickRadioButton"), RadioButton).Checked = True
                            Click(f, "SelectFirstElementButton")
                        End Sub,
                  Sub(f) Click(f, "SelectSecondElementButton"),
                  Sub(f) Click(f, "AddPairAndAssignSetButton"))
        Dim shown As List(Of String) = Nothing

        RunLinker(host, Sub(f) shown = GridRows(f))

        Assert.Contains(File.ReadAllLines(MapsFile(host)), Function(l) l.StartsWith(String.Join(vbTab, "ElementMap", "u21", "21", "Tower.xml", "Default-[Element1]", "u23", "23", "Tower.xml", "Default-[Element2]")))
        Assert.Equal({"21 > 23"}, shown)
    End Sub

    ' Side 1: Mechanical Equipment by Tag, side 2: Generic Models by Tag. T1 matches; T9 has no match and is
    ' listed only with Show Mismatches; once linked, the match is hidden by Hide Existing Links.
    <Fact>
    Public Sub MatchingValuesLinksTheMatchesAndListsMismatchesOnlyWhenAsked()
        Dim host = Model()
        WriteMaps(host)
        Dim rows As New List(Of String)
        Dim grid = Function(f As Form) String.Join(", ", CType(Ctl(f, "ParameterMatchesDataGridView"), DataGridView).Rows.Cast(Of DataGridViewRow)().Select(Function(r) String.Join("/", r.Cells.Cast(Of DataGridViewCell)().Select(Function(c) c.Value))).OrderBy(Function(r) r))
        Dim dialogs = RunLinker(host, Sub(f)
                                          SelectNode(f, "TreeView1", "Mechanical Equipment")
                                          CType(Ctl(f, "Elem1ParameterComboBox"), ComboBox).SelectedItem = "Tag"
                                          SelectNode(f, "TreeView2", "Generic Model")
                                          CType(Ctl(f, "Elem2ParameterCombobox"), ComboBox).SelectedItem = "Tag"
                                          rows.Add(grid(f))
                                          CType(Ctl(f, "CheckBoxShowMissingMatches"), CheckBox).Checked = True
                                          rows.Add(grid(f))
                                          Click(f, "AcceptPairsAndParamSetButton")
                                          rows.Add(grid(f))
                                      End Sub)

        Assert.Equal({"21/T1/T1/23", "/" & "/T9/25, 21/T1/T1/23", "/" & "/T9/25"}, rows)
        Assert.Equal({"Element Links Created: 1 New Element Links Created."}, dialogs)
        Assert.Contains(File.ReadAllLines(MapsFile(host)), Function(l) l.StartsWith("ElementMap" & vbTab & "u21" & vbTab & "21" & vbTab & "Tower.xml" & vbTab & "Default-[Element1]" & vbTab & "u23"))
    End Sub

    ' Matches accepted with the parameter set box left empty link with no set: Update All then pushes the
    ' saved link (21 to 25, set Default) and nothing through the new one.
    <Fact>
    Public Sub UpdateAllAfterAcceptingMatchesWithNoParameterSet()
        Dim host = Model()
        WriteMaps(host, 21, 25)
        Dim dialogs = RunLinker(host, Sub(f)
                                          SelectNode(f, "TreeView1", "Mechanical Equipment")
                                          CType(Ctl(f, "Elem1ParameterComboBox"), ComboBox).SelectedItem = "Tag"
                                          SelectNode(f, "TreeView2", "Generic Model")
                                          CType(Ctl(f, "Elem2ParameterCombobox"), ComboBox).SelectedItem = "Tag"
                                          Ctl(f, "CurrentParamSetComboBox").Text = ""
                                          Click(f, "AcceptPairsAndParamSetButton")
                                          Click(f, "UpdateAllElementMapsButton")
                                      End Sub)

        Assert.Equal({"Element Links Created: 1 New Element Links Created.", "Parameter Linker: Done Updating Values"}, dialogs)
        Assert.Equal({"T1", "T1"}, {Tag(host, 23), Tag(host, 25)})
    End Sub

    <Fact>
    Public Sub UpdateAllWritesEachSourceValueToItsDestination()
        Dim host = Model()
        WriteMaps(host, 21, 23, 21, 25)
        SetTag(host, 21, "T5")

        Dim dialogs = RunLinker(host, Sub(f) Click(f, "UpdateAllElementMapsButton"))

        Assert.Equal({"Parameter Linker: Done Updating Values"}, dialogs)
        Assert.Equal({"T5", "T5"}, {Tag(host, 23), Tag(host, 25)})
    End Sub

    ' With auto-sync on, a committed change pushes the value: source to destination, and back from a destination.
    <Fact>
    Public Sub AutoSyncWritesTheOtherEndWhenAChangeIsCommitted()
        Dim host = Model()
        WriteMaps(host, 21, 23)
        Dim dialogs = RunLinker(host, AddressOf EnableAutoSync)

        SetTag(host, 21, "T5")
        Dim pushed = Tag(host, 23)
        SetTag(host, 23, "T6")

        Assert.StartsWith("Auto-Update Enabled", dialogs.Last())
        Assert.Equal({"T5", "T6", "T9"}, {pushed, Tag(host, 21), Tag(host, 25)})
    End Sub

    ' Where the model's folder can't be reached and no folder is stored (the form's own prompt was cancelled: it
    ' uses its Documents fallback), the updater asks during the edit; the folder picked is stored with the model and
    ' its maps file (here 21 to 25, not the form's 21 to 23) is synced in that edit and the next.
    <Fact>
    Public Sub AutoSyncAsksOnceForAFolderWhenTheModelsFolderCantBeReached()
        Dim host = Model(central:="\\server\projects\Tower.rvt")
        Dim profile = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) ' the tests' HOME
        Dim picked = Path.Combine(profile, Guid.NewGuid().ToString("N"))
        Dim fallback = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "BradeRia Files", "Parameter Linker Files")
        Directory.CreateDirectory(picked)
        Directory.CreateDirectory(fallback)
        WriteMaps(host, 21, 23)
        File.Copy(MapsFile(host), Path.Combine(fallback, "ParameterLinkerMaps_Tower.txt"), True)
        WriteMaps(host, 21, 25)
        File.Move(MapsFile(host), Path.Combine(picked, "ParameterLinkerMaps_Tower.txt"))
        ' The form asks while it loads (the prompt is cancelled); auto-sync is turned on once it has shown.
        Answering(Sub() Run(host, "UpdatePLinker"), Sub(f) If f.Name = "PLink" Then AddHandler f.Shown, Sub() EnableAutoSync(f))

        Dim asked = Answering(Sub() SetTag(host, 21, "T5"), Sub(f) ChooseFile(f, picked & "/[CURRENT FOLDER]"))
        Dim pushed = {Tag(host, 23), Tag(host, 25)}
        Dim again = Answering(Sub() SetTag(host, 21, "T6"))
        host.ActiveDocument.Save()

        Assert.Equal({"Central Folder Not Accessible", "Set common folder path for storing project settings.  Choose one folder for all project users."}, asked.Select(Function(d) d.Split(":"c)(0)))
        Assert.Empty(again)
        Assert.Equal({"T1", "T5", "T6"}, pushed.Concat({Tag(host, 25)}))
        Assert.Contains("%UserProfile%" & picked.Substring(profile.Length), File.ReadAllText(host.ActiveDocument.PathName))
    End Sub

    ' Mac2 takes a clock set back as tampering: the gate gives 3 and the Bridge opens the linker update-only.
    <Fact>
    Public Sub LicenceGateAt3OpensTheLinkerUpdateOnly()
        Dim host = Model()
        WriteMaps(host, 21, 23)
        SetTag(host, 21, "T5")
        Dim lastRun = GetSetting("CSLP25", "reg_key", "IDD", "")
        Dim nextWeek = Today.AddDays(7)
        SaveSetting("CSLP25", "reg_key", "IDD", Hex(nextWeek.Month) & nextWeek.Day.ToString("X2") & Hex(nextWeek.Year))
        Dim state As String = ""
        Try
            RunLinker(host, Sub(f)
                                state = Ctl(f, "TabControl1").Enabled & " " & Ctl(f, "UnregisteredLabel").Visible
                                Click(f, "UpdateAllElementMapsButton")
                            End Sub)
        Finally
            SaveSetting("CSLP25", "reg_key", "IDD", lastRun)
        End Try

        Assert.Equal("False True", state)
        Assert.Equal("T5", Tag(host, 23))
    End Sub

    ' T9 (25) has no air handler: Create/Place Matching Element on a category asks for a family and shows the
    ' window again with both sides of the match grid; on a family it places an AHU (at the point picked) and, on
    ' the next Idling, writes T9 to it, then the window opens again.
    <Fact>
    Public Sub CreateMatchingElementPlacesItAndWritesTheValueOnIdling()
        Dim host = Model()
        WriteMaps(host)
        host.PickAnswers.Enqueue(New XYZ(7, 7, 0))
        Dim reopened = False
        Dim rows As New List(Of String)
        Dim messages = RunLinker(host, Sub(f)
                                           SelectNode(f, "TreeView1", "Mechanical Equipment")
                                           CType(Ctl(f, "Elem1ParameterComboBox"), ComboBox).SelectedItem = "Tag"
                                           SelectNode(f, "TreeView2", "Generic Model")
                                           CType(Ctl(f, "Elem2ParameterCombobox"), ComboBox).SelectedItem = "Tag"
                                           CType(Ctl(f, "CheckBoxShowMissingMatches"), CheckBox).Checked = True
                                           Dim grid = CType(Ctl(f, "ParameterMatchesDataGridView"), DataGridView)
                                           ClickCell(grid, grid.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells(0).Value) = "").Index, 2)
                                           Click(f, "ButtonCreateMatchElement")
                                       End Sub,
                                       Sub(f)
                                           SelectNode(f, "TreeView1", "[Mechanical Equipment] AHU")
                                           Dim grid = CType(Ctl(f, "ParameterMatchesDataGridView"), DataGridView)
                                           rows.AddRange(grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) String.Join("/", r.Cells.Cast(Of DataGridViewCell)().Take(4).Select(Function(c) CStr(c.Value)))))
                                           If rows.Contains("//T9/25") Then ClickCell(grid, rows.IndexOf("//T9/25"), 2)
                                           Click(f, "ButtonCreateMatchElement")
                                       End Sub)
        Assert.Equal({"21/T1/T1/23", "//T9/25"}, rows)
        Assert.Equal({"Select a family in the Source TreeView above in order to create a new element.: Select a Family"}, messages)
        Dim placed = New FilteredElementCollector(host.ActiveDocument).OfClass(GetType(FamilyInstance)).ToElements().Single(Function(e) e.Location IsNot Nothing AndAlso DirectCast(e.Location, LocationPoint).Point.IsAlmostEqualTo(New XYZ(7, 7, 0)))

        Answering(Sub() host.RaiseIdling(), Sub(f) reopened = (f.Name = "PLink"))

        Assert.Equal("AHU-1", host.ActiveDocument.GetElement(placed.GetTypeId()).Name)
        Assert.Equal("T9", placed.LookupParameter("Tag").AsString())
        Assert.True(reopened)
    End Sub

    ' A Detail Items placement cancelled before anything is placed leaves nothing waiting: a later box placed by
    ' hand does not get the value of the transfer file an earlier placement left.
    <Fact>
    Public Sub CancelledDetailItemPlacementLeavesLaterPlacementsAlone()
        Dim host = Model("<Element id=""30"" class=""FamilySymbol"" category=""OST_DetailComponents"" name=""Det-1"" family=""Det""/>" & Instance(31, 30, "OST_DetailComponents", "T1"))
        WriteMaps(host)
        File.WriteAllLines(MapsFile(host).Replace("ParameterLinkerMaps", "ParameterLinkerDataTransfer"), {"[ParameterNameToSet]=Tag", "[ParameterValueToSet]=T9",
            "[NumberOfCurrentElements]=0", "[CategoryOfNewElement]=Generic Model", "[FamilyOfNewElement]=Box"}, Text.Encoding.Unicode)
        host.PickAnswers.Enqueue(Nothing)
        RunLinker(host, Sub(f)
                            SelectNode(f, "TreeView1", "[Detail Items] Det")
                            CType(Ctl(f, "Elem1ParameterComboBox"), ComboBox).SelectedItem = "Tag"
                            SelectNode(f, "TreeView2", "Generic Model")
                            CType(Ctl(f, "Elem2ParameterCombobox"), ComboBox).SelectedItem = "Tag"
                            CType(Ctl(f, "CheckBoxShowMissingMatches"), CheckBox).Checked = True
                            Dim grid = CType(Ctl(f, "ParameterMatchesDataGridView"), DataGridView)
                            ClickCell(grid, grid.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells(0).Value) = "").Index, 2)
                            Click(f, "ButtonCreateMatchElement")
                        End Sub)
        Assert.Equal(1, New FilteredElementCollector(host.ActiveDocument).OfCategory(BuiltInCategory.OST_DetailComponents).WhereElementIsNotElementType().ToElements().Count)

        Using t As New Transaction(host.ActiveDocument, "Place Box")
            t.Start()
            host.ActiveDocument.Create.NewFamilyInstance(New XYZ(9, 9, 0), DirectCast(host.ActiveDocument.GetElement(New ElementId(22)), FamilySymbol), Autodesk.Revit.DB.Structure.StructuralType.NonStructural)
            t.Commit()
        End Using
        Answering(Sub() host.RaiseIdling())

        Assert.Equal("T1", Tag(host, 23))
    End Sub

    ' Expand Discrepancies shows the parameter rows of links whose values differ; Swap turns a link round;
    ' Remove Selected Links drops it; the maps file follows each change.
    <Fact>
    Public Sub LinkListShowsDiscrepanciesSwapsAndRemovesSelectedLinks()
        Dim host = Model()
        WriteMaps(host, 21, 23, 21, 25)
        Dim shown As New List(Of String)
        RunLinker(host, Sub(f)
                            Click(f, "ExpandDiscrepanciesButton")
                            shown.AddRange(GridRows(f))
                            SelectRow(f, "ElementMapsDataGrid", 1)
                            Click(f, "SwapSourceAndDestinationButton")
                            SelectRow(f, "ElementMapsDataGrid", 0)
                            Click(f, "RemoveSelectedLinksButton")
                            shown.AddRange(GridRows(f))
                        End Sub)

        Assert.Equal({"21 > 23", "21 > 25", "Tag: T1 | T9", "25 > 21", "Tag: T9 | T1"}, shown)
        Assert.Equal({"ElementMap u25 25 Tower.xml Default-[Element2] u21 21 Tower.xml Default-[Element1]"}, MapLines(host))
    End Sub

    ' A pair of parameters of the selected link's ends joins a new set; the set goes to the link's source;
    ' Delete Set drops its pairs.
    <Fact>
    Public Sub ParameterSetsTakePairsOfTheLinkedElementsAndGoToSelectedLinks()
        Dim host = Model()
        WriteMaps(host, 21, 23)
        Dim lines As New List(Of String)
        RunLinker(host, Sub(f)
                            Ctl(f, "CurrentParamSetComboBox").Text = "Marks"
                            SelectRow(f, "ElementMapsDataGrid", 0)
                            CType(Ctl(f, "TabControl1"), TabControl).SelectedTab = CType(Ctl(f, "TabPage2"), TabPage)
                            CType(Ctl(f, "Element1ListBox"), ListBox).SelectedItem = "Note"
                            CType(Ctl(f, "Element2ListBox"), ListBox).SelectedItem = "Tag"
                            Click(f, "AddParamsToSetButton")
                            Click(f, "AddElement1ParametersToSourceButton")
                            lines.AddRange(MapLines(host))
                            Click(f, "DeleteParamSetButton")
                        End Sub)

        Assert.Equal({"ElementMap u21 21 Tower.xml Marks-[Element1] u23 23 Tower.xml Default-[Element2]", "ParameterMap Marks Note Tag"}, lines)
        Assert.Equal({"ElementMap u21 21 Tower.xml Marks-[Element1] u23 23 Tower.xml Default-[Element2]"}, MapLines(host))
    End Sub

    ' A rule (Mechanical Equipment and Generic Model of equal Tag, set Notes) is saved; with auto-sync on, a
    ' Note change of the air handler reaches the generic model of its Tag. The rule is then shown and deleted.
    <Fact>
    Public Sub SavedMatchRuleLinksByValueForAutoSyncAndCanBeDeleted()
        Dim host = Model()
        WriteMaps(host)
        Inputs.Enqueue("By Tag")
        RunLinker(host, Sub(f)
                            SelectNode(f, "TreeView1", "Mechanical Equipment")
                            CType(Ctl(f, "Elem1ParameterComboBox"), ComboBox).SelectedItem = "Tag"
                            SelectNode(f, "TreeView2", "Generic Model")
                            CType(Ctl(f, "Elem2ParameterCombobox"), ComboBox).SelectedItem = "Tag"
                            Ctl(f, "CurrentParamSetComboBox2").Text = "Notes"
                            Click(f, "ApplyRuleButton")
                            EnableAutoSync(f)
                        End Sub)
        Dim saved = MapLines(host)
        SetTag(host, 21, "hello", "Note")
        Dim category As String = ""
        RunLinker(host, Sub(f)
                            CType(Ctl(f, "TabControl1"), TabControl).SelectedTab = CType(Ctl(f, "TabPage3"), TabPage)
                            CType(Ctl(f, "RuleNameListBox"), ListBox).SelectedItem = "By Tag"
                            category = Ctl(f, "MatchCategorySourceTextBox").Text
                            Click(f, "DeleteButton")
                        End Sub)

        Assert.Equal({"MatchElementsRule Tower.xml Mechanical Equipment   Tag = Tower.xml Generic Model"}, saved)
        Assert.Equal({"hello", "n25"}, {Tag(host, 23, "Note"), Tag(host, 25, "Note")})
        Assert.Equal("Mechanical Equipment", category)
        Assert.Empty(MapLines(host))
    End Sub

    ' A rule saved with no parameter set still links by Tag (21 to 23, nothing to push); with auto-sync on, a Note
    ' change of the air handler reaches the generic model of its saved Notes link (25), with no error.
    <Fact>
    Public Sub AutoSyncPushesSavedLinksBesideARuleWithNoParameterSet()
        Dim host = Model()
        WriteMaps(host)
        File.AppendAllLines(MapsFile(host), {String.Join(vbTab, "ElementMap", "u21", "21", "Tower.xml", "Notes-[Element1]", "u25", "25", "Tower.xml", "Notes-[Element2]")}, Text.Encoding.Unicode)
        Inputs.Enqueue("By Tag")
        RunLinker(host, Sub(f)
                            SelectNode(f, "TreeView1", "Mechanical Equipment")
                            CType(Ctl(f, "Elem1ParameterComboBox"), ComboBox).SelectedItem = "Tag"
                            SelectNode(f, "TreeView2", "Generic Model")
                            CType(Ctl(f, "Elem2ParameterCombobox"), ComboBox).SelectedItem = "Tag"
                            Ctl(f, "CurrentParamSetComboBox2").Text = ""
                            Click(f, "ApplyRuleButton")
                            EnableAutoSync(f)
                        End Sub)

        Dim shown = Answering(Sub() SetTag(host, 21, "hello", "Note"))

        Assert.Empty(shown)
        Assert.Equal({"n23", "hello"}, {Tag(host, 23, "Note"), Tag(host, 25, "Note")})
    End Sub

    ' After a rule is saved, another user adds a link to the maps file; the next save merges that link and
    ' keeps the rule once.
    <Fact>
    Public Sub SavingAfterAnotherUsersChangeKeepsASavedRuleOnce()
        Dim host = Model()
        WriteMaps(host)
        Inputs.Enqueue("By Tag")
        RunLinker(host, Sub(f)
                            SelectNode(f, "TreeView1", "Mechanical Equipment")
                            CType(Ctl(f, "Elem1ParameterComboBox"), ComboBox).SelectedItem = "Tag"
                            SelectNode(f, "TreeView2", "Generic Model")
                            CType(Ctl(f, "Elem2ParameterCombobox"), ComboBox).SelectedItem = "Tag"
                            Click(f, "ApplyRuleButton")
                            File.AppendAllLines(MapsFile(host), {String.Join(vbTab, "ElementMap", "u21", "21", "Tower.xml", "Default-[Element1]", "u25", "25", "Tower.xml", "Default-[Element2]")}, Text.Encoding.Unicode)
                            File.SetLastWriteTime(MapsFile(host), Now.AddMinutes(1))
                            Click(f, "RemoveSelectedLinksButton")
                        End Sub)

        Assert.Equal({"ElementMap u21 21 Tower.xml Default-[Element1] u25 25 Tower.xml Default-[Element2]", "MatchElementsRule Tower.xml Mechanical Equipment   Tag = Tower.xml Generic Model"}, MapLines(host))
    End Sub

    ' The settings folder stored in Project Information holds the maps file; Reset Path goes back to the model's folder.
    ' Where neither is there, the folder the user picks is used at once and stored, under the profile as %UserProfile%.
    <Fact>
    Public Sub StoredSettingsFolderHoldsTheMapsUntilThePathIsReset()
        Dim folder = NewFolder()
        Dim host = Model("<Element id=""5"" class=""ProjectInfo"" category=""OST_ProjectInformation"" name=""Project Information"">" &
                         "<Entity schema=""DF0080CB-DA99-40DC-9415-E53F280AA1FD""><Field name=""RFSharedFilesPath"">" & folder & "</Field></Entity></Element>")
        Dim paths As New List(Of String)
        RunLinker(host, Sub(f)
                            paths.Add(Ctl(f, "ProjectPathLabel").Text)
                            GetType(LinkLabel).GetMethod("OnLinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Ctl(f, "ResetPathLinkLabel"), {New LinkLabelLinkClickedEventArgs(Nothing)})
                            paths.Add(Ctl(f, "ProjectPathLabel").Text)
                        End Sub)
        Dim profile = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) ' the tests' HOME
        Dim picked = Path.Combine(profile, Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(picked)
        Dim unreachable = OpenModel(ModelXml(central:="\\server\projects\Tower.rvt"))
        Dim linker As Form = Nothing
        Answering(Sub() Run(unreachable, "UpdatePLinker"), Sub(f) If f.Name = "PLink" Then linker = f Else ChooseFile(f, picked & "/[CURRENT FOLDER]"))
        paths.Add(Ctl(linker, "ProjectPathLabel").Text) ' it asks while it loads: its label is read once it has closed
        Dim schema = ExtensibleStorage.Schema.Lookup(New Guid("DF0080CB-DA99-40DC-9415-E53F280AA1FD"))

        Assert.Equal({folder & "\ParameterLinkerMaps_Tower.txt", MapsFile(host), picked & "\ParameterLinkerMaps_Tower.txt"}, paths.Select(Function(p) p.Replace("Project Linked Parameter Settings Saved To: ", "")))
        Assert.Equal("%UserProfile%" & picked.Substring(profile.Length), unreachable.ActiveDocument.ProjectInformation.GetEntity(schema).Get(Of String)(schema.GetField("RFSharedFilesPath")))
    End Sub

End Class
