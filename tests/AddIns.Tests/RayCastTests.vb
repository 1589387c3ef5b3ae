Imports Autodesk.Revit.DB

' The ray-cast and space tools, on a room of four walls 0.5 ft thick (20 x 10 ft inside, from the origin),
' a floor, a ceiling from 9 ft and a space, seen in a 3D view "{3D}"; the receptacle (11) stands at (1, 2, 0).
' The linked model "Shell" is placed 5 ft east: two windows in the room's south and east walls and two rooms.
Public Class RayCastTests

    Private Shared Function Wall(id As Integer, start As String, [end] As String, min As String, max As String) As String
        Return "<Element id=""" & id & """ class=""Wall"" category=""OST_Walls"" name=""Wall"" level=""1""><Location start=""" & start & """ end=""" & [end] & """/>" &
            "<BoundingBox min=""" & min & """ max=""" & max & """/></Element>"
    End Function

    Private Shared ReadOnly Room As String =
        "<Element id=""5"" class=""View3D"" category=""OST_Views"" name=""{3D}""/>" &
        Wall(20, "-0.5 -0.25 0", "20.5 -0.25 0", "-0.5 -0.5 0", "20.5 0 10") & Wall(21, "-0.5 10.25 0", "20.5 10.25 0", "-0.5 10 0", "20.5 10.5 10") &
        Wall(22, "-0.25 0 0", "-0.25 10 0", "-0.5 0 0", "0 10 10") & Wall(23, "20.25 0 0", "20.25 10 0", "20 0 0", "20.5 10 10") &
        "<Element id=""24"" class=""Floor"" category=""OST_Floors"" name=""Floor"" level=""1""><BoundingBox min=""-0.5 -0.5 -1"" max=""20.5 10.5 0""/></Element>" &
        "<Element id=""25"" class=""Ceiling"" category=""OST_Ceilings"" name=""Ceiling"" level=""1""><BoundingBox min=""0 0 9"" max=""20 10 9.5""/></Element>" &
        "<Element id=""26"" class=""Space"" category=""OST_MEPSpaces"" name=""Space"" level=""1""><Location point=""10 5 0""/><BoundingBox min=""0 0 0"" max=""20 10 9""/>" &
        "<Parameter bip=""ROOM_NUMBER"" name=""Number"">1</Parameter><Parameter name=""HVAC System"">AHU-1</Parameter><Parameter name=""Energy Level ID"">L1</Parameter>" &
        "<Parameter name=""HVAC Mechanical Zone"">Z2</Parameter><Parameter name=""Energy Zone Type"">Perimeter</Parameter><Parameter name=""Energy Order Number"">3</Parameter>" &
        "<Parameter name=""Comments"">East</Parameter></Element>" &
        "<Element id=""30"" class=""FamilySymbol"" category=""OST_Windows"" name=""900x1200"" family=""Fixed""/>" &
        "<Element id=""31"" class=""RoomTagType"" category=""OST_RoomTags"" name=""Standard"" family=""Room Tag""/>"

    ''' <summary>The host model with the room, linked to the model Shell (written beside it).</summary>
    Private Shared Function OpenLinked() As RevitHost.HostSession
        Dim folder = NewFolder()
        Dim shell = Path.Combine(folder, "Shell.xml")
        File.WriteAllText(shell, "<Model title=""Shell""><Element id=""1"" class=""Level"" category=""OST_Levels"" name=""Level 1"" elevation=""0""/>" &
            "<Element id=""2"" class=""FamilySymbol"" category=""OST_Windows"" name=""W1"" family=""Fixed""/>" &
            "<Element id=""3"" class=""FamilyInstance"" category=""OST_Windows"" name=""W1"" type=""2"" level=""1""><Location point=""1 -0.25 3""/></Element>" &
            "<Element id=""4"" class=""FamilyInstance"" category=""OST_Windows"" name=""W1"" type=""2"" level=""1""><Location point=""15.25 5 3""/></Element>" &
            "<Element id=""5"" class=""Room"" category=""OST_Rooms"" name=""Office 101"" level=""1""><Location point=""5 5 0""/><Parameter bip=""ROOM_NUMBER"" name=""Number"">101</Parameter></Element>" &
            "<Element id=""6"" class=""Room"" category=""OST_Rooms"" name=""Lab 102"" level=""1""><Location point=""40 5 0""/><Parameter bip=""ROOM_NUMBER"" name=""Number"">102</Parameter></Element>" &
            "<Element id=""7"" class=""Floor"" category=""OST_Floors"" name=""Slab"" level=""1""><BoundingBox min=""-10 -10 -4"" max=""40 40 -3""/></Element>" &
            "<Element id=""8"" class=""View3D"" category=""OST_Views"" name=""{3D}""/></Model>")
        Return OpenModel(ModelXml(Room & "<Element id=""40"" class=""RevitLinkType"" category=""OST_RvtLinks"" name=""Shell"" path=""" & shell & """/>" &
            "<Element id=""41"" class=""RevitLinkInstance"" category=""OST_RvtLinks"" name=""Shell"" type=""40""><Location point=""5 0 0""/></Element>"))
    End Function

    ''' <summary>The points of the family instances of the category made by the command (ids past the room's).</summary>
    Private Shared Function Made(doc As Document, category As BuiltInCategory) As List(Of String)
        Return New FilteredElementCollector(doc).OfCategory(category).OfClass(GetType(FamilyInstance)).ToElements().
            Where(Function(e) e.Id.IntegerValue > 31).Select(Function(e) DirectCast(e.Location, LocationPoint).Point.ToString()).OrderBy(Function(s) s).ToList()
    End Function

    Private Shared Function Points(ParamArray xyz As Double()()) As List(Of String)
        Return xyz.Select(Function(p) New XYZ(p(0), p(1), p(2)).ToString()).OrderBy(Function(s) s).ToList()
    End Function

    ''' <summary>Answers the tool's form (by its class name): sets the controls, then clicks the button.</summary>
    Private Shared Function Drive(formName As String, button As String, Optional setUp As Action(Of Form) = Nothing) As Action(Of Form)
        Return Sub(f)
                   If f.Name <> formName Then Return
                   If setUp IsNot Nothing Then setUp(f)
                   DirectCast(f.Controls.Find(button, True)(0), Button).PerformClick()
               End Sub
    End Function

    Private Shared Function Control(Of T As Control)(f As Form, name As String) As T
        Return DirectCast(f.Controls.Find(name, True)(0), T)
    End Function

    Private Shared ReadOnly Receptacles As Action(Of Form) = Sub(f) Control(Of ComboBox)(f, "CategoriesComboBox").SelectedItem = "Electrical Fixtures"

    ' Every 6 ft along the perimeter, walked from the wall south of the space, 1.5 ft up, on the walls' faces.
    <Fact>
    Public Sub ElementCreatorPlacesDevicesAlongTheWallsOfEverySpace()
        Dim host = OpenModel(ModelXml(Room))

        Dim dialogs = Answering(Sub() Run(host, "UpdateRaytraceElementCreatorSub"), Drive("RayTraceElementCreator", "SelectDocButton", Receptacles))

        Assert.Equal({"Space Selection: No spaces are selected.  This tool will run on all spaces in the model.", "Ray Cast Element Creator",
                      "Raytrace Element Creator: Done creating elements.  Verify new element locations in a Floor plan View." & vbCrLf & vbCrLf & "Used 3D view named '{3D}' for raytracing."}, dialogs)
        Assert.Equal(Points({6, 0, 1.5}, {12, 0, 1.5}, {18, 0, 1.5}, {20, 4, 1.5}, {14, 10, 1.5}, {8, 10, 1.5}, {2, 10, 1.5}, {0, 6, 1.5}), Made(host.ActiveDocument, BuiltInCategory.OST_ElectricalFixtures))
    End Sub

    ' An empty horizontal offset box moves no point: the devices stand on the walls' faces as with an offset of 0.
    <Fact>
    Public Sub ElementCreatorWithAnEmptyOffsetPlacesDevicesOnTheWalls()
        Dim host = OpenModel(ModelXml(Room))

        Dim dialogs = Answering(Sub() Run(host, "UpdateRaytraceElementCreatorSub"), Drive("RayTraceElementCreator", "SelectDocButton", Sub(f)
                                                                                                                                        Receptacles(f)
                                                                                                                                        Control(Of TextBox)(f, "HorizOffsetBox").Text = ""
                                                                                                                                    End Sub))

        Assert.Equal("Raytrace Element Creator: Done creating elements.  Verify new element locations in a Floor plan View." & vbCrLf & vbCrLf & "Used 3D view named '{3D}' for raytracing.", dialogs.Last())
        Assert.Equal(Points({6, 0, 1.5}, {12, 0, 1.5}, {18, 0, 1.5}, {20, 4, 1.5}, {14, 10, 1.5}, {8, 10, 1.5}, {2, 10, 1.5}, {0, 6, 1.5}), Made(host.ActiveDocument, BuiltInCategory.OST_ElectricalFixtures))
    End Sub

    ' A second space standing in the room without boundaries (not enclosed) gets nothing and is named; the room's space gets its devices.
    <Fact>
    Public Sub ElementCreatorSkipsASpaceThatIsNotEnclosed()
        Dim host = OpenModel(ModelXml(Room & "<Element id=""27"" class=""Space"" category=""OST_MEPSpaces"" name=""Open Space"" level=""1""><Location point=""15 5 0""/></Element>"))

        Dim dialogs = Answering(Sub() Run(host, "UpdateRaytraceElementCreatorSub"), Drive("RayTraceElementCreator", "SelectDocButton", Receptacles))

        Assert.Contains("Space Not Enclosed: Unable to find the boundaries of space Open Space.  Verify that the space is enclosed.", dialogs)
        Assert.Equal("Raytrace Element Creator: Done creating elements.  Verify new element locations in a Floor plan View." & vbCrLf & vbCrLf & "Used 3D view named '{3D}' for raytracing.", dialogs.Last())
        Assert.Equal(Points({6, 0, 1.5}, {12, 0, 1.5}, {18, 0, 1.5}, {20, 4, 1.5}, {14, 10, 1.5}, {8, 10, 1.5}, {2, 10, 1.5}, {0, 6, 1.5}), Made(host.ActiveDocument, BuiltInCategory.OST_ElectricalFixtures))
    End Sub

    ' The spacing is read as a number from the start of its text ("12 ft": 12); directional placement casts one
    ' ray per checked direction from the space's point and places a device on each wall it meets.
    <Fact>
    Public Sub ElementCreatorSpacingTextAndDirectionalPlacement()
        Dim host = OpenModel(ModelXml(Room))
        Answering(Sub() Run(host, "UpdateRaytraceElementCreatorSub"), Drive("RayTraceElementCreator", "SelectDocButton", Sub(f)
                                                                                                                          Receptacles(f)
                                                                                                                          Control(Of TextBox)(f, "TextBoxDeviceSpacing").Text = "12 ft"
                                                                                                                      End Sub))
        Dim perimeter = Made(host.ActiveDocument, BuiltInCategory.OST_ElectricalFixtures)
        host = OpenModel(ModelXml(Room))

        Answering(Sub() Run(host, "UpdateRaytraceElementCreatorSub"), Drive("RayTraceElementCreator", "SelectDocButton", Sub(f)
                                                                                                                          Receptacles(f)
                                                                                                                          Control(Of RadioButton)(f, "RadioButtonDirection").Checked = True
                                                                                                                      End Sub))

        Assert.Equal(Points({12, 0, 1.5}, {20, 4, 1.5}, {14, 10, 1.5}, {2, 10, 1.5}), perimeter)
        Assert.Equal(Points({10, 10, 1.5}, {10, 0, 1.5}, {0, 5, 1.5}, {20, 5, 1.5}), Made(host.ActiveDocument, BuiltInCategory.OST_ElectricalFixtures))
    End Sub

    ' Up to the ceiling, then to the nearest wall (west, 1 ft away), then down to the floor.
    <Fact>
    Public Sub MoveUpToClosestWallAndDownMoveTheSelectionToTheNearestSurface()
        Dim host = OpenModel(ModelXml(Room))
        host.SelectElements({New ElementId(11)})
        Dim seen As New List(Of String)

        For Each move In {"UpdateRaytraceMoveUp", "UpdateRaytraceMoveToClosestWall", "UpdateRaytraceMoveDown"}
            Answering(Sub() Run(host, move), Drive("SelectOpenDocument", "OKButton"))
            seen.Add(PointOf(host.ActiveDocument, 11).ToString())
        Next

        Assert.Equal({New XYZ(1, 2, 9).ToString(), New XYZ(0, 2, 9).ToString(), New XYZ(0, 2, 0).ToString()}, seen)
    End Sub

    ' In a linked model the rays run in the link's coordinates: its slab (3 ft below the link's origin) is met
    ' from the element's point less the link's origin. Without a selection the user is told.
    <Fact>
    Public Sub MoveCastsInTheChosenLinkAndNeedsASelection()
        Dim host = OpenLinked()
        Dim none = Answering(Sub() Run(host, "UpdateRaytraceMoveDown"), Drive("SelectOpenDocument", "OKButton"))
        host.SelectElements({New ElementId(12)})

        Answering(Sub() Run(host, "UpdateRaytraceMoveDown"), Drive("SelectOpenDocument", "OKButton", Sub(f) Control(Of ListBox)(f, "DocumentListBox").SelectedItem = "Shell.xml"))

        Assert.Equal({"Select Document", "Ray Cast Move: Select the elements to move first."}, none)
        Assert.Equal(New XYZ(41, 30, -3).ToString(), PointOf(host.ActiveDocument, 12).ToString())
    End Sub

    ' Each linked window goes into the host's wall it stands in, on the wall's centre line, as the chosen type.
    <Fact>
    Public Sub CopyWindowsPlacesTheLinkedWindowsInTheWallsOfThisModel()
        Dim host = OpenLinked()

        Dim dialogs = Answering(Sub() Run(host, "UpdateRaytraceCopyWindows"), Drive("RaytraceElementCopy", "CopyButton"))

        Dim windows = New FilteredElementCollector(host.ActiveDocument).OfClass(GetType(FamilyInstance)).ToElements().Cast(Of FamilyInstance)().Where(Function(w) w.Id.IntegerValue > 31).ToList()
        Assert.Equal({"Ray Cast Element Copy: Windows", "Ray Cast Element Copy: 2 windows copied from Shell."}, dialogs)
        Assert.Equal(Points({6, -0.25, 3}, {20.25, 5, 3}), Made(host.ActiveDocument, BuiltInCategory.OST_Windows))
        Assert.Equal({"20 900x1200", "23 900x1200"}, windows.Select(Function(w) w.Host.Id.ToString() & " " & w.Symbol.Name).OrderBy(Function(s) s))
    End Sub

    ' A space for each linked room but where a space already stands (the room at the host's space); the
    ' number and name are the room's (the number cut from the name); naming concatenates each space's values.
    <Fact>
    Public Sub SpaceToolsCreateSpacesFromTheLinkedRoomsAndNameThem()
        Dim host = OpenLinked()
        Dim doc = host.ActiveDocument

        Dim dialogs = Answering(Sub() Run(host, "UpdateSpaceAndZoneTools"), Sub(f)
                                                                                If f.Name <> "SpaceAndZoneToolsForm" Then Return
                                                                                Control(Of ListBox)(f, "DocumentListBox").SelectedItem = "Shell.xml"
                                                                                Control(Of Button)(f, "CreateSpacesButton").PerformClick()
                                                                                Control(Of Button)(f, "NameSpacesButton").PerformClick()
                                                                            End Sub)

        Dim spaces = New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_MEPSpaces).ToElements().Cast(Of Autodesk.Revit.DB.Mechanical.Space)().ToList()
        Assert.Equal({"Space And Zone Tools", "Space Creation: Done creating 1 spaces.  Verify spaces in a space schedule.",
                      "Completed.: Completed concatenation of Number = 'HVAC System' + 'Energy Level ID' + 'HVAC Mechanical Zone' + 'Energy Zone Type' + 'Energy Order Number' + 'Comments' for all spaces in the model."}, dialogs)
        Assert.Equal({"Space AHU-1 L1-Z2 Perimeter3 East", "Lab  -  "}, spaces.Select(Function(s) s.Name & " " & s.Number))
        Assert.Equal(New XYZ(45, 5, 0).ToString(), DirectCast(spaces(1).Location, LocationPoint).Point.ToString())
    End Sub

    ' RoomTagger (no ribbon button: a command of the add-ins): each linked room gets a tag in the active view, at
    ' its point in this model; a second run leaves the rooms already tagged alone.
    <Fact>
    Public Sub RoomTaggerTagsTheLinkedRoomsOnceInTheActiveView()
        Dim host = OpenLinked()
        Dim tag = Sub() host.RunCommand(Path.Combine(Root, "build", "2025AddIns.dll"), "Revit.GARRILOR.RoomTagger")
        Dim ok = Sub(f As Form)
                     If f.Name = "SelectOpenDocument" OrElse f.Name = "RoomTagOptions" Then Control(Of Button)(f, "OKButton").PerformClick()
                 End Sub

        Dim first = Answering(tag, ok)
        Dim second = Answering(tag, ok)

        Dim tags = New FilteredElementCollector(host.ActiveDocument).OfClass(GetType(Architecture.RoomTag)).ToElements()
        Assert.Equal({"Select Document", "Room/Space Tag Options", "Room Tags: Done tagging: 2 tags placed in view Level 1."}, first)
        Assert.Equal("Room Tags: Done tagging: 0 tags placed in view Level 1.", second.Last())
        Assert.Equal(Points({10, 5, 0}, {45, 5, 0}), tags.Select(Function(t) DirectCast(t.Location, LocationPoint).Point.ToString()).OrderBy(Function(s) s))
        Assert.All(tags, Sub(t) Assert.Equal("Standard", t.Name))
    End Sub

    ' RoomTagger: closing the tag options window, as Cancel, places no tag.
    <Fact>
    Public Sub RoomTaggerPlacesNoTagWhenTheOptionsWindowIsClosed()
        Dim host = OpenLinked()

        Dim dialogs = Answering(Sub() host.RunCommand(Path.Combine(Root, "build", "2025AddIns.dll"), "Revit.GARRILOR.RoomTagger"),
                                Sub(f)
                                    If f.Name = "SelectOpenDocument" Then Control(Of Button)(f, "OKButton").PerformClick()
                                    If f.Name = "RoomTagOptions" Then f.Close()
                                End Sub)

        Assert.Equal({"Select Document", "Room/Space Tag Options"}, dialogs)
        Assert.Empty(New FilteredElementCollector(host.ActiveDocument).OfClass(GetType(Architecture.RoomTag)).ToElements())
    End Sub

End Class
