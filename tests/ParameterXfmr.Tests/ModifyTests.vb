Imports Autodesk.Revit.DB

' The MODIFY tab on the two lights (the Lighting Fixtures preset) of FormTests' model.
Public Class ModifyTests
    Inherits FormTests

    ''' <summary>The lights as the working set, and the MODIFY tab shown (a hidden button does not click).</summary>
    Private Shared Sub Lights(f As Form)
        ' Choosing this preset sets the working set; it is done before the tab switch below, and
        ' the other tests call this helper first before any click.
        C(Of ComboBox)(f, "PresetsComboBox").SelectedItem = "Lighting Fixtures"
        Dim tabs = C(Of TabControl)(f, "TabControl1")
        ' Single throws when no tab page, or more than one, is titled "MODIFY", so a renamed tab
        ' fails here instead of at a later click.
        tabs.SelectedTab = tabs.TabPages.Cast(Of TabPage).Single(Function(p) p.Text = "MODIFY")
    End Sub

    ''' <summary>
    ''' Names the target parameter, limits the run to instance parameters, fills the value only when
    ''' one is given, then runs the changer. With no value the value box keeps its earlier text, so
    ''' numbering and copy runs work with whatever an earlier call left there.
    ''' </summary>
    Private Shared Sub SetParameter(f As Form, name As String, Optional value As String = Nothing)
        C(Of ComboBox)(f, "textbox_byname").Text = name
        Check(f, "RadioButton_InstanceOnly")
        If value IsNot Nothing Then C(Of ComboBox)(f, "textbox_value").Text = value
        Click(f, "button_runvaluechanger")
    End Sub

    Private Shared Function Values(host As RevitHost.HostSession, name As String) As String()
        ' Element 11 first, then 12, so the assertions compare the two lights by position.
        Return {Mark(host, 11, name), Mark(host, 12, name)}
    End Function

    ' A value, then a numbering (start 7, three digits, prefix), then a copy from another parameter, each
    ' read back from the model.
    <Fact>
    Public Sub ValueNumberingAndCopyAreWrittenAndReadBack()
        Dim host = OpenPlant()
        ' Filled inside the callback so each step's result is captured before the next step
        ' overwrites the same parameters.
        Dim written As String() = Nothing, numbered As String() = Nothing
        Dim dialogs = RunForm(host, Sub(f)
                                        ' The callback is also handed the dialogs the form opens;
                                        ' only the main form is driven.
                                        If f.Name <> "ParameterXfmrForm" Then Return
                                        Lights(f)
                                        SetParameter(f, "Comments", "Checked")
                                        written = Values(host, "Comments")
                                        ' Numbering from 7, forced to three digits and prefixed:
                                        ' the first light gets 7, padded to 007, giving L-007; the
                                        ' second gets 8, giving L-008.
                                        Check(f, "RadioButton_sequential")
                                        C(Of Control)(f, "textbox_startat").Text = "7"
                                        Check(f, "CheckBox_ForceZeros")
                                        C(Of Control)(f, "TextBox_digits").Text = "3"
                                        Check(f, "CheckBox_Prefix")
                                        C(Of Control)(f, "textbox_prefix").Text = "L-"
                                        SetParameter(f, "Mark")
                                        numbered = Values(host, "Mark")
                                        ' Copies Mark into Comments, so Comments moves from
                                        ' "Checked" to the numbers just written.
                                        Check(f, "CheckBoxCopyFromParameter")
                                        C(Of ComboBox)(f, "ComboBox_CopyFromParameter").Text = "Mark"
                                        SetParameter(f, "Comments")
                                    End Sub)

        Assert.Equal({"Checked", "Checked"}, written)
        Assert.Equal({"L-007", "L-008"}, numbered)
        Assert.Equal({"L-007", "L-008"}, Values(host, "Comments"))
        ' The receptacles 21 and 22 keep R1 and R2, showing only the working set was written.
        Assert.Equal({"R1", "R2"}, {Mark(host, 21), Mark(host, 22)})
        ' One completion dialog for each of the three runs: value, numbering and copy.
        Assert.Equal(3, dialogs.Where(Function(d) d.StartsWith("Parameter Modify: Done modifying parameters.")).Count())
    End Sub

    ' Find/replace changes the found text only; the pseudo-properties Location.X and Rotation.Degrees move
    ' and turn the elements, Type gives them the other type of their family.
    <Fact>
    Public Sub FindReplaceAndLocationAndRotationPseudoProperties()
        Dim host = OpenPlant()
        RunForm(host, Sub(f)
                          If f.Name <> "ParameterXfmrForm" Then Return
                          Lights(f)
                          ' With find/replace on, the value passed below, "L", is the text to find
                          ' and TextBox_replace holds its replacement.
                          Check(f, "CheckBox_FindReplace")
                          C(Of Control)(f, "TextBox_replace").Text = "Light "
                          SetParameter(f, "Mark", "L")
                          ' Unchecked so the following runs write their values rather than search
                          ' for them.
                          C(Of CheckBox)(f, "CheckBox_FindReplace").Checked = False
                          SetParameter(f, "Location.X", "20")
                          SetParameter(f, "Rotation.Degrees", "90")
                          SetParameter(f, "Type", "Pendant")
                      End Sub)

        Assert.Equal({"Light 1", "Light 2"}, Values(host, "Mark"))
        ' Only X takes the written 20; Y 1 and Z 9 are unchanged.
        Assert.Equal({20.0, 1.0, 9.0}, PointOf(host, 11))
        ' The 90 degrees written reads back as pi/2 radians, compared to six decimals.
        Assert.Equal(Math.PI / 2, DirectCast(host.ActiveDocument.GetElement(New ElementId(11)).Location, LocationPoint).Rotation, 6)
        ' The light 12 now has type id 13 after "Pendant" is written to Type.
        Assert.Equal(13, CInt(host.ActiveDocument.GetElement(New ElementId(12)).GetTypeId().IntegerValue))
    End Sub

    ' Rotation.Degrees 180 on a light whose hand points along -Y (three quarters of a turn away counter-clockwise)
    ' turns it to 180 degrees.
    <Fact>
    Public Sub RotationDegreesPastHalfATurnEndsAtTheAngleWritten()
        ' Gives the light's location point a rotation of -pi/2 radians, so its hand starts along
        ' -Y.
        Dim host = OpenPlant(Model.Replace("point=""1 1 9""/>", "point=""1 1 9"" rotation=""-1.5707963267949""/>"))
        RunForm(host, Sub(f)
                          If f.Name <> "ParameterXfmrForm" Then Return
                          Lights(f)
                          SetParameter(f, "Rotation.Degrees", "180")
                      End Sub)
        Dim hand = DirectCast(host.ActiveDocument.GetElement(New ElementId(11)), FamilyInstance).HandOrientation
        ' Turned to 180 degrees the hand points along -X; rounding to six places absorbs the sine
        ' and cosine noise.
        Assert.Equal({-1.0, 0.0}, {Math.Round(hand.X, 6), Math.Round(hand.Y, 6)})
    End Sub

    ' Statistics of Load over the lights; move to the closest receptacle (none within the default 3 ft, then
    ' within 10 ft); delete the lights.
    <Fact>
    Public Sub StatisticsMoveToClosestAndDelete()
        Dim host = OpenPlant()
        Dim shown As String = ""
        Dim moved As Double()() = Nothing, kept As Double()() = Nothing
        Dim dialogs = RunForm(host, Sub(f)
                                        ' Answers the delete confirmation before the name check,
                                        ' since that dialog is not the main form and the guard
                                        ' below would skip it.
                                        If f.Text = "Delete Elements" Then f.DialogResult = DialogResult.Yes
                                        If f.Name <> "ParameterXfmrForm" Then Return
                                        Lights(f)
                                        ' Named directly rather than through SetParameter, because
                                        ' statistics only read the parameter.
                                        C(Of ComboBox)(f, "textbox_byname").Text = "Load"
                                        Click(f, "ParamStatsButton")
                                        C(Of ComboBox)(f, "ComboBoxMoveClosestCategory").Text = "Electrical Fixtures"
                                        Click(f, "ButtonMoveClosest")
                                        ' After the first move with the default 3 ft, light 11 is
                                        ' still at (1, 1, 9).
                                        kept = {PointOf(host, 11), PointOf(host, 12)}
                                        ' At 10 ft light 11 reaches the receptacle at (1, 0, 1):
                                        ' the distance is the square root of 0 + 1 + 64, about
                                        ' 8.06 ft, beyond 3 but within 10.
                                        C(Of Control)(f, "TextBoxMoveClosestDistance").Text = "10"
                                        Click(f, "ButtonMoveClosest")
                                        moved = {PointOf(host, 11), PointOf(host, 12)}
                                        Click(f, "DeleteElementsButton")
                                        ' Read after the delete, when the working set holds
                                        ' nothing.
                                        shown = Count(f)
                                    End Sub)

        Assert.Equal({1.0, 1.0, 9.0}, kept(0))
        Assert.Equal({1.0, 0.0, 1.0}, moved(0))
        Assert.Equal({9.0, 0.0, 1.0}, moved(1))
        Dim stats = dialogs.Single(Function(d) d.StartsWith("Parameter Statistics:"))
        Assert.Contains("Number of devices in selection: 2", stats)
        ' A sum of 350 with a high of 250 means the two loads are 250 and 100.
        Assert.Contains("Sum of all found parameter values: 350", stats)
        Assert.Contains("High of all found parameter values: 250", stats)
        Assert.Contains("Delete Elements: Delete 2 elements from the model?", dialogs)
        Assert.Null(host.ActiveDocument.GetElement(New ElementId(11)))
        ' The receptacle 21 survives; only the working set is deleted.
        Assert.NotNull(host.ActiveDocument.GetElement(New ElementId(21)))
        Assert.Equal("0 Elements in Filtered Selection", shown)
    End Sub

    ' Without a parameter name, or with nothing in the working set, nothing is written and the form says why.
    <Fact>
    Public Sub NothingWrittenWithoutParameterOrElements()
        Dim host = OpenPlant()
        Dim dialogs = RunForm(host, Sub(f)
                                        If f.Name <> "ParameterXfmrForm" Then Return
                                        Lights(f)
                                        ' An empty parameter name gives the "Specify Parameter"
                                        ' dialog.
                                        SetParameter(f, "", "X")
                                        ' The Spaces preset leaves nothing in the working set, so
                                        ' the second run gives the "No elements selected" dialog.
                                        C(Of ComboBox)(f, "PresetsComboBox").SelectedItem = "Spaces"
                                        SetParameter(f, "Comments", "X")
                                    End Sub)

        ' Exactly these three dialogs, in this order, were shown.
        Assert.Equal({"Model Manager / Parameter Transformer", "Specify Parameter: Please specify a parameter to modify.",
                      "Select Elements for Modify: No elements selected for modifying." & vbCrLf & vbCrLf & "Select elements in Revit or use the 'Filter' tab to create a selection set."}, dialogs)
        ' Neither run wrote anything to the lights' Comments.
        Assert.Equal({"", ""}, Values(host, "Comments"))
    End Sub

    ' Current View scope leaves out the lights, whose category the view hides; the pseudo-properties
    ' Circuit.Load Name and Circuit.Rating write to the receptacles' circuit.
    <Fact>
    Public Sub CurrentViewScopeAndCircuitPseudoProperties()
        ' Adds a panel 40 and a circuit 41 feeding receptacles 21 and 22, with Load Name "Spare"
        ' and Rating 15.
        Dim host = OpenPlant(Model.Replace("</Model>", "<Element id=""40"" class=""FamilyInstance"" category=""OST_ElectricalEquipment"" name=""LP1""><Location point=""0 9 4""/></Element>" &
                                           "<Element id=""41"" class=""ElectricalSystem"" category=""OST_ElectricalCircuit"" name=""1"" panel=""40"" elements=""21 22""><Parameter name=""Load Name"">Spare</Parameter>" &
                                           "<Parameter name=""Rating"" storage=""Double"">15</Parameter></Element></Model>"))
        Dim doc = host.ActiveDocument
        ' Hiding a category changes the model, so it needs an open transaction; it is committed
        ' before the form runs so the Current View scope sees it.
        Using t As New Transaction(doc, "Hide lights")
            t.Start()
            doc.ActiveView.SetCategoryHidden(New ElementId(BuiltInCategory.OST_LightingFixtures), True)
            t.Commit()
        End Using
        Dim shown As String = ""
        RunForm(host, Sub(f)
                          If f.Name <> "ParameterXfmrForm" Then Return
                          Check(f, "RadioButton_CurrentView")
                          UseCategories(f, "Lighting Fixtures", "Electrical Fixtures")
                          ' 2 is the two receptacles only, because the lights' category is hidden.
                          shown = Count(f)
                          ' The tab is switched here and not through Lights, since Lights would
                          ' also pick the Lighting Fixtures preset and replace this working set.
                          Dim tabs = C(Of TabControl)(f, "TabControl1")
                          tabs.SelectedTab = tabs.TabPages.Cast(Of TabPage).Single(Function(p) p.Text = "MODIFY")
                          SetParameter(f, "Comments", "In view")
                          SetParameter(f, "Circuit.Load Name", "Receptacles")
                          SetParameter(f, "Circuit.Rating", "20")
                      End Sub)

        Assert.Equal("2 Elements in Filtered Selection", shown)
        ' The receptacles 21 and 22 get the value; the hidden lights 11 and 12 keep empty
        ' Comments.
        Assert.Equal({"In view", "In view", "", ""}, {Mark(host, 21, "Comments"), Mark(host, 22, "Comments"), Mark(host, 11, "Comments"), Mark(host, 12, "Comments")})
        Dim circuit = DirectCast(doc.GetElement(New ElementId(41)), Autodesk.Revit.DB.Electrical.ElectricalSystem)
        Assert.Equal("Receptacles", circuit.LoadName)
        ' The rating written to the circuit moves it from 15 to 20.
        Assert.Equal(20.0, circuit.Rating)
    End Sub

    Private Shared Function PointOf(host As RevitHost.HostSession, id As Integer) As Double()
        ' DirectCast throws when the element's location is not a point.
        Dim p = DirectCast(host.ActiveDocument.GetElement(New ElementId(id)).Location, LocationPoint).Point
        ' Each coordinate is rounded to six places so exact array equality holds after
        ' floating-point moves.
        Return {Math.Round(p.X, 6), Math.Round(p.Y, 6), Math.Round(p.Z, 6)}
    End Function

End Class
