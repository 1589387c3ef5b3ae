Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

' Create3DViews (its six ribbon modes) and ShowSelection, on the plan of Level 1.
Public Class ViewTests

    Private Shared Function Views(doc As Document) As List(Of View3D)
        Return New FilteredElementCollector(doc).OfClass(GetType(View3D)).Cast(Of View3D)().ToList()
    End Function

    Private Shared Function Box(view As View3D) As String
        Dim b = view.GetSectionBox()
        Dim mn = b.Transform.OfPoint(b.Min), mx = b.Transform.OfPoint(b.Max)
        Return String.Join(" ", {mn.X, mn.Y, mn.Z, mx.X, mx.Y, mx.Z}.Select(Function(d) Math.Round(d, 6).ToString(Globalization.CultureInfo.InvariantCulture)))
    End Function

    ' The level modes box what the plan shows (10 ft around both elements) from the level up: to the next
    ' level, half a foot under it (LevelOnly), or from 7.5 ft up (Ceiling); the other modes box the selected
    ' elements or the picked region between the plan's view-range planes (0 and 7.5 ft on Level 1).
    <Theory>
    <InlineData("UpdateCreate3DViews", "Level 1_Section Box_|-9.5 -8.5 0 52 41 10,Level 2_Section Box_|-9.5 -8.5 10 52 41 22")>
    <InlineData("UpdateCreate3DViewsLevelOnly", "Level 1_Section Box_|-9.5 -8.5 0 52 41 9.5")>
    <InlineData("UpdateCreate3DViewsCeiling", "Level 1_RCP Section Box_|-9.5 -8.5 7.5 52 41 9.5")>
    <InlineData("UpdateCreate3DViewsSelectedItems", "Custom_Section Box_|0.5 1.5 0 42 31 13")>
    <InlineData("UpdateCreate3DViewsDrawBox", "Custom_Section Box_|5 4 0 20 15 7.5")>
    <InlineData("UpdateCreate3DViewsDrawBoxShowCutPlane", "Custom_Section Box_|5 4 0 20 15 7.5")>
    Public Sub EachModeMakesIsometricViewsWithTheirSectionBoxes(command As String, expected As String)
        Dim host = OpenModel(ModelXml())
        host.SelectElements({New ElementId(11), New ElementId(12)})
        host.PickAnswers.Enqueue(New XYZ(20, 4, 0))
        host.PickAnswers.Enqueue(New XYZ(5, 15, 0))

        Dim dialogs = Answering(Sub() Run(host, command))

        Dim doc = host.ActiveDocument
        Assert.Equal(New String() {}, dialogs)
        Assert.Equal(expected.Split(","c).Select(Function(v) v.Replace("|", User & "|")), Views(doc).Select(Function(v) v.Name & "|" & Box(v)))
        Assert.Same(Views(doc).Last(), doc.ActiveView)
        Assert.All(Views(doc), Sub(v) Assert.Equal(DisplayStyle.ShadingWithEdges, v.DisplayStyle))
        If command.Contains("DrawBox") Then Assert.NotNull(Views(doc).Single().SketchPlane)
    End Sub

    ' Back on the plan, a user's view of the same name is made again, not doubled; another user's stays.
    <Fact>
    Public Sub RunningAgainReplacesTheUsersOwnView()
        Dim host = OpenModel(ModelXml("<Element id=""20"" class=""View3D"" category=""OST_Views"" name=""Level 1_Section Box_someone"" type=""4""/>"))
        Dim dialogs = Answering(Sub() Run(host, "UpdateCreate3DViewsLevelOnly"))
        Dim first = Views(host.ActiveDocument).Last().Id
        host.UIApplication.ActiveUIDocument.ActiveView = host.ActiveDocument.GetElement(New ElementId(3))

        dialogs.AddRange(Answering(Sub() Run(host, "UpdateCreate3DViewsLevelOnly")))

        Assert.Equal(New String() {}, dialogs)
        Assert.Equal({"Level 1_Section Box_someone", "Level 1_Section Box_" & User}, Views(host.ActiveDocument).Select(Function(v) v.Name))
        Assert.NotEqual(first, Views(host.ActiveDocument).Last().Id)
    End Sub

    ' Outside a plan, and with no selection in SelectedItems mode, the user is told and nothing is made.
    <Fact>
    Public Sub NoPlanOrNoSelectionMakesNoView()
        Dim host = OpenModel(ModelXml("<Element id=""5"" class=""ViewSection"" category=""OST_Views"" name=""Section 1""/>").Replace("activeView=""3""", "activeView=""5"""))
        Dim planDialogs = Answering(Sub() Run(host, "UpdateCreate3DViews"))
        host.UIApplication.ActiveUIDocument.ActiveView = host.ActiveDocument.GetElement(New ElementId(3))
        Dim selectionDialogs = Answering(Sub() Run(host, "UpdateCreate3DViewsSelectedItems"))

        Assert.Equal({"Activate Compatible View: Please activate a floor plan view to use this tool."}, planDialogs)
        Assert.Equal({"3D View Creator: Select elements first."}, selectionDialogs)
        Assert.Empty(Views(host.ActiveDocument))
    End Sub

    <Fact>
    Public Sub ShowSelectionZoomsToTheSelectionOrSaysThereIsNone()
        Dim host = OpenModel(ModelXml())
        Dim none = Answering(Sub() Run(host, "UpdateShowSelection"))
        host.SelectElements({New ElementId(12)})

        Dim shown = Answering(Sub() Run(host, "UpdateShowSelection"))

        Assert.Equal({"Select Elements: No elements selected."}, none)
        Assert.Empty(shown)
        Assert.Equal({New ElementId(12)}, host.ShownElementIds)
    End Sub

End Class
