Imports Autodesk.Revit.DB

' TRANSFORM: the working set's locations recalculated (same place with offsets, ray cast by direction or along the
' perimeter) and elements created at them.
Public Class TransformTests
    Inherits FormTests

    Private Shared Function Wall(id As Integer, start As String, [end] As String, min As String, max As String) As String
        Return "<Element id=""" & id & """ class=""Wall"" category=""OST_Walls"" name=""Wall"" level=""1""><Location start=""" & start & """ end=""" & [end] & """/>" &
            "<BoundingBox min=""" & min & """ max=""" & max & """/></Element>"
    End Function

    ''' <summary>A 20 x 10 ft space (walls, floor, ceiling, a {3D} view) holding a receptacle 51 at (10, 5, 1.5).</summary>
    Private Shared ReadOnly Room As String = Model.Replace("</Model>",
        "<Element id=""5"" class=""View3D"" category=""OST_Views"" name=""{3D}""/>" &
        Wall(40, "-0.5 -0.25 0", "20.5 -0.25 0", "-0.5 -0.5 0", "20.5 0 10") & Wall(41, "-0.5 10.25 0", "20.5 10.25 0", "-0.5 10 0", "20.5 10.5 10") &
        Wall(42, "-0.25 0 0", "-0.25 10 0", "-0.5 0 0", "0 10 10") & Wall(43, "20.25 0 0", "20.25 10 0", "20 0 0", "20.5 10 10") &
        "<Element id=""44"" class=""Floor"" category=""OST_Floors"" name=""Floor"" level=""1""><BoundingBox min=""-0.5 -0.5 -1"" max=""20.5 10.5 0""/></Element>" &
        "<Element id=""45"" class=""Ceiling"" category=""OST_Ceilings"" name=""Ceiling"" level=""1""><BoundingBox min=""0 0 9"" max=""20 10 9.5""/></Element>" &
        "<Element id=""46"" class=""Space"" category=""OST_MEPSpaces"" name=""Space"" level=""1""><Location point=""10 5 0""/><BoundingBox min=""0 0 0"" max=""20 10 9""/></Element>" &
        "<Element id=""51"" class=""FamilyInstance"" category=""OST_ElectricalFixtures"" name=""x"" type=""20"" level=""1""><Location point=""10 5 1.5""/></Element></Model>")

    ''' <summary>The points of the receptacles made (ids past the model's).</summary>
    Private Shared Function Made(host As RevitHost.HostSession) As List(Of String)
        Return New FilteredElementCollector(host.ActiveDocument).OfCategory(BuiltInCategory.OST_ElectricalFixtures).OfClass(GetType(FamilyInstance)).ToElements().
            Where(Function(e) e.Id.IntegerValue > 51).Select(Function(e) DirectCast(e.Location, LocationPoint).Point.ToString()).OrderBy(Function(s) s).ToList()
    End Function

    Private Shared Function Points(ParamArray xyz As Double()()) As List(Of String)
        Return xyz.Select(Function(p) New XYZ(p(0), p(1), p(2)).ToString()).OrderBy(Function(s) s).ToList()
    End Function

    ''' <summary>The receptacle 51 as the working set on the TRANSFORM tab, creating receptacles of type Duplex.</summary>
    Private Shared Sub OpenTransform(f As Form, host As RevitHost.HostSession)
        host.SelectElements({New ElementId(51)})
        UseCategories(f, "Electrical Fixtures")
        Check(f, "RadioButton_selecteditemsonly")
        C(Of TabControl)(f, "TabControl1").SelectedTab = C(Of TabPage)(f, "TabPage5")
        C(Of ComboBox)(f, "ComboBoxCategory").SelectedItem = "Electrical Fixtures"
    End Sub

    ' Along the space's perimeter every 6 ft (corners left out), walked at the floor the source stands over, on the walls.
    <Fact>
    Public Sub PerimeterLocationsCreateElementsOnTheWalls()
        Dim host = OpenPlant(Room)
        Dim located As Integer
        Dim dialogs = RunForm(host, Sub(f)
                                        If f.Name <> "ParameterXfmrForm" Then Return
                                        OpenTransform(f, host)
                                        Check(f, "RadioButtonRayCast")
                                        Check(f, "RadioButtonPerimeter")
                                        C(Of TextBox)(f, "TextBoxDeviceSpacing").Text = "6"
                                        Click(f, "ButtonRecalcLocations")
                                        located = C(Of DataGridView)(f, "DataGridViewLocations").Rows.Count
                                        Click(f, "ButtonCreateAtLocations")
                                    End Sub)
        Assert.Equal(8, located)
        Assert.Equal(Points({6, 0, 0}, {12, 0, 0}, {18, 0, 0}, {20, 4, 0}, {14, 10, 0}, {8, 10, 0}, {2, 10, 0}, {0, 6, 0}), Made(host))
    End Sub

    ' In the same place moved by the offsets (inches; relative to the source's facing, so X runs along -Y for an
    ' unrotated source); the source deleted once the new element is made.
    <Fact>
    Public Sub SamePlaceWithOffsetsReplacesTheSource()
        Dim host = OpenPlant(Room)
        Dim located As String = ""
        RunForm(host, Sub(f)
                          If f.Name <> "ParameterXfmrForm" Then Return
                          OpenTransform(f, host)
                          Check(f, "RadioButtonSamePlace")
                          C(Of TextBox)(f, "TextBoxXOffset").Text = "24"
                          C(Of TextBox)(f, "TextBoxZOffset").Text = "6"
                          Check(f, "CheckBoxDeleteSourceElements")
                          Click(f, "ButtonRecalcLocations")
                          located = Convert.ToString(C(Of DataGridView)(f, "DataGridViewLocations").Rows(0).Cells(2).Value)
                          Click(f, "ButtonCreateAtLocations")
                      End Sub)
        Assert.Equal(New XYZ(10, 3, 2).ToString(), located)
        Assert.Equal(Points({10, 3, 2}), Made(host))
        Assert.Null(host.ActiveDocument.GetElement(New ElementId(51)))
    End Sub

    ' Ray cast in the checked directions (all four by default) from the source to the walls.
    <Fact>
    Public Sub DirectionalRaysPlaceOnTheWallsAround()
        Dim host = OpenPlant(Room)
        RunForm(host, Sub(f)
                          If f.Name <> "ParameterXfmrForm" Then Return
                          OpenTransform(f, host)
                          Check(f, "RadioButtonRayCast")
                          Check(f, "RadioButtonDirection")
                          Click(f, "ButtonRecalcLocations")
                          Click(f, "ButtonCreateAtLocations")
                      End Sub)
        Assert.Equal(Points({20, 5, 1.5}, {0, 5, 1.5}, {10, 10, 1.5}, {10, 0, 1.5}), Made(host))
    End Sub

End Class
