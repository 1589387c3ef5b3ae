Imports Autodesk.Revit.DB

' FreeMove: two picked points move the selection in plan.
Public Class MoveTests

    ' A tag of the receptacle, a conduit and a wire beside the receptacle and the light.
    Private Shared ReadOnly More As String =
        "<Element id=""13"" class=""IndependentTag"" category=""OST_ElectricalFixtureTags"" name=""Tag"" view=""3"" tagged=""11""><Location point=""1 3 0""/></Element>" &
        "<Element id=""14"" class=""Conduit"" category=""OST_Conduit"" name=""Conduit""><Location start=""0 0 9"" end=""10 0 9""/></Element>" &
        "<Element id=""15"" class=""Wire"" category=""OST_Wire"" name=""Wire"" view=""3""><Location start=""1 2 0"" end=""5 2 0""/></Element>"

    Private Shared Function Ends(doc As Document, id As Integer) As String
        Dim c = DirectCast(doc.GetElement(New ElementId(id)).Location, LocationCurve).Curve
        Return c.GetEndPoint(0).ToString() & " " & c.GetEndPoint(1).ToString()
    End Function

    ' Only the plan difference of the picks counts; tags and conduits stay where they are.
    <Fact>
    Public Sub TheSelectionButTagsAndConduitsMovesByThePickedDifference()
        Dim host = OpenModel(ModelXml(More))
        Dim doc = host.ActiveDocument
        Dim conduit = Ends(doc, 14)
        host.SelectElements({11, 12, 13, 14, 15}.Select(Function(i) New ElementId(i)))
        host.PickAnswers.Enqueue(New XYZ(0, 0, 5))
        host.PickAnswers.Enqueue(New XYZ(3, 4, 0))

        Dim dialogs = Answering(Sub() Run(host, "UpdateFreeMove"))

        Assert.Equal(New String() {}, dialogs)
        Assert.Equal(New XYZ(4, 6, 0).ToString(), PointOf(doc, 11).ToString())
        Assert.Equal(New XYZ(44, 34, 12).ToString(), PointOf(doc, 12).ToString())
        Assert.Equal(New XYZ(4, 6, 0).ToString() & " " & New XYZ(8, 6, 0).ToString(), Ends(doc, 15))
        Assert.Equal(New XYZ(1, 3, 0).ToString(), PointOf(doc, 13).ToString())
        Assert.Equal(conduit, Ends(doc, 14))
    End Sub

    ' Nothing selected, or a pick cancelled: the user is told and nothing moves.
    <Fact>
    Public Sub NoSelectionOrACancelledPickMovesNothing()
        Dim host = OpenModel(ModelXml())
        Dim none = Answering(Sub() Run(host, "UpdateFreeMove"))
        host.SelectElements({New ElementId(11)})
        host.PickAnswers.Enqueue(New XYZ(0, 0, 0))
        host.PickAnswers.Enqueue(Nothing)

        Dim cancelled = Answering(Sub() Run(host, "UpdateFreeMove"))

        Assert.Equal({"Free Move: Select elements first."}, none)
        Assert.Equal({"User Canceled: User has canceled."}, cancelled)
        Assert.Equal(New XYZ(1, 2, 0).ToString(), PointOf(host.ActiveDocument, 11).ToString())
    End Sub

End Class
