Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI

''' <summary>
''' Creates spaces, one for each room of this model or of a linked model (on the nearest level of this model,
''' with the room's number and name, as ProjectSetup's room copy makes them), and names the spaces of this
''' model (ConcatenateSpaceParameters).
''' </summary>
Public Class SpaceAndZoneToolsForm

    Private RevitData As ExternalCommandData
    Private MyDoc As Document

    Sub New(ByVal ReceivedRevitData As ExternalCommandData)
        Me.InitializeComponent()
        RevitData = ReceivedRevitData
        MyDoc = RevitData.Application.ActiveUIDocument.Document
        For Each aDoc As Document In RevitData.Application.Application.Documents
            DocumentListBox.Items.Add(System.IO.Path.GetFileName(aDoc.PathName))
        Next
        If DocumentListBox.Items.Count > 0 Then
            DocumentListBox.SelectedIndex = 0
        End If
    End Sub

    Private Sub CloseButton_Click(sender As Object, e As EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub

    Private Sub CreateSpacesButton_Click(sender As Object, e As EventArgs) Handles CreateSpacesButton.Click
        Dim RoomsDoc As Document = RayCastDocuments.DocumentFromFileName(RevitData, DocumentListBox.Text)
        If RoomsDoc Is Nothing Then
            MsgBox("Select the model whose rooms the spaces are made from.", , "Select document")
            Exit Sub
        End If
        Dim LinkOffset As XYZ = RayCastDocuments.LinkOrigin(MyDoc, RoomsDoc)
        Dim Levels As ICollection(Of Element) = New FilteredElementCollector(MyDoc).OfClass(GetType(Level)).ToElements
        Dim ExistingSpaces As ICollection(Of Element) = New FilteredElementCollector(MyDoc).OfCategory(BuiltInCategory.OST_MEPSpaces).ToElements
        Dim Created As Integer = 0
        Dim MyTransaction As New Transaction(MyDoc, "Space Create")
        MyTransaction.Start()
        For Each TempRoom As Element In New FilteredElementCollector(RoomsDoc).OfCategory(BuiltInCategory.OST_Rooms).ToElements
            Dim ThisRoom As Room = TryCast(TempRoom, Room)
            Dim RoomLocation As LocationPoint = TryCast(TempRoom.Location, LocationPoint)
            If ThisRoom Is Nothing OrElse RoomLocation Is Nothing Then Continue For
            ' The level of this model nearest to the room's level moved by the link's origin.
            Dim RoomElevation As Double = If(ThisRoom.Level Is Nothing, RoomLocation.Point.Z, ThisRoom.Level.ProjectElevation) + LinkOffset.Z
            Dim SpaceLevel As Level = Nothing
            For Each TempLevel As Level In Levels
                If SpaceLevel Is Nothing OrElse Math.Abs(TempLevel.ProjectElevation - RoomElevation) < Math.Abs(SpaceLevel.ProjectElevation - RoomElevation) Then SpaceLevel = TempLevel
            Next
            If SpaceLevel Is Nothing Then Exit For
            Dim SpacePoint As New XYZ(RoomLocation.Point.X + LinkOffset.X, RoomLocation.Point.Y + LinkOffset.Y, SpaceLevel.ProjectElevation)
            If CreateSpacesIfDontExistCheckBox.Checked AndAlso ExistingSpaces.Any(Function(s) TryCast(s, Autodesk.Revit.DB.Mechanical.Space).IsPointInSpace(SpacePoint)) Then Continue For
            Dim NewSpace As Autodesk.Revit.DB.Mechanical.Space = MyDoc.Create.NewSpace(SpaceLevel, New UV(SpacePoint.X, SpacePoint.Y))
            NewSpace.Number = ThisRoom.Number
            NewSpace.Name = ThisRoom.Name
            ' A room name that holds the number loses as many characters at its end ("Office 101" -> "Office").
            If InStr(NewSpace.Name, NewSpace.Number) <> 0 Then
                NewSpace.Name = ThisRoom.Name.Substring(0, Len(ThisRoom.Name) - Len(ThisRoom.Number)).Trim
            End If
            Created += 1
        Next
        MyTransaction.Commit()
        MsgBox("Done creating " & Created & " spaces.  Verify spaces in a space schedule.", , "Space Creation")
    End Sub

    Private Sub NameSpacesButton_Click(sender As Object, e As EventArgs) Handles NameSpacesButton.Click
        ' Late bound, as the Bridge starts the tools: the command that names the spaces.
        Dim Namer As Object = GetType(SpaceAndZoneToolsForm).Assembly.CreateInstance("Revit.GARRILOR.ConcatenateSpaceParameters")
        Namer.Execute(RevitData, "", New ElementSet)
    End Sub

End Class
