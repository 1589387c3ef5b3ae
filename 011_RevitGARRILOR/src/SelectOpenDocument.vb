Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

''' <summary>
''' Asks which open document (the model or a loaded link) to work in, then runs the caller's mode: "Up" and
''' "Down" move each selected element to the nearest surface above or below it, "MoveClosestWall" to the
''' nearest wall in plan, by ray casting in that document's 3D view (found as RayTraceElementCreator finds
''' it); "RoomTag" tags that document's rooms in the active view with the RoomTagOptions chosen.
''' </summary>
Public Class SelectOpenDocument

    Private RevitData As ExternalCommandData
    Private Mode As String
    Private MyDoc As Document

    Sub New(ByVal ReceivedRevitData As ExternalCommandData, ByVal ReceivedMode As String)
        Me.InitializeComponent()
        RevitData = ReceivedRevitData
        Mode = ReceivedMode
        MyDoc = RevitData.Application.ActiveUIDocument.Document
        For Each aDoc As Document In RevitData.Application.Application.Documents
            DocumentListBox.Items.Add(System.IO.Path.GetFileName(aDoc.PathName))
        Next
        If DocumentListBox.Items.Count > 0 Then
            DocumentListBox.SelectedIndex = 0
        End If
    End Sub

    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub

    Private Sub OKButton_Click(sender As Object, e As EventArgs) Handles OKButton.Click
        Dim SelectedDoc As Document = RayCastDocuments.DocumentFromFileName(RevitData, DocumentListBox.Text)
        If SelectedDoc Is Nothing Then
            MsgBox("A Revit document must be selected before continuing.", , "Select document")
            Exit Sub
        End If
        Me.Close()
        If Mode = "RoomTag" Then
            TagRooms(SelectedDoc)
        Else
            MoveToNearestSurface(SelectedDoc)
        End If
    End Sub

    ''' <summary>
    ''' Casts a ray from each selected element's point (up, down, or the four plan directions for the wall
    ''' move) and moves the element by the distance to the nearest hit, in height only or in plan only. The
    ''' selected elements are no surface to themselves; the wall move takes walls only.
    ''' </summary>
    Private Sub MoveToNearestSurface(ByVal SurfaceDoc As Document)
        Dim SurfaceView As View3D = RayCastDocuments.Find3DView(SurfaceDoc)
        If SurfaceView Is Nothing Then
            MsgBox("Unable to find a 3D view in the file " & SurfaceDoc.PathName & ".  Create a default 3D view containing '{3D' in its name with all elements visible and try again.", , "Default 3D view missing")
            Exit Sub
        End If
        Dim SelectedIDs As ICollection(Of ElementId) = RevitData.Application.ActiveUIDocument.Selection.GetElementIds
        If SelectedIDs.Count = 0 Then
            MsgBox("Select the elements to move first.", , "Ray Cast Move")
            Exit Sub
        End If
        Dim Directions() As XYZ
        If Mode = "Up" Then
            Directions = {XYZ.BasisZ}
        ElseIf Mode = "Down" Then
            Directions = {-XYZ.BasisZ}
        Else
            Directions = {XYZ.BasisX, -XYZ.BasisX, XYZ.BasisY, -XYZ.BasisY}
        End If
        ' Element points are in this model's coordinates, the 3D view in the chosen document's.
        Dim LinkOffset As XYZ = RayCastDocuments.LinkOrigin(MyDoc, SurfaceDoc)
        Dim NotMoved As Integer = 0
        Dim MyTransaction As New Transaction(MyDoc, "Ray Cast Move")
        MyTransaction.Start()
        For Each TempID As ElementId In SelectedIDs
            Dim TempLocation As LocationPoint = TryCast(MyDoc.GetElement(TempID).Location, LocationPoint)
            If TempLocation Is Nothing Then
                NotMoved += 1
                Continue For
            End If
            Dim RayOrigin As XYZ = TempLocation.Point - LinkOffset
            Dim NearestHit As ReferenceWithContext = Nothing
            For Each RayDirection As XYZ In Directions
                For Each Hit As ReferenceWithContext In New ReferenceIntersector(SurfaceView).Find(RayOrigin, RayDirection)
                    Dim HitElement As Element = SurfaceDoc.GetElement(Hit.GetReference.ElementId)
                    If SurfaceDoc Is MyDoc AndAlso SelectedIDs.Contains(HitElement.Id) Then Continue For
                    If Mode = "MoveClosestWall" AndAlso (HitElement.Category Is Nothing OrElse HitElement.Category.Id.IntegerValue <> BuiltInCategory.OST_Walls) Then Continue For
                    ' Hits come nearest first.
                    If NearestHit Is Nothing OrElse Hit.Proximity < NearestHit.Proximity Then NearestHit = Hit
                    Exit For
                Next
            Next
            If NearestHit Is Nothing Then
                NotMoved += 1
                Continue For
            End If
            Dim HitPoint As XYZ = NearestHit.GetReference.GlobalPoint
            Dim Translation As XYZ
            If Mode = "MoveClosestWall" Then
                Translation = New XYZ(HitPoint.X - RayOrigin.X, HitPoint.Y - RayOrigin.Y, 0)
            Else
                Translation = New XYZ(0, 0, HitPoint.Z - RayOrigin.Z)
            End If
            Try
                ElementTransformUtils.MoveElement(MyDoc, TempID, Translation)
            Catch ex As Exception
                ' Constraints may keep an element where it is.
                NotMoved += 1
            End Try
        Next
        MyTransaction.Commit()
        If NotMoved > 0 Then
            MsgBox(NotMoved & " of " & SelectedIDs.Count & " elements could not be moved: no surface was found, or the element has no point location or is constrained.", , "Ray Cast Move")
        End If
    End Sub

    ''' <summary>
    ''' Tags, in the active view, the rooms of the chosen document (this model or a link) or this model's spaces,
    ''' as RoomTagOptions sets them: the tag type ("Family: Type"), purging the view's tags of that kind first,
    ''' removing orphaned ones, and leaving out rooms that already have a tag there.
    ''' </summary>
    Private Sub TagRooms(ByVal RoomsDoc As Document)
        Dim opt As New RoomTagOptions
        For Each TempType As Element In New FilteredElementCollector(MyDoc).OfClass(GetType(FamilySymbol)).ToElements
            Dim TempSymbol As FamilySymbol = TryCast(TempType, FamilySymbol)
            If TempSymbol.Category Is Nothing Then Continue For
            If TempSymbol.Category.Id.IntegerValue = BuiltInCategory.OST_RoomTags Then opt.RoomTagTypeComboBox.Items.Add(TempSymbol.Family.Name & ": " & TempSymbol.Name)
            If TempSymbol.Category.Id.IntegerValue = BuiltInCategory.OST_MEPSpaceTags Then opt.SpaceTagTypeComboBox.Items.Add(TempSymbol.Family.Name & ": " & TempSymbol.Name)
        Next
        If opt.RoomTagTypeComboBox.Items.Count > 0 Then opt.RoomTagTypeComboBox.SelectedIndex = 0
        If opt.SpaceTagTypeComboBox.Items.Count > 0 Then opt.SpaceTagTypeComboBox.SelectedIndex = 0
        opt.ListBox_Links.Items.Add(DocumentListBox.Text)
        opt.ListBox_Links.SelectedIndex = 0
        If RoomsDoc Is MyDoc Then opt.TagHostRoomsRadioButton.Checked = True
        opt.ShowDialog()
        If opt.StatusCancel Then Exit Sub
        Dim TagSpaces As Boolean = opt.TagHostSpacesRadioButton.Checked
        Dim Link As RevitLinkInstance = Nothing
        If opt.TagLinkedRoomsRadioButton.Checked Then
            Link = RayCastDocuments.LinkInstance(MyDoc, RoomsDoc)
            If Link Is Nothing Then
                MsgBox("The document " & RoomsDoc.Title & " is not linked into this model.", , "Room Tags")
                Exit Sub
            End If
        Else
            RoomsDoc = MyDoc
        End If
        Dim TagCategory As BuiltInCategory = If(TagSpaces, BuiltInCategory.OST_MEPSpaceTags, BuiltInCategory.OST_RoomTags)
        Dim TagTypeName As String = If(TagSpaces, opt.SpaceTagTypeComboBox.Text, opt.RoomTagTypeComboBox.Text)
        Dim TagType As Element = New FilteredElementCollector(MyDoc).OfCategory(TagCategory).OfClass(GetType(FamilySymbol)).ToElements.FirstOrDefault(Function(t) TryCast(t, FamilySymbol).Family.Name & ": " & t.Name = TagTypeName)
        Dim ThisView As View = MyDoc.ActiveView
        Dim LinkOffset As XYZ = If(Link Is Nothing, XYZ.Zero, Link.GetTransform.Origin)
        Dim Placed As Integer = 0
        Dim MyTransaction As New Transaction(MyDoc, "Room/Space Tagger")
        MyTransaction.Start()
        Dim TagsInView As IList(Of Element) = New FilteredElementCollector(MyDoc, ThisView.Id).OfCategory(TagCategory).WhereElementIsNotElementType.ToElements
        For Each TempTag As Element In TagsInView
            Dim RoomTagCast As Autodesk.Revit.DB.Architecture.RoomTag = TryCast(TempTag, Autodesk.Revit.DB.Architecture.RoomTag)
            Dim SpaceTagCast As Autodesk.Revit.DB.Mechanical.SpaceTag = TryCast(TempTag, Autodesk.Revit.DB.Mechanical.SpaceTag)
            Dim Orphaned As Boolean = (RoomTagCast IsNot Nothing AndAlso RoomTagCast.IsOrphaned) Or (SpaceTagCast IsNot Nothing AndAlso SpaceTagCast.IsOrphaned)
            If opt.PurgeExistingCheckBox.Checked Or (opt.RemoveOrphanedTagsCheckBox.Checked And Orphaned) Then MyDoc.Delete(TempTag.Id)
        Next
        TagsInView = New FilteredElementCollector(MyDoc, ThisView.Id).OfCategory(TagCategory).WhereElementIsNotElementType.ToElements
        For Each TempRoom As Element In New FilteredElementCollector(RoomsDoc).OfCategory(If(TagSpaces, BuiltInCategory.OST_MEPSpaces, BuiltInCategory.OST_Rooms)).ToElements
            Dim RoomLocation As LocationPoint = TryCast(TempRoom.Location, LocationPoint)
            If RoomLocation Is Nothing Then Continue For
            Dim RoomKey As String = If(Link Is Nothing, "", Link.Id.ToString) & ":" & TempRoom.Id.ToString
            If opt.TagAllNotTaggedCheckBox.Checked AndAlso TagsInView.Any(Function(t) TagKey(t) = RoomKey) Then Continue For
            Dim TagPoint As New UV(RoomLocation.Point.X + LinkOffset.X, RoomLocation.Point.Y + LinkOffset.Y)
            Dim NewTag As Element
            Try
                If TagSpaces Then
                    NewTag = MyDoc.Create.NewSpaceTag(TempRoom, TagPoint, ThisView)
                ElseIf Link Is Nothing Then
                    NewTag = MyDoc.Create.NewRoomTag(New LinkElementId(TempRoom.Id), TagPoint, ThisView.Id)
                Else
                    NewTag = MyDoc.Create.NewRoomTag(New LinkElementId(Link.Id, TempRoom.Id), TagPoint, ThisView.Id)
                End If
            Catch ex As Exception
                ' A view that takes no tags leaves the room untagged.
                Continue For
            End Try
            If TagType IsNot Nothing Then NewTag.ChangeTypeId(TagType.Id)
            Placed += 1
        Next
        MyTransaction.Commit()
        MsgBox("Done tagging: " & Placed & " tags placed in view " & ThisView.Name & ".", , "Room Tags")
    End Sub

    ''' <summary>What a tag tags, as "link instance id:id in its model" (no link instance for this model's rooms and spaces).</summary>
    Private Function TagKey(ByVal Tag As Element) As String
        Dim SpaceTagCast As Autodesk.Revit.DB.Mechanical.SpaceTag = TryCast(Tag, Autodesk.Revit.DB.Mechanical.SpaceTag)
        If SpaceTagCast IsNot Nothing Then Return ":" & If(SpaceTagCast.Space Is Nothing, "", SpaceTagCast.Space.Id.ToString)
        Dim Tagged As LinkElementId = TryCast(Tag, Autodesk.Revit.DB.Architecture.RoomTag).TaggedRoomId
        If Tagged.LinkInstanceId = ElementId.InvalidElementId Then Return ":" & Tagged.HostElementId.ToString
        Return Tagged.LinkInstanceId.ToString & ":" & Tagged.LinkedElementId.ToString
    End Function

End Class

''' <summary>What the ray-cast tools share: the open documents by file name, a document's 3D view and a link's origin.</summary>
Friend Module RayCastDocuments

    ''' <summary>The first open document whose file name is the given one (as the document lists show them).</summary>
    Friend Function DocumentFromFileName(ByVal RevitData As ExternalCommandData, ByVal FileName As String) As Document
        If FileName = "" Then Return Nothing
        For Each aDoc As Document In RevitData.Application.Application.Documents
            If System.IO.Path.GetFileName(aDoc.PathName) = FileName Then Return aDoc
        Next
        Return Nothing
    End Function

    ''' <summary>The document's first 3D view (not a template) named with "{3D", else its last 3D view; Nothing when it has none.</summary>
    Friend Function Find3DView(ByVal aDoc As Document) As View3D
        Dim Found As View3D = Nothing
        For Each TempView As Element In New FilteredElementCollector(aDoc).OfClass(GetType(View3D)).ToElements
            Dim TempView3D As View3D = TryCast(TempView, View3D)
            If TempView3D Is Nothing OrElse TempView3D.IsTemplate Then Continue For
            Found = TempView3D
            If InStr(Found.Name, "{3D") Then Exit For
        Next
        Return Found
    End Function

    ''' <summary>The host's link instance whose type name occurs in the linked document's path (Nothing for none).</summary>
    Friend Function LinkInstance(ByVal HostDoc As Document, ByVal LinkedDoc As Document) As RevitLinkInstance
        If LinkedDoc Is HostDoc Then Return Nothing
        For Each TempInstance As Element In New FilteredElementCollector(HostDoc).OfCategory(BuiltInCategory.OST_RvtLinks).OfClass(GetType(RevitLinkInstance)).ToElements
            Dim LinkType As Element = HostDoc.GetElement(TempInstance.GetTypeId)
            If LinkType IsNot Nothing AndAlso LinkedDoc.PathName.Contains(LinkType.Name) Then Return TempInstance
        Next
        Return Nothing
    End Function

    ''' <summary>The origin of that link instance; (0,0,0) for the host itself or an unplaced link.</summary>
    Friend Function LinkOrigin(ByVal HostDoc As Document, ByVal LinkedDoc As Document) As XYZ
        Dim Link As RevitLinkInstance = LinkInstance(HostDoc, LinkedDoc)
        Return If(Link Is Nothing, XYZ.Zero, Link.GetTransform.Origin)
    End Function

End Module
