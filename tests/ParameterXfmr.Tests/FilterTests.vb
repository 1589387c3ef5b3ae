Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports RevitHost

''' <summary>
''' The Model Manager / Parameter Transformer form opened as the ribbon opens it (the Bridge's
''' Updateparametermodifier) on a model of three categories: two Troffer lights (Mark L1, L2; Load 100, 250; a
''' Pendant type beside), two receptacles (R1, R2) and a fan (F1), each with a Comments parameter; the form
''' driven through its controls.
''' </summary>
Public MustInherit Class FormTests

    ''' <summary>
    ''' The tests rely on these ids: level 1, the active floor plan view 3, light types 10 (Troffer)
    ''' and 13 (Pendant, no instances), lights 11 and 12, receptacle type 20 with instances 21 and
    ''' 22, and fan type 30 with instance 31. Tests that add elements use ids such as 40 to stay
    ''' clear of them. Only the lights carry Load.
    ''' </summary>
    Protected Shared ReadOnly Model As String =
        "<Model title=""Plant"" activeView=""3"">" &
        "<Element id=""1"" class=""Level"" category=""OST_Levels"" name=""Level 1"" elevation=""0""/>" &
        "<Element id=""3"" class=""ViewPlan"" category=""OST_Views"" name=""Level 1"" level=""1"" viewType=""FloorPlan""/>" &
        "<Element id=""10"" class=""FamilySymbol"" category=""OST_LightingFixtures"" name=""Troffer"" family=""Light""/>" &
        "<Element id=""13"" class=""FamilySymbol"" category=""OST_LightingFixtures"" name=""Pendant"" family=""Light""/>" &
        Instance(11, "OST_LightingFixtures", 10, "L1", "1 1 9", "<Parameter name=""Load"" storage=""Double"">100</Parameter>") &
        Instance(12, "OST_LightingFixtures", 10, "L2", "9 1 9", "<Parameter name=""Load"" storage=""Double"">250</Parameter>") &
        "<Element id=""20"" class=""FamilySymbol"" category=""OST_ElectricalFixtures"" name=""Duplex"" family=""Receptacle""/>" &
        Instance(21, "OST_ElectricalFixtures", 20, "R1", "1 0 1") &
        Instance(22, "OST_ElectricalFixtures", 20, "R2", "9 0 1") &
        "<Element id=""30"" class=""FamilySymbol"" category=""OST_MechanicalEquipment"" name=""Inline"" family=""Fan""/>" &
        Instance(31, "OST_MechanicalEquipment", 30, "F1", "5 5 10") &
        "</Model>"

    ''' <summary>
    ''' Builds one family instance's XML on level 1, with Mark and an empty Comments as built-in
    ''' parameters. For example, Instance(21, "OST_ElectricalFixtures", 20, "R1", "1 0 1") gives
    ''' element 21 of type 20 at point 1, 0, 1. The optional more argument is appended inside the
    ''' element as extra parameters.
    ''' </summary>
    Private Shared Function Instance(id As Integer, category As String, type As Integer, mark As String, point As String, Optional more As String = "") As String
        Return String.Format("<Element id=""{0}"" class=""FamilyInstance"" category=""{1}"" name=""x"" type=""{2}"" level=""1""><Location point=""{3}""/>" &
            "<Parameter bip=""ALL_MODEL_MARK"" name=""Mark"">{4}</Parameter><Parameter bip=""ALL_MODEL_INSTANCE_COMMENTS"" name=""Comments""></Parameter>{5}</Element>",
            id, category, type, point, mark, more)
    End Function

    ''' <summary>
    ''' Each call starts a new host and writes the model into a new folder, so no two sessions share
    ''' a document. Tests pass edited XML built with Model.Replace.
    ''' </summary>
    Protected Shared Function OpenPlant(Optional xml As String = Nothing) As HostSession
        Dim host = NewHost()
        Dim plant = Path.Combine(NewFolder(), "Plant.xml")
        ' Passing Nothing uses the base model.
        File.WriteAllText(plant, If(xml, Model))
        host.OpenDocument(plant)
        Return host
    End Function

    ''' <summary>
    ''' Runs the ribbon's command (the form's, unless another is named) on the model; drive works the form (and gets
    ''' every other window it opens, which is cancelled unless drive answers it). Gives back the windows' titles (a
    ''' message box's text after a colon).
    ''' </summary>
    Protected Shared Function RunForm(host As HostSession, drive As Action(Of Form), Optional command As String = "Updateparametermodifier") As List(Of String)
        Try
            ' The command class is named under the fixed namespace prefix and run from the bridge
            ' dll. Answering hands every window that opens to drive and collects the titles.
            Return Answering(Sub() host.RunCommand(BridgeDll, "Revit.GARRILOR." & command), drive)
        Finally
            ' CloseCountdowns runs whether the command returns or throws, including when an
            ' assertion inside drive fails.
            CloseCountdowns()
        End Try
    End Function

    ''' <summary>
    ''' PerformClick runs the button's Click handler as a user click would. In Windows Forms it does
    ''' nothing when the button cannot be selected, for example when it is disabled.
    ''' </summary>
    Protected Shared Sub Click(f As Form, name As String)
        C(Of Button)(f, name).PerformClick()
    End Sub

    Protected Shared Sub Check(f As Form, name As String)
        ' Checked is set through reflection, so the same helper serves radio buttons and check
        ' boxes. It only ever sets True and never unticks.
        C(Of Control)(f, name).GetType().GetProperty("Checked").SetValue(C(Of Control)(f, name), True)
    End Sub

    Protected Shared Function Selected(host As HostSession) As Integer()
        ' The ids are sorted, so assertions can compare against ordered arrays whatever order the
        ' selection holds them in.
        Return host.UIApplication.ActiveUIDocument.Selection.GetElementIds().Select(Function(i) CInt(i.IntegerValue)).OrderBy(Function(i) i).ToArray()
    End Function

    Protected Shared Function Count(f As Form) As String
        ' Returns the label's text as shown, for example "2 Elements in Filtered Selection".
        Return C(Of Label)(f, "ItemCountLabel").Text
    End Function

    ''' <summary>Manual category mode with these categories added from the project's list.</summary>
    Protected Shared Sub UseCategories(f As Form, ParamArray names As String())
        ' Manual mode is turned on first; only then are the names added from the project's
        ' category list.
        Check(f, "OtherRadioButton")
        AddEach(f, "CategoryListBox", "AddCategoryToListButton", names)
    End Sub

    ''' <summary>Each name selected alone in the list and added with the button.</summary>
    Protected Shared Sub AddEach(f As Form, list As String, button As String, names As String())
        ' The selection is cleared before each name, so each click adds only that one item even if
        ' the list allows several selections.
        Dim box = C(Of ListBox)(f, list)
        For Each name In names
            box.ClearSelected()
            box.SelectedItem = name
            Click(f, button)
        Next
    End Sub

    Protected Shared Function Mark(host As HostSession, id As Integer, Optional name As String = "Mark") As String
        ' LookupParameter's result is used directly, so the element must have a parameter with
        ' this name.
        Return host.ActiveDocument.GetElement(New ElementId(id)).LookupParameter(name).AsString()
    End Function

End Class

Public Class FilterTests
    Inherits FormTests

    ' A built-in preset, then custom categories, then a filter by value; the tree's family unticked is left
    ' out by Isolate.
    <Fact>
    Public Sub WorkingSetBuiltFromCategoriesFilteredByValueAndIsolated()
        ' A new session, so the form starts from the base model with nothing chosen.
        Dim host = OpenPlant()
        Dim counts As New List(Of String)
        Dim filtered As Integer() = Nothing, isolated As Integer() = Nothing
        Dim dialogs = RunForm(host, Sub(f)
                                        If f.Name <> "ParameterXfmrForm" Then Return
                                        ' The built-in preset gives only the two lights, which is
                                        ' the first count.
                                        C(Of ComboBox)(f, "PresetsComboBox").SelectedItem = "Lighting Fixtures"
                                        counts.Add(Count(f))
                                        ' Adding the receptacles makes four elements.
                                        UseCategories(f, "Lighting Fixtures", "Electrical Fixtures")
                                        counts.Add(Count(f))
                                        ' Mark "ends with" "1" matches L1 and R1 but not L2 or R2.
                                        ' That gives a count of two and ids 11 and 21.
                                        C(Of ComboBox)(f, "FilterByParamComboBox").Text = "Mark"
                                        C(Of ComboBox)(f, "FilterByCompareTypeComboBox").Text = "ends with"
                                        C(Of TextBox)(f, "FilterByValueTextBox").Text = "1"
                                        Click(f, "FilterSelectionButton")
                                        counts.Add(Count(f))
                                        filtered = Selected(host)
                                        Dim tree = C(Of TreeView)(f, "TreeViewFamilyAndTypes")
                                        ' The first child of the Electrical Fixtures node is the
                                        ' receptacle family. Unticking it and each of its types
                                        ' takes receptacle 21 out.
                                        Dim family = tree.Nodes.Cast(Of TreeNode).Single(Function(n) n.Text.StartsWith("Electrical Fixtures")).Nodes(0)
                                        family.Checked = False
                                        For Each type As TreeNode In family.Nodes
                                            type.Checked = False
                                        Next
                                        ' Isolating after the untick keeps only light 11.
                                        Click(f, "FilterWholeSelectionButton")
                                        isolated = Selected(host)
                                    End Sub)

        ' No message box appeared, since every message box's entry contains ": ".
        Assert.DoesNotContain(dialogs, Function(d) d.Contains(": "))
        Assert.Equal({"2 Elements in Filtered Selection", "4 Elements in Filtered Selection", "2 Elements in Filtered Selection"}, counts)
        Assert.Equal({11, 21}, filtered)
        Assert.Equal({11}, isolated)
    End Sub

    ' Saved from the form, the preset is a line of RFSettings.ini; chosen in the presets list on a new run it
    ' sets the categories and runs its filter; the presets dialog deletes it.
    <Fact>
    Public Sub PresetSavedChosenAndDeleted()
        Dim host = OpenPlant()
        RunForm(host, Sub(f)
                          ' The presets window opened during this run is given a name and the
                          ' run-filter option, then saved.
                          If f.Name = "ManagePresets" Then
                              C(Of Control)(f, "TemplateNameTextBox").Text = "Big loads"
                              C(Of CheckBox)(f, "RunFilterCheckBox").Checked = True
                              Click(f, "SavePresetButton")
                          ElseIf f.Name = "ParameterXfmrForm" Then
                              UseCategories(f, "Lighting Fixtures", "Mechanical Equipment")
                              ' Load greater than 200 passes only light 12 (250). Light 11 has 100
                              ' and the fan has no Load.
                              C(Of ComboBox)(f, "FilterByParamComboBox").Text = "Load"
                              C(Of ComboBox)(f, "FilterByCompareTypeComboBox").Text = "is greater than"
                              C(Of TextBox)(f, "FilterByValueTextBox").Text = "200"
                              Click(f, "SaveAsPresetButton")
                          End If
                      End Sub)
        ' Single requires exactly one line with this preset's key.
        Dim saved = File.ReadAllLines(Settings).Single(Function(l) l.StartsWith("[ParameterTransformerPreset_Big loads]="))

        Dim categories As String() = Nothing
        Dim filtered As Integer() = Nothing
        Dim listed As Boolean
        ' A new host and model, so the preset can act only through the settings file.
        Dim reopened = OpenPlant()
        RunForm(reopened, Sub(f)
                                 If f.Name = "ManagePresets" Then
                                     Dim presets = C(Of ListBox)(f, "PresetsListBox")
                                     listed = presets.Items.Contains("Big loads")
                                     presets.SelectedItem = "Big loads"
                                     Click(f, "DeletePresetButton")
                                 ElseIf f.Name = "ParameterXfmrForm" Then
                                     ' Choosing the preset fills the category list and, because
                                     ' run-filter was saved, applies the Load filter at once.
                                     C(Of ComboBox)(f, "PresetsComboBox").SelectedItem = "Big loads"
                                     categories = C(Of ListBox)(f, "CategoriesToUseListBox").Items.Cast(Of String).ToArray()
                                     filtered = Selected(reopened)
                                     ' The presets window opened here lists the saved preset and
                                     ' deletes it.
                                     Click(f, "ManagePresetsButton")
                                 End If
                             End Sub)

        ' The fields are separated by tabs: name, categories joined by ";", two True flags,
        ' parameter, comparison, value, and Either.
        Assert.Equal("[ParameterTransformerPreset_Big loads]=Big loads" & vbTab & "Lighting Fixtures;Mechanical Equipment" & vbTab & "True" & vbTab & "True" &
                     vbTab & "Load" & vbTab & "is greater than" & vbTab & "200" & vbTab & "Either", saved)
        Assert.Equal({"Lighting Fixtures", "Mechanical Equipment"}, categories)
        ' Only light 12 passes the saved filter, confirming the filter ran on the second session.
        Assert.Equal({12}, filtered)
        Assert.True(listed)
        ' After the delete, no line in the file starts with the preset's key.
        Assert.DoesNotContain(File.ReadAllLines(Settings), Function(l) l.StartsWith("[ParameterTransformerPreset_Big loads]="))
    End Sub

    ' A linked model's elements join the set when links are included; Exclude Current Model leaves only them.
    <Fact>
    Public Sub LinkedModelJoinsTheSetAndTheCurrentModelCanBeLeftOut()
        Dim annex = Path.Combine(NewFolder(), "Annex.xml")
        ' The annex holds one lighting fixture, 51, of a Pendant type.
        File.WriteAllText(annex, "<Model title=""Annex""><Element id=""1"" class=""Level"" category=""OST_Levels"" name=""Level 1"" elevation=""0""/>" &
                          "<Element id=""50"" class=""FamilySymbol"" category=""OST_LightingFixtures"" name=""Pendant"" family=""Light""/>" &
                          "<Element id=""51"" class=""FamilyInstance"" category=""OST_LightingFixtures"" name=""x"" type=""50"" level=""1""><Location point=""3 3 9""/></Element></Model>")
        Dim counts As New List(Of String)
        ' The link type points at the annex file, and its instance is placed at the origin.
        RunForm(OpenPlant(Model.Replace("</Model>", "<Element id=""40"" class=""RevitLinkType"" category=""OST_RvtLinks"" name=""Annex"" path=""" & annex & """/>" &
                                        "<Element id=""41"" class=""RevitLinkInstance"" category=""OST_RvtLinks"" name=""Annex"" type=""40""><Location point=""0 0 0""/></Element></Model>")),
                Sub(f)
                    If f.Name <> "ParameterXfmrForm" Then Return
                    C(Of ComboBox)(f, "PresetsComboBox").SelectedItem = "Lighting Fixtures"
                    counts.Add(Count(f))
                    C(Of CheckBox)(f, "IncludeLinkedFilesCheckBox").Checked = True
                    counts.Add(Count(f))
                    C(Of CheckBox)(f, "CheckBoxExcludeCurrentModel").Checked = True
                    counts.Add(Count(f))
                End Sub)

        ' The counts are two host lights, three once the linked light joins, then one once the
        ' host model is left out.
        Assert.Equal({"2 Elements in Filtered Selection", "3 Elements in Filtered Selection", "1 Elements in Filtered Selection"}, counts)
    End Sub

    ' A warnings report names elements "id 22"; a Navisworks report by Element ID; the elements become the
    ' working set.
    <Fact>
    Public Sub ElementsReadFromAnHtmlReport()
        Dim report = Path.Combine(NewFolder(), "Report.html")
        ' There are three cells: "id 22" inside the text, an "Element ID" cell followed by 31, and
        ' "id 999", which no element in the model has.
        File.WriteAllText(report, "<html><body><table><tr><td>Receptacle : Duplex : id 22</td></tr>" &
                          "<tr><td>Element ID</td><td>31</td></tr><tr><td>Walls : id 999</td></tr></table></body></html>")
        Dim host = OpenPlant()
        Dim shown As String = ""
        RunForm(host, Sub(f)
                          If f.Name = "ParameterXfmrForm" Then
                              Click(f, "ImportHTMLElementsButton")
                              shown = Count(f)
                          ElseIf f.Text = "Select Report" Then
                              ChooseFile(f, report)
                          End If
                      End Sub)

        ' 999 is dropped because no element has that id, leaving 22 and 31.
        Assert.Equal({22, 31}, Selected(host))
        Assert.Equal("2 Elements in Filtered Selection", shown)
    End Sub

    ' Removing and clearing categories rebuild the set; an empty category list collects nothing. A filter
    ' without a parameter is refused.
    <Fact>
    Public Sub CategoryListRulesAndFilterWithoutParameter()
        Dim counts As New List(Of String)
        Dim dialogs = RunForm(OpenPlant(), Sub(f)
                                               If f.Name <> "ParameterXfmrForm" Then Return
                                               ' Three categories give five instances: two lights,
                                               ' two receptacles and the fan.
                                               UseCategories(f, "Lighting Fixtures", "Electrical Fixtures", "Mechanical Equipment")
                                               counts.Add(Count(f))
                                               C(Of ListBox)(f, "CategoriesToUseListBox").SelectedItem = "Electrical Fixtures"
                                               ' Removing the receptacles leaves three.
                                               Click(f, "RemoveCategoryFromListButton")
                                               counts.Add(Count(f))
                                               ' Clearing the list collects nothing, so the count
                                               ' is zero.
                                               Click(f, "ClearCategoriesButton")
                                               counts.Add(Count(f))
                                               ' The parameter box was never filled, so this click
                                               ' only raises the refusal message.
                                               Click(f, "FilterSelectionButton")
                                           End Sub)

        Assert.Equal({"5 Elements in Filtered Selection", "3 Elements in Filtered Selection", "0 Elements in Filtered Selection"}, counts)
        ' The entry is the title, a colon, then the message text.
        Assert.Contains("Select Parameter: Select a parameter to filter by.", dialogs)
    End Sub

    ' The licence state read in the form (Mac2 with the 2025 state, silently): a clock set back before the
    ' last run (state 3) shows the notice and disables the four action buttons. The Bridge's own gate stops
    ' on that state before the form, so the form is opened through parametermodifier's entry as the Bridge
    ' calls it.
    <Fact>
    Public Sub LicenceStateOutsideOneOrTwoDisablesTheActionButtons()
        Dim host = OpenPlant()
        ' ExternalCommandData is created through reflection with non-public instance binding, with
        ' the host's UIApplication as its only argument.
        Dim data = Activator.CreateInstance(GetType(ExternalCommandData), Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance, Nothing, {host.UIApplication}, Nothing)
        ' The entry class is loaded from the build output and created by name, so Execute runs
        ' without the Bridge's command in front of it.
        Dim entry = Reflection.Assembly.LoadFrom(Path.Combine(Root, "build", "2025ParameterXfmr.dll")).CreateInstance("Revit.GARRILOR.parametermodifier")
        ' The stored value is kept so it can be restored after the second run.
        Dim lastRun = GetSetting("CSLP25", "reg_key", "IDD", "")
        ' Each run calls Execute by reflection with the command data, a message string and an
        ' empty ElementSet. It records the four buttons' Enabled and RegLabel's Visible, in the
        ' order of the names.
        Dim runs = Function()
                       Dim enabled As Boolean() = Nothing
                       Answering(Sub() entry.GetType().InvokeMember("Execute", Reflection.BindingFlags.InvokeMethod, Nothing, entry, {data, "RFProjects", New ElementSet()}),
                                 Sub(f)
                                     ' The results are set only when the main form appears, so
                                     ' runs returns Nothing if it never opens.
                                     If f.Name = "ParameterXfmrForm" Then enabled = {"ExportToExcelButton", "WriteParamFromXLButton", "button_runvaluechanger", "FilterSelectionButton", "RegLabel"}.Select(Function(n) If(n = "RegLabel", C(Of Control)(f, n).Visible, C(Of Control)(f, n).Enabled)).ToArray()
                                 End Sub)
                       CloseCountdowns()
                       Return enabled
                   End Function
        ' The first run uses the stored value as found. The expected result is four enabled
        ' buttons and a hidden notice.
        Dim inTrial = runs()
        Dim nextWeek = Today.AddDays(7)
        ' The value is the month in hex, the day as two hex digits, then the year in hex, for a
        ' date seven days ahead. The last run then appears to be later than today.
        SaveSetting("CSLP25", "reg_key", "IDD", Hex(nextWeek.Month) & nextWeek.Day.ToString("X2") & Hex(nextWeek.Year))
        Dim tampered As Boolean()
        ' Finally puts the saved value back even when the run throws, so the setting never keeps
        ' the future date.
        Try
            tampered = runs()
        Finally
            SaveSetting("CSLP25", "reg_key", "IDD", lastRun)
        End Try

        ' Each array follows the names' order: the four buttons, then RegLabel.
        Assert.Equal({True, True, True, True, False}, inTrial)
        Assert.Equal({False, False, False, False, True}, tampered)
    End Sub

End Class
