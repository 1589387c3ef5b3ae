Imports Autodesk.Revit.DB

' Element Tagger on the plan of Level 1: three receptacles (one turned a quarter, one marked B), the light,
' and one receptacle tag type; the form driven through its controls.
Public Class ElementTaggerTests

    ''' <summary>
    ''' Receptacle 14 is turned by 1.5707963267948966 radians, a quarter turn, so the 2 ft right and
    ''' 1 ft up offset becomes 1 ft left and 2 ft up. From its point 8 6 that gives the expected 7
    ''' 8. Receptacle 13 carries Mark B, which the condition in SetSettings excludes.
    ''' </summary>
    Private Shared ReadOnly Model As String = ModelXml(
        "<Element id=""13"" class=""FamilyInstance"" category=""OST_ElectricalFixtures"" name=""Duplex"" type=""10"" level=""1"">" &
        "<Location point=""5 2 0""/><BoundingBox min=""4.5 1.5 0"" max=""5.5 2.5 1""/><Parameter bip=""ALL_MODEL_MARK"" name=""Mark"">B</Parameter></Element>" &
        "<Element id=""14"" class=""FamilyInstance"" category=""OST_ElectricalFixtures"" name=""Duplex"" type=""10"" level=""1"">" &
        "<Location point=""8 6 0"" rotation=""1.5707963267948966""/><BoundingBox min=""7.5 5.5 0"" max=""8.5 6.5 1""/></Element>" &
        "<Element id=""20"" class=""FamilySymbol"" category=""OST_ElectricalFixtureTags"" name=""Circuit"" family=""Receptacle Tag""/>")

    ''' <summary>The tags in the model: tagged element, view, type and head position.</summary>
    Private Shared Function Tags(doc As Document) As List(Of String)
        ' Each tag becomes one string: tagged element, owner view, type id and head position. The
        ' numbers are formatted with the invariant culture and at most three decimals, so the
        ' comparison does not depend on locale or float noise. Single() throws if a tag holds
        ' other than one element.
        Return New FilteredElementCollector(doc).OfClass(GetType(IndependentTag)).Cast(Of IndependentTag)().Select(
            Function(t) String.Format(Globalization.CultureInfo.InvariantCulture, "{0} in {1} {2} at {3:0.###} {4:0.###} {5:0.###}",
                t.GetTaggedLocalElementIds().Single(), t.OwnerViewId, t.GetTypeId(), t.TagHeadPosition.X, t.TagHeadPosition.Y, t.TagHeadPosition.Z)).ToList()
    End Function

    ' Offsets 2 ft right and 1 ft up, turned with the element; receptacles whose Mark is B are left out; the
    ' light is of another category.
    Private Shared ReadOnly Expected As String() = {"11 in 3 20 at 3 3 0", "14 in 3 20 at 7 8 0"}

    ''' <summary>
    ''' Controls.Find searches nested containers, and Single() makes a missing or duplicated control
    ''' name fail the test.
    ''' </summary>
    Private Shared Sub SetSettings(f As Form)
        Dim c = Function(name As String) f.Controls.Find(name, True).Single()
        ' Choosing all elements keeps the test from depending on any selection in the host.
        DirectCast(c("RadioButtonAllElements"), RadioButton).Checked = True
        c("TextBoxOffsetX").Text = "2"
        c("TextBoxOffsetY").Text = "1"
        ' The condition Mark does not equal B is what leaves receptacle 13 untagged in every
        ' expected result.
        DirectCast(c("CheckBoxOnlyTagIf"), CheckBox).Checked = True
        c("TextBoxParam1").Text = "Mark"
        c("ComboBoxCompareOperator1").Text = "does not equal"
        c("TextBoxValueToCheck1").Text = "B"
    End Sub

    ''' <summary>
    ''' Buttons are clicked in code, so each click runs its handler at once, while the form is still
    ''' open inside the callback.
    ''' </summary>
    Private Shared Sub Click(f As Form, name As String)
        DirectCast(f.Controls.Find(name, True).Single(), Button).PerformClick()
    End Sub

    ''' <summary>Answers an input box (Mono's InputBox form) with this text.</summary>
    Private Shared Sub Answer(box As Form, text As String)
        ' The box's controls are flattened two levels deep, its direct children and theirs, so a
        ' text box or button inside a panel is still found.
        Dim all = box.Controls.Cast(Of Control)().SelectMany(Function(x) {x}.Concat(x.Controls.Cast(Of Control)())).ToList()
        all.OfType(Of TextBox)().First().Text = text
        ' The OK button is matched by caption or by its DialogResult, whichever the input box form
        ' uses.
        all.OfType(Of Button)().First(Function(b) b.Text = "OK" OrElse b.DialogResult = DialogResult.OK).PerformClick()
    End Sub

    ' The plan is at 1:48 and the settings were made for 1:96 (the base scale typed in), so the offsets are halved.
    <Fact>
    Public Sub ApplyTagsPlacesTagsByOffsetsAndConditions()
        ' The offsets are scaled by 48/96 = 0.5. Element 11 moves from 3 3 to 2 2.5, an offset of
        ' 1 and 0.5. Element 14's turned offset of -1 2 becomes -0.5 1, so it lands at 7.5 7.
        Dim host = OpenModel(Model.Replace("viewType=""FloorPlan""", "viewType=""FloorPlan"" scale=""48"""))
        Dim finished As Boolean
        Dim dialogs = Answering(Sub() Run(host, "UpdateElementTag"),
                                Sub(f)
                                    SetSettings(f)
                                    C(Of TextBox)(f, "TextBoxBaseScale").Text = "96"
                                    Click(f, "ButtonApplyTags")
                                    ' The notice is looked for among the open forms right after
                                    ' the click. Answering's list holds only Element Tagger, so
                                    ' the notice never appears there.
                                    finished = Application.OpenForms.Cast(Of Form)().Any(Function(m) m.Text = "Finished Creating Tags")
                                End Sub)

        Assert.Equal({"Element Tagger"}, dialogs)
        Assert.Equal({"11 in 3 20 at 2 2.5 0", "14 in 3 20 at 7.5 7 0"}, Tags(host.ActiveDocument))
        Assert.True(finished)
    End Sub

    ' With links included, a linked receptacle is tagged where the link places it: the one the link moves into the
    ' plan's extent, not the one whose own coordinates lie there.
    <Fact>
    Public Sub ApplyTagsTagsLinkedElementsWhereTheLinkPlacesThem()
        ' In the linked model receptacle 3 sits at 1 2 and receptacle 4 at -95 2. The link
        ' instance at 100 0 places them at 101 2 and 5 2.
        Dim shell = Path.Combine(NewFolder(), "Shell.xml")
        File.WriteAllText(shell, "<Model title=""Shell""><Element id=""1"" class=""Level"" category=""OST_Levels"" name=""Level 1"" elevation=""0""/>" &
            "<Element id=""2"" class=""FamilySymbol"" category=""OST_ElectricalFixtures"" name=""Duplex"" family=""Receptacle""/>" &
            "<Element id=""3"" class=""FamilyInstance"" category=""OST_ElectricalFixtures"" name=""Duplex"" type=""2"" level=""1""><Location point=""1 2 0""/><BoundingBox min=""0.5 1.5 0"" max=""1.5 2.5 1""/></Element>" &
            "<Element id=""4"" class=""FamilyInstance"" category=""OST_ElectricalFixtures"" name=""Duplex"" type=""2"" level=""1""><Location point=""-95 2 0""/><BoundingBox min=""-95.5 1.5 0"" max=""-94.5 2.5 1""/></Element></Model>")
        ' The link type points at the Shell file by path, and instance 41 of it supplies the
        ' offset.
        Dim host = OpenModel(Model.Replace("</Model>", "<Element id=""40"" class=""RevitLinkType"" category=""OST_RvtLinks"" name=""Shell"" path=""" & shell & """/>" &
            "<Element id=""41"" class=""RevitLinkInstance"" category=""OST_RvtLinks"" name=""Shell"" type=""40""><Location point=""100 0 0""/></Element></Model>"))
        Dim dialogs = Answering(Sub() Run(host, "UpdateElementTag"),
                                Sub(f)
                                    SetSettings(f)
                                    C(Of CheckBox)(f, "CheckBoxIncludeLinks").Checked = True
                                    Click(f, "ButtonApplyTags")
                                End Sub)

        ' Tags are reduced to their tagged link ids and kept only where the link instance is 41,
        ' so tags on host elements drop out.
        Dim linked = New FilteredElementCollector(host.ActiveDocument).OfClass(GetType(IndependentTag)).Cast(Of IndependentTag)().SelectMany(Function(t) t.GetTaggedElementIds()).Where(Function(l) l.LinkInstanceId.IntegerValue = 41)
        Assert.Equal({"Element Tagger"}, dialogs)
        ' Only receptacle 4 is expected, the one placed at 5 2. Receptacle 3 has host-like
        ' coordinates but is moved out to 101 2.
        Assert.Equal({4}, linked.Select(Function(l) l.LinkedElementId.IntegerValue))
    End Sub

    ' The settings saved as a preset go to the templates file; on a new model the preset alone, read back
    ' from that file, makes the same tags.
    <Fact>
    Public Sub PresetSavedAndReadBackMakesTheSameTags()
        ' The templates file is deleted first, so the presets come only from this test's saves.
        Dim templates = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "BradeRia Files", "ElementTaggerTemplates.txt")
        File.Delete(templates)
        Dim first = OpenModel(Model)
        Dim boxes As Integer
        Dim saving = Answering(Sub() Run(first, "UpdateElementTag"),
                               Sub(f)
                                   If f.Text = "Element Tagger" Then
                                       SetSettings(f)
                                       Click(f, "ButtonSaveToPreset")
                                   Else
                                       ' The first input box names the preset and the second names
                                       ' the tag within it. The count picks the answer.
                                       boxes += 1
                                       Answer(f, If(boxes = 1, "Receptacles", "Circuit"))
                                   End If
                               End Sub)
        ' The second model is fresh, so any tag in it comes from the preset read back from the
        ' file, not from form state.
        Dim second = OpenModel(Model)
        Dim applying = Answering(Sub() Run(second, "UpdateElementTag"),
                                 Sub(f)
                                     Dim presets = DirectCast(f.Controls.Find("ListBoxPresets", True).Single(), ListBox)
                                     presets.ClearSelected()
                                     ' ClearSelected comes before the pick so that only the
                                     ' Receptacles preset is applied.
                                     presets.SelectedItem = "Receptacles"
                                     DirectCast(f.Controls.Find("RadioButtonAllElements", True).Single(), RadioButton).Checked = True
                                     Click(f, "ButtonApplyTags")
                                 End Sub)

        Assert.Equal({"Element Tagger", "Save Settings to a Preset", "Save Settings to a Preset"}, saving)
        Assert.Contains(File.ReadAllLines(templates), Function(l) l.StartsWith("TagPreset" & vbTab & "Receptacles" & vbTab & "Circuit" & vbTab & "Electrical Fixture Tags" & vbTab & "[Receptacle Tag]Circuit"))
        ' Saving a preset writes the file but places no tags in the first model.
        Assert.Empty(Tags(first.ActiveDocument))
        Assert.Equal({"Element Tagger"}, applying)
        Assert.Equal(Expected, Tags(second.ActiveDocument))
    End Sub

    ' Presets kept in the templates file (seeded with the built-in Electrical preset): a second tag added
    ' to a preset, a preset deleted, one renamed, a tag removed from it; check none clears the tag list.
    <Fact>
    Public Sub PresetsAreRenamedAndDeletedInTheTemplatesFile()
        ' The file is deleted to start from the built-in Electrical preset that seeds it.
        Dim templates = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "BradeRia Files", "ElementTaggerTemplates.txt")
        File.Delete(templates)
        ' The answers are dequeued in order. Each save asks first for a preset name, then for a
        ' tag name: Outlets with Circuit, then Outlets with Second. The rename asks once, for
        ' Receptacles.
        Dim answers As New Queue(Of String)({"Outlets", "Circuit", "Outlets", "Second", "Receptacles"})
        ' Starting at -1 means a callback that never reaches the Element Tagger branch cannot pass
        ' as an empty check list.
        Dim checkedAfterNone As Integer = -1
        Dim dialogs = Answering(Sub() Run(OpenModel(Model), "UpdateElementTag"),
                                Sub(f)
                                    ' The delete confirmation is a message form, answered Yes
                                    ' through its DialogResult rather than by an input box.
                                    If f.Text = "Delete Presets" Then
                                        f.DialogResult = DialogResult.Yes
                                    ElseIf f.Text <> "Element Tagger" Then
                                        Answer(f, answers.Dequeue())
                                    Else
                                        Dim presets = DirectCast(f.Controls.Find("ListBoxPresets", True).Single(), ListBox)
                                        Dim tags = DirectCast(f.Controls.Find("CheckedListBoxTags", True).Single(), CheckedListBox)
                                        Click(f, "ButtonSaveToPreset")
                                        Click(f, "ButtonSaveToPreset")
                                        presets.ClearSelected() : presets.SelectedItem = "Electrical"
                                        Click(f, "DeleteTemplateButton")
                                        presets.ClearSelected() : presets.SelectedItem = "Outlets"
                                        Click(f, "RenameButton")
                                        ' Circuit is selected in the tag list of the renamed
                                        ' preset before it is removed from there.
                                        tags.SelectedItem = "Circuit"
                                        Click(f, "DeleteFromSourceButton")
                                        Click(f, "ButtonCheckNone")
                                        checkedAfterNone = tags.CheckedItems.Count
                                    End If
                                End Sub)

        ' Four save prompts come from two saves of two questions each. Then come the delete
        ' confirmation and the rename prompt.
        Assert.Equal({"Element Tagger", "Save Settings to a Preset", "Save Settings to a Preset", "Save Settings to a Preset", "Save Settings to a Preset",
                      "Delete Presets: Delete the selected presets and all their tags?", "Rename Preset"}, dialogs)
        ' Only the first three tab-separated fields are compared. After Electrical is deleted,
        ' Outlets renamed and Circuit removed, one line remains: Receptacles with tag Second.
        Assert.Equal({"TagPreset|Receptacles|Second"}, File.ReadAllLines(templates).Select(Function(l) String.Join("|", l.Split(ControlChars.Tab).Take(3))))
        Assert.Equal(0, checkedAfterNone)
    End Sub

End Class
