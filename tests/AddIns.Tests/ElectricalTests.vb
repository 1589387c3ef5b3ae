Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Electrical

' The electrical and tagging commands on a model with two panels (LP1 at the origin, LP2), circuit 30
' (LP1-1: receptacles 11 and 13) and circuit 31 (LP1-2: receptacle 14 and light 16).
Public Class ElectricalTests

    Private Shared Function Circuit(id As Integer, number As String, elements As String, rating As Integer, load As String, feederTag As String) As String
        Return "<Element id=""" & id & """ class=""ElectricalSystem"" category=""OST_ElectricalCircuit"" name=""" & number & """ panel=""21"" elements=""" & elements & """>" &
            "<Parameter name=""Circuit Number"">" & number & "</Parameter><Parameter name=""Rating"" storage=""Double"">" & rating & "</Parameter>" &
            "<Parameter name=""Load Name"">" & load & "</Parameter><Parameter name=""FeederTag"">" & feederTag & "</Parameter>" &
            "<Parameter name=""Hot Conductors"" storage=""Double"">1</Parameter><Parameter name=""Neutral Conductors"" storage=""Double"">1</Parameter></Element>"
    End Function

    Private Shared Function Model(Optional more As String = "") As String
        Return ModelXml("<Element id=""13"" class=""FamilyInstance"" category=""OST_ElectricalFixtures"" name=""Duplex"" type=""10"" level=""1""><Location point=""10 2 0""/></Element>" &
            "<Element id=""14"" class=""FamilyInstance"" category=""OST_ElectricalFixtures"" name=""Duplex"" type=""10"" level=""1""><Location point=""20 2 0""/></Element>" &
            "<Element id=""15"" class=""FamilySymbol"" category=""OST_LightingFixtures"" name=""2x4"" family=""Troffer""/>" &
            "<Element id=""16"" class=""FamilyInstance"" category=""OST_LightingFixtures"" name=""2x4"" type=""15"" level=""1""><Location point=""10 10 0""/></Element>" &
            "<Element id=""20"" class=""FamilySymbol"" category=""OST_ElectricalEquipment"" name=""Panel"" family=""Panelboard""/>" &
            "<Element id=""21"" class=""FamilyInstance"" category=""OST_ElectricalEquipment"" name=""LP1"" type=""20"" level=""1""><Location point=""0 0 0""/></Element>" &
            "<Element id=""22"" class=""FamilyInstance"" category=""OST_ElectricalEquipment"" name=""LP2"" type=""20"" level=""1""><Location point=""30 0 0""/></Element>" &
            Circuit(30, "1", "11 13", 0, "Spare", "") & Circuit(31, "2", "14 16", 30, "Space", "X") & more)
    End Function

    Private Shared Function Ckt(host As RevitHost.HostSession, id As Integer) As ElectricalSystem
        Return DirectCast(host.ActiveDocument.GetElement(New ElementId(id)), ElectricalSystem)
    End Function

    Private Shared Function Members(host As RevitHost.HostSession, id As Integer) As Integer()
        Return Ckt(host, id).Elements.Cast(Of Element)().Select(Function(e) e.Id.IntegerValue).ToArray()
    End Function

    ''' <summary>Answers the message box of this title with the button, and clicks the named buttons on the forms named.</summary>
    Private Shared Function Driver(title As String, answer As DialogResult, ParamArray clicks As String()) As Action(Of Form)
        Return Sub(f)
                   If f.Text = title Then f.DialogResult = answer
                   For Each name In clicks
                       Dim c = f.Controls.Find(name, True)
                       If c.Length > 0 Then
                           If TypeOf c(0) Is CheckBox Then DirectCast(c(0), CheckBox).Checked = True Else DirectCast(c(0), Button).PerformClick()
                       End If
                   Next
               End Sub
    End Function

    ' No sets 20 only where the rating is 0; Yes sets every power circuit to 20. Spare and Space are upper-cased.
    <Fact>
    Public Sub CktNameAndRatingSetsSpareRatingsAndNames()
        Dim host = OpenModel(Model())
        Dim no = Answering(Sub() Run(host, "UpdateCktNameAndRating"), Driver("Assign Spare Ratings", DialogResult.No))
        Dim afterNo = {Ckt(host, 30).Rating, Ckt(host, 31).Rating}

        Answering(Sub() Run(host, "UpdateCktNameAndRating"), Driver("Assign Spare Ratings", DialogResult.Yes))

        Assert.EndsWith(": Done setting circuit names and ratings.", no.Last())
        Assert.Equal({20.0, 30.0}, afterNo)
        Assert.Equal({20.0, 20.0}, {Ckt(host, 30).Rating, Ckt(host, 31).Rating})
        Assert.Equal({"SPARE", "SPACE"}, {Ckt(host, 30).LoadName, Ckt(host, 31).LoadName})
    End Sub

    ' In a metric model, with the offset override (1.4 ft along the fixture), only the home runs stay: each
    ' ends 1.4 ft off its first fixture and runs 3.2 ft toward the panel, snapped to 15 degrees.
    <Fact>
    Public Sub HomeRunCreatorLeavesHomeRunsReshapedTowardThePanel()
        Dim host = OpenModel(Model().Replace("<Model ", "<Model lengthUnit=""millimeters"" "))

        Dim dialogs = Answering(Sub() Run(host, "UpdateHomeRunCreator"), Driver("", DialogResult.None, "CheckBoxEnableOffset", "OKButton"))

        Dim ends = New FilteredElementCollector(host.ActiveDocument).OfClass(GetType(Wire)).Cast(Of Wire)().Select(
            Function(w) String.Join(" ", {w.GetVertex(2).X, w.GetVertex(2).Y, w.GetVertex(0).X, w.GetVertex(0).Y}.Select(Function(d) Math.Round(d, 3).ToString(Globalization.CultureInfo.InvariantCulture))))
        Assert.Equal({"Homerun Options", "Home Run Creator: Done creating homeruns"}, dialogs)
        Assert.Equal({"2.4 2 0.8 -0.771", "21.4 2 18.2 2"}, ends)
    End Sub

    ' An offset typed with a foot mark is no number: it counts as 0, as a blank one does, and the home runs are made.
    <Fact>
    Public Sub HomeRunCreatorTakesAnOffsetThatIsNoNumberAsZero()
        Dim host = OpenModel(Model())

        Dim dialogs = Answering(Sub() Run(host, "UpdateHomeRunCreator"), Sub(f)
                                                                              For Each box In f.Controls.Find("TextBoxOffsetX", True)
                                                                                  box.Text = "1.4'"
                                                                              Next
                                                                              Driver("", DialogResult.None, "CheckBoxEnableOffset", "OKButton")(f)
                                                                          End Sub)

        Dim ends = New FilteredElementCollector(host.ActiveDocument).OfClass(GetType(Wire)).Cast(Of Wire)().Select(Function(w) Math.Round(w.GetVertex(2).X, 3))
        Assert.Equal({"Homerun Options", "Home Run Creator: Done creating homeruns"}, dialogs)
        Assert.Equal({1.0, 20.0}, ends)
    End Sub

    ' Merge takes fixture 14 off circuit 31 onto the chosen circuit 30; "Select New Panel for all" moves the
    ' selected light's circuit to the picked panel LP2, on its first free number.
    <Fact>
    Public Sub MergeCktsMergesIntoTheChosenCircuitOrMovesToAPanel()
        Dim host = OpenModel(Model())
        host.SelectElements({New ElementId(13), New ElementId(14)})
        Dim merged = Answering(Sub() Run(host, "UpdateMergeCkts"), Driver("", DialogResult.None, "CktMergeButton"))
        host.SelectElements({New ElementId(16)})
        host.PickAnswers.Enqueue(New ElementId(22))

        Dim moved = Answering(Sub() Run(host, "UpdateMergeCkts"), Driver("", DialogResult.None, "SelectPanelButton"))

        Assert.Equal({"SelectedCircuits", ": Successfully added elements!"}, merged.Select(Function(d, i) If(i = 0, d, d.Substring(d.IndexOf(":"c)))))
        Assert.Equal({11, 13, 14}, Members(host, 30))
        Assert.Equal({16}, Members(host, 31))
        Assert.Equal({"SelectedCircuits", "Panel Select: Select the panel in Revit to move to.", "Panel select: Done modifying circuits."}, moved)
        Assert.Equal({"LP2", "1"}, {Ckt(host, 31).PanelName, Ckt(host, 31).CircuitNumber})
        Assert.Equal("LP1", Ckt(host, 30).PanelName)
    End Sub

    ' Two fixtures on two circuits: each comes off its own circuit, and the wire ends joined to them come free.
    <Fact>
    Public Sub RemoveFromCktTakesTheSelectionOffItsCircuitsAndWires()
        Dim host = OpenModel(Model("<Element id=""40"" class=""Wire"" category=""OST_Wire"" view=""3"" vertices=""1 2 0;5.5 2 0;10 2 0"" ends=""11 13""/>" &
                                   "<Element id=""41"" class=""Wire"" category=""OST_Wire"" view=""3"" vertices=""0 1 0;0.5 1.5 0;1 2 0"" ends=""-1 11""/>" &
                                   "<Element id=""42"" class=""Wire"" category=""OST_Wire"" view=""3"" vertices=""20 2 0;15 6 0;10 10 0"" ends=""14 16""/>"))
        host.SelectElements({New ElementId(11), New ElementId(14)})

        Dim dialogs = Answering(Sub() Run(host, "UpdateRemoveFromCkt"))

        Dim joined = {40, 41, 42}.Select(Function(i) String.Join(" ", DirectCast(host.ActiveDocument.GetElement(New ElementId(i)), Wire).ConnectorManager.Connectors.Cast(Of Connector)().Select(Function(c) If(c.IsConnected, c.AllRefs.Cast(Of Connector)().Single().Owner.Id.IntegerValue, 0))))
        Assert.Empty(dialogs)
        Assert.Equal({13}, Members(host, 30))
        Assert.Equal({16}, Members(host, 31))
        Assert.Equal({"0 13", "0 0", "0 16"}, joined)
    End Sub

    ' No fills only the empty feeder tags: rating "." hot plus neutral conductors.
    <Fact>
    Public Sub CircuitTagForScheduleFillsEmptyFeederTags()
        Dim host = OpenModel(Model())

        Dim dialogs = Answering(Sub() Run(host, "UpdateCircuitTagForSchedule"), Driver("Assign Circuit Feeder Tags", DialogResult.No))

        Assert.EndsWith(": Done setting circuit feeder tags.", dialogs.Last())
        Assert.Equal({"0.2", "X"}, {30, 31}.Select(Function(i) Ckt(host, i).LookupParameter("FeederTag").AsString()))
    End Sub

    ' The tag family is loaded from the AddIns' resources; a fixture tagged already is left alone with
    ' "Tag only untagged elements"; the new tag sits 2.1 ft below the fixture, moved by its text box.
    <Fact>
    Public Sub ElecFixtureCktTaggerLoadsTheTagFamilyAndTagsUntaggedFixtures()
        Dim host = OpenModel(Model("<Element id=""50"" class=""IndependentTag"" category=""OST_ElectricalFixtureTags"" view=""3"" tagged=""13""/>"))
        host.SelectElements({New ElementId(11), New ElementId(13)})

        Dim dialogs = Answering(Sub() Run(host, "UpdateElecFixtureCktTagger"), Driver("", DialogResult.None, "UntaggedOnlyCheckBox", "PlaceTagsButton"))

        Dim doc = host.ActiveDocument
        Dim tags = New FilteredElementCollector(doc).OfClass(GetType(IndependentTag)).Cast(Of IndependentTag)().Where(Function(t) t.Id.IntegerValue <> 50).ToList()
        Assert.Equal({"Electrical Fixture Circuit Tagger"}, dialogs)
        Assert.Equal({New ElementId(11)}, tags.Single().GetTaggedLocalElementIds())
        Dim type = DirectCast(doc.GetElement(tags.Single().GetTypeId()), FamilySymbol)
        Assert.Equal("Electrical Fixture Tag: Circuit", type.Family.Name & ": " & type.Name)
        Assert.Equal("0.791 0.381", String.Join(" ", {tags.Single().TagHeadPosition.X, tags.Single().TagHeadPosition.Y}.Select(Function(d) Math.Round(d, 3).ToString(Globalization.CultureInfo.InvariantCulture))))
    End Sub

    ' LightTypeSwitch loads both lighting tag families and tags the light with each; LightType then finds
    ' its type mark tag there and adds none.
    <Fact>
    Public Sub MultiTagTagsTheLightOncePerTagFamily()
        Dim host = OpenModel(Model())
        host.SelectElements({New ElementId(16)})
        Dim dialogs = Answering(Sub() Run(host, "UpdateMultiTagLightTypeSwitch"))
        host.SelectElements({New ElementId(16)})

        dialogs.AddRange(Answering(Sub() Run(host, "UpdateMultiTagLightType")))

        Dim doc = host.ActiveDocument
        Dim tags = New FilteredElementCollector(doc).OfClass(GetType(IndependentTag)).Cast(Of IndependentTag)().ToList()
        Assert.Empty(dialogs)
        Assert.Equal({"Lighting Fixture Tag Circuit and Switch", "Lighting Fixture Tag Type Mark"}, tags.Select(Function(t) DirectCast(doc.GetElement(t.GetTypeId()), FamilySymbol).Family.Name).OrderBy(Function(n) n))
        Assert.All(tags, Sub(t) Assert.Equal({New ElementId(16)}, t.GetTaggedLocalElementIds()))
    End Sub

    ' With nothing selected the tagger says so, and Merge finds no circuit to merge to.
    <Fact>
    Public Sub NothingSelectedGivesTheCodesMessage()
        Dim host = OpenModel(Model())
        Dim tagger = Answering(Sub() Run(host, "UpdateElecFixtureCktTagger"))

        Dim merge = Answering(Sub() Run(host, "UpdateMergeCkts"), Driver("", DialogResult.None, "CktMergeButton"))

        Assert.Equal({"Electrical Fixture Circuit Tagger: Select elements first."}, tagger)
        Assert.Equal({"SelectedCircuits", ": Select a circuit to merge to."}, merge.Select(Function(d, i) If(i = 0, d, d.Substring(d.IndexOf(":"c)))))
        Assert.Equal({11, 13}, Members(host, 30))
    End Sub

End Class
