' Tags rooms or MEP spaces in the views selected in the form's grid, using rooms from the host
' model or from linked models. The click handler builds "Family: Type" lists through
' GetFamilyTypeListFromCategory and shows them in a RoomTagOptions dialog. It maps the chosen text
' back to a family symbol, then works inside one transaction over each source document and each
' selected view. Per view it can purge existing or orphaned tags, place a tag at each untagged
' room or space, and delete new tags the view-scoped collector does not return. All changes go
' into the shared document MyDoc.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Mechanical
Imports System.IO
Imports System.IO.MemoryStream
Imports System.Net.Mail
Imports System.Random
Imports System.DirectoryServices.AccountManagement
Imports System.Security.Cryptography
Imports System.Runtime.InteropServices
Imports System.Windows
Imports System.Drawing.Image
Imports System.Drawing.Bitmap
Imports System.Drawing.Graphics

Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Cancel and the tag-type check both return before the transaction is created, so those paths
    ''' leave the model unchanged. Everything after them runs on the UI thread, and DoEvents in the
    ''' view loop keeps the form painting while work is in progress.
    ''' </summary>
    Private Sub ManageViewsTagRoomsButton_Click(sender As Object, e As EventArgs) Handles ManageViewsTagRoomsButton.Click
        Dim tableList As List(Of String) = New List(Of String)
        tableList = GetFamilyTypeListFromCategory(BuiltInCategory.OST_MEPSpaceTags, MyDoc)
        Dim tableList2 As List(Of String) = New List(Of String)
        tableList2 = GetFamilyTypeListFromCategory(BuiltInCategory.OST_RoomTags, MyDoc)
        Dim opt As RoomTagOptions = New RoomTagOptions
        opt.RoomTagTypeComboBox.Items.Clear()
        opt.RoomTagTypeComboBox.Items.AddRange(tableList2.ToArray)
        opt.SpaceTagTypeComboBox.Items.Clear()
        opt.SpaceTagTypeComboBox.Items.AddRange(tableList.ToArray)
        opt.ListBox_Links.Items.Clear()
        ' The dialog offers the same link names as the main form's linked model combo box, with
        ' the current choice preselected, so the user starts from the model already picked there.
        For Each s As String In LinkedModelComboBox.Items
            opt.ListBox_Links.Items.Add(s)
        Next
        opt.ListBox_Links.SelectedItem = LinkedModelComboBox.Text
        ' Each combo box defaults to its first type so the dialog opens with a usable choice. An
        ' empty list leaves that box blank, and the check after the dialog catches that for the
        ' chosen mode.
        If tableList.Count > 0 Then
            opt.SpaceTagTypeComboBox.Text = tableList(0)
        End If
        If tableList2.Count > 0 Then
            opt.RoomTagTypeComboBox.Text = tableList2(0)
        Else
            ' Only a warning is shown here; the dialog still opens, so the user can cancel or
            ' switch to space tagging.
            MsgBox("There are no room tags loaded in this project.  Please load a room tag before continuing.", vbOKOnly, "No Room Tags Loaded")
        End If
        opt.ShowDialog()
        If opt.StatusCancel = True Then
            Return
        End If
        ' A tag type for the chosen mode must be selected before continuing.
        If (opt.TagHostSpacesRadioButton.Checked = False And opt.RoomTagTypeComboBox.Text = "") Or (opt.TagHostSpacesRadioButton.Checked = True And opt.SpaceTagTypeComboBox.Text = "") Then
            MsgBox("Please select a tag type.", vbOKOnly, "No Tag Type Selected")
            Return
        End If
        ' Split with a string separator and option 0 (StringSplitOptions.None) cuts at the first
        ' ": ". For example, "Tag A: Type 1" yields family "Tag A" and type "Type 1". The text
        ' must contain the separator, because index 1 is read without a check.
        Dim spacer = {": "}
        Dim Fam_Type() As String
        If opt.TagHostSpacesRadioButton.Checked Then
            Fam_Type = opt.SpaceTagTypeComboBox.Text.Split(spacer, 0)
        Else
            Fam_Type = opt.RoomTagTypeComboBox.Text.Split(spacer, 0)
        End If
        Dim FamilyName As String = Fam_Type(0)
        Dim TypeName As String = Fam_Type(1).Trim

        Dim ThisCollector As FilteredElementCollector
        If opt.TagHostSpacesRadioButton.Checked = True Then
            ThisCollector = New FilteredElementCollector(MyDoc).OfCategory(BuiltInCategory.OST_MEPSpaceTags)
        Else
            ThisCollector = New FilteredElementCollector(MyDoc).OfCategory(BuiltInCategory.OST_RoomTags)
        End If
        ' The class filter keeps only family symbols (tag types), not placed tag instances, so
        ' every element in the loop below can be read as a FamilySymbol.
        Dim CollectorFilter As ElementClassFilter = New ElementClassFilter(GetType(FamilySymbol))
        Dim ElementsList = ThisCollector.WherePasses(CollectorFilter).ToElements
        Dim RoomTagFamilyType As Element = Nothing
        ' The first symbol whose family name matches is kept as a fallback, and an exact
        ' family-and-type match replaces it and ends the search. For example, family "F" with
        ' types "A" and "B" and the choice "F: B" sets A and then B. If the choice is "F: C", type
        ' A is used. With no family match, RoomTagFamilyType stays Nothing and new tags keep their
        ' default type.
        For Each element As Element In ElementsList
            Try
                Dim fs As FamilySymbol = TryCast(element, FamilySymbol)

                Dim FamStr As String = fs.Family.Name
                If FamStr = FamilyName And RoomTagFamilyType Is Nothing Then
                    RoomTagFamilyType = element
                End If
                If FamStr = FamilyName And element.Name = TypeName Then
                    RoomTagFamilyType = element
                    Exit For
                End If
            Catch ex As Exception
                ' A failure on one symbol is reported and the loop moves on to the next one
                ' instead of aborting the lookup.
                MsgBox("Error 4:  " & ex.Message.ToString)
            End Try
        Next

        ' All deletions and new tags in every view and link go into this single transaction, which
        ' is committed at the end. The button is disabled first so a second click, which DoEvents
        ' could otherwise process, cannot start another run while this one is open.
        Dim TagTransaction As Autodesk.Revit.DB.Transaction = New Autodesk.Revit.DB.Transaction(MyDoc, "Room/Space Tagger")
        ManageViewsTagRoomsButton.Enabled = False
        TagTransaction.Start()
        Dim NumberOfTagsPlaced As Integer = 0
        Try
            Dim ViewsToPurge As List(Of ElementId) = New List(Of ElementId)
            ViewsToPurge.Clear()
            ' In either host mode the user's link selection is dropped and replaced by the single
            ' entry "CurrentDocument". The outer loop then runs exactly once against the host.
            If opt.TagHostRoomsRadioButton.Checked = True Or opt.TagHostSpacesRadioButton.Checked = True Then
                opt.ListBox_Links.SelectedItems.Clear()
                opt.ListBox_Links.Items.Add("CurrentDocument")
                opt.ListBox_Links.SelectedItem = "CurrentDocument"
            End If
            For Each LinkedModel As String In opt.ListBox_Links.SelectedItems
                Dim LinkInstance As RevitLinkInstance
                Dim MyDocument As Document = GetDocumentFromDocumentName(LinkedModel)
                ' Finds the link instance in the host whose document matches this entry.
                ' Worksharing central GUIDs are compared first, with titles too when the GUID is
                ' empty, and titles alone if reading or comparing the GUID throws. LinkInstance stays
                ' Nothing when no link matches.
                Dim collector As FilteredElementCollector = New FilteredElementCollector(MyDoc)
                Dim links As IList(Of Element) = collector.OfCategory(BuiltInCategory.OST_RvtLinks).OfClass(GetType(RevitLinkInstance)).ToElements
                For Each element As Element In links
                    Try
                        Dim revitlink As RevitLinkInstance = TryCast(element, RevitLinkInstance)
                        If revitlink IsNot Nothing Then
                            Dim DocNow As Document = revitlink.GetLinkDocument()
                            If DocNow IsNot Nothing Then
                                Try
                                    ' When neither document is workshared, both GUIDs equal
                                    ' Guid.Empty and the first test passes. The title comparison
                                    ' then decides the match, so two unrelated non-workshared
                                    ' files do not match unless their titles are equal.
                                    If DocNow.WorksharingCentralGUID = MyDocument.WorksharingCentralGUID AndAlso (DocNow.WorksharingCentralGUID <> System.Guid.Empty OrElse DocNow.Title = MyDocument.Title) Then
                                        LinkInstance = revitlink
                                        Exit For
                                    End If
                                Catch ex As Exception
                                    If DocNow.Title = MyDocument.Title Then
                                        LinkInstance = revitlink
                                        Exit For
                                    End If
                                End Try
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                Next

                ' This transform and translation point come from the source document. They are
                ' applied to every room or space location below to convert it into host
                ' coordinates before a tag is placed.
                Dim Transform_translation As Transform = GetLinkTransform(MyDocument)
                Dim Transform_translationPoint As XYZ = GetLinkTransformXYZ(MyDocument)
                Dim thisCollector2 As FilteredElementCollector
                ' Host modes collect rooms or spaces from MyDoc. Linked mode collects rooms from
                ' the linked document, and their ids are later paired with LinkInstance to build
                ' linked tag references.
                If opt.TagHostRoomsRadioButton.Checked = True Or opt.TagHostSpacesRadioButton.Checked = True Then
                    thisCollector2 = New FilteredElementCollector(MyDoc)
                Else
                    thisCollector2 = New FilteredElementCollector(MyDocument)
                End If
                Dim CollectorFilterNew As ElementCategoryFilter
                If opt.TagHostSpacesRadioButton.Checked = True Then
                    CollectorFilterNew = New ElementCategoryFilter(BuiltInCategory.OST_MEPSpaces)
                Else
                    CollectorFilterNew = New ElementCategoryFilter(BuiltInCategory.OST_Rooms)
                End If
                Dim ElementsList2 = thisCollector2.WherePasses(CollectorFilterNew).ToElements
                Dim ViewIDsAlreadyCleaned As List(Of ElementId) = New List(Of ElementId)
                ' Selection is by cell, so one row can appear several times. Column 0 of the row
                ' holds the view's element id as text. Empty ids are skipped, and each id is added
                ' only once, so a view is processed once per source document. Text that is not an
                ' integer makes CInt throw, which the outer Catch handles.
                For Each row As System.Windows.Forms.DataGridViewCell In ManageViewsDataGridView.SelectedCells
                    Dim SelectedViewIdString As String = ""
                    SelectedViewIdString = ManageViewsDataGridView.Rows(row.RowIndex).Cells(0).EditedFormattedValue
                    If SelectedViewIdString = "" Then
                        Continue For
                    End If
                    Dim SelectedViewId As ElementId = New ElementId(CInt(SelectedViewIdString))
                    If Not ViewIDsAlreadyCleaned.Contains(SelectedViewId) Then
                        ViewIDsAlreadyCleaned.Add(SelectedViewId)
                    End If
                Next
                ProgressBottomLabel.Text = "Tagging Elements.."
                ' The progress bar is reset for each source document, and its maximum is the
                ' number of distinct selected views.
                ProgressBarBottom.Maximum = ViewIDsAlreadyCleaned.Count
                ProgressBarBottom.Value = 0
                ProgressBottomLabel.Visible = True
                ProgressBarBottom.Visible = True
                ProgressBottomLabel.Refresh()
                For Each ViewId As ElementId In ViewIDsAlreadyCleaned
                    ProgressBarBottom.Value = ProgressBarBottom.Value + 1
                    ProgressBarBottom.Refresh()
                    System.Windows.Forms.Application.DoEvents()
                    ' An id with no element in the host document gives Nothing, and that view is
                    ' skipped.
                    Dim thisView As View = MyDoc.GetElement(ViewId)
                    If thisView Is Nothing Then
                        Continue For
                    Else
                        ' Views of any listed type (3D, schedules, sheets, legends, drafting,
                        ' detail and similar) are skipped. Views whose type is not in this list go
                        ' on to be tagged.
                        If thisView.ViewType = ViewType.Walkthrough = True Or
                            thisView.ViewType = ViewType.Undefined = True Or
                            thisView.ViewType = ViewType.ThreeD = True Or
                            thisView.ViewType = ViewType.SystemBrowser = True Or
                            thisView.ViewType = ViewType.Schedule = True Or
                            thisView.ViewType = ViewType.Report = True Or
                            thisView.ViewType = ViewType.Rendering = True Or
                            thisView.ViewType = ViewType.ProjectBrowser = True Or
                            thisView.ViewType = ViewType.PresureLossReport = True Or
                            thisView.ViewType = ViewType.PanelSchedule = True Or
                            thisView.ViewType = ViewType.LoadsReport = True Or
                            thisView.ViewType = ViewType.Legend = True Or
                            thisView.ViewType = ViewType.Internal = True Or
                            thisView.ViewType = ViewType.DrawingSheet = True Or
                            thisView.ViewType = ViewType.DraftingView = True Or
                            thisView.ViewType = ViewType.Detail = True Or
                            thisView.ViewType = ViewType.CostReport = True Or
                            thisView.ViewType = ViewType.ColumnSchedule = True Then
                            Continue For
                        End If
                    End If
                    ' The collector is scoped to this view, so it returns only tags present in it.
                    ' The tag category follows the chosen mode.
                    Dim ViewCollector As FilteredElementCollector = New FilteredElementCollector(MyDoc, thisView.Id)
                    Dim SpaceTagsInView As IList(Of Element)
                    If opt.TagHostSpacesRadioButton.Checked = True Then
                        SpaceTagsInView = ViewCollector.OfCategory(BuiltInCategory.OST_MEPSpaceTags).ToElements
                    Else
                        SpaceTagsInView = ViewCollector.OfCategory(BuiltInCategory.OST_RoomTags).ToElements
                    End If
                    ' Purging deletes every tag of the mode's category in this view. The list is
                    ' collected again afterwards so later steps do not see the deleted tags.
                    If opt.PurgeExistingCheckBox.Checked = True Then
                        If ViewsToPurge.Contains(thisView.Id) = False Then
                            If opt.TagHostSpacesRadioButton.Checked = True Then
                                For Each tagToDelete As SpaceTag In SpaceTagsInView
                                    MyDoc.Delete(tagToDelete.Id)
                                Next
                            Else
                                For Each tagToDelete As RoomTag In SpaceTagsInView
                                    MyDoc.Delete(tagToDelete.Id)
                                Next
                            End If
                            ViewsToPurge.Add(thisView.Id)
                        End If
                        If opt.TagHostSpacesRadioButton.Checked = True Then
                            SpaceTagsInView = ViewCollector.OfCategory(BuiltInCategory.OST_MEPSpaceTags).ToElements
                        Else
                            SpaceTagsInView = ViewCollector.OfCategory(BuiltInCategory.OST_RoomTags).ToElements
                        End If
                    End If
                    ViewsToPurge.Clear()
                    ' Space tags are removed when orphaned. Room tags are also removed when they
                    ' no longer sit inside their room. After deletion the tag list is collected
                    ' again for the already-tagged test below.
                    If opt.RemoveOrphanedTagsCheckBox.Checked = True Then
                        If ViewsToPurge.Contains(thisView.Id) = False Then
                            If opt.TagHostSpacesRadioButton.Checked = True Then
                                For Each SpaceTag As SpaceTag In SpaceTagsInView
                                    If SpaceTag.IsOrphaned = True Then
                                        MyDoc.Delete(SpaceTag.Id)
                                    End If
                                Next
                            Else
                                For Each RoomTag As RoomTag In SpaceTagsInView
                                    If RoomTag.IsOrphaned = True Or RoomTag.IsInRoom = False Then
                                        MyDoc.Delete(RoomTag.Id)
                                    End If
                                Next
                            End If
                            ViewsToPurge.Add(thisView.Id)
                        End If
                        If opt.TagHostSpacesRadioButton.Checked = True Then
                            SpaceTagsInView = ViewCollector.OfCategory(BuiltInCategory.OST_MEPSpaceTags).ToElements
                        Else
                            SpaceTagsInView = ViewCollector.OfCategory(BuiltInCategory.OST_RoomTags).ToElements
                        End If
                    End If
                    ' These lists hold only the tags created in this view. They are compared at
                    ' the end of the view against what the view collector actually returns.
                    Dim SpaceTagList As List(Of SpaceTag) = New List(Of SpaceTag)
                    SpaceTagList.Clear()
                    Dim RoomTagList As List(Of RoomTag) = New List(Of RoomTag)
                    RoomTagList.Clear()
                    For Each Element As Element In ElementsList2
                        Dim ElementTagged As Boolean = False
                        ' With this option off, ElementTagged stays False, and every room or space
                        ' gets a new tag even if it is already tagged in the view.
                        If opt.TagAllNotTaggedCheckBox.Checked = True Then
                            If opt.TagHostSpacesRadioButton.Checked = True Then
                                ' A space counts as tagged when any tag in the view points to a
                                ' space with the same id. Tags without a space are ignored.
                                For Each SpaceTag As SpaceTag In SpaceTagsInView
                                    If SpaceTag Is Nothing Then
                                        Continue For
                                    Else
                                        Dim ThisSpace As Space = SpaceTag.Space
                                        If ThisSpace Is Nothing Then
                                            Continue For
                                        Else
                                            If ThisSpace.Id = Element.Id Then
                                                ElementTagged = True
                                                Exit For
                                            End If
                                        End If
                                    End If
                                Next
                            Else
                                If opt.TagHostRoomsRadioButton.Checked = True Then
                                    For Each RoomTag As RoomTag In SpaceTagsInView
                                        If RoomTag Is Nothing Then
                                            Continue For
                                        Else
                                            Dim ThisRoom As Room = RoomTag.Room
                                            If ThisRoom Is Nothing Then
                                                Continue For
                                            Else
                                                If ThisRoom.Id = Element.Id Then
                                                    ElementTagged = True
                                                    Exit For
                                                End If
                                            End If
                                        End If
                                    Next
                                Else
                                    If opt.TagLinkedRoomsRadioButton.Checked = True Then
                                        ' A linked room counts as tagged only when a tag refers to
                                        ' this link instance and to this room id and also lies
                                        ' inside the room. The first tag that refers to the room
                                        ' ends the search, so if that tag lies outside the room,
                                        ' the room gets tagged again.
                                        For Each RoomTag As RoomTag In SpaceTagsInView
                                            If RoomTag Is Nothing Then
                                                Continue For
                                            Else
                                                Dim LinkedElementId As LinkElementId = RoomTag.TaggedRoomId
                                                If LinkedElementId Is Nothing Then
                                                Else
                                                    If LinkInstance Is Nothing Then
                                                    Else
                                                        If LinkedElementId.LinkInstanceId = LinkInstance.Id Then
                                                            If LinkedElementId.LinkedElementId = Element.Id Then
                                                                If RoomTag.IsInRoom = True Then
                                                                    ElementTagged = True
                                                                End If
                                                                Exit For
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        Next
                                    End If
                                End If
                            End If
                        End If
                        If ElementTagged = False Then
                            If opt.TagHostSpacesRadioButton.Checked = True Then
                                ' Spaces without a point location, such as unplaced ones, are
                                ' skipped.
                                Dim ThisSpace As Space = TryCast(Element, Space)
                                Dim Location As LocationPoint = TryCast(ThisSpace.Location, LocationPoint)
                                If Location Is Nothing Then
                                    Continue For
                                End If
                                Dim ViewPoint As UV
                                ' The angle is the direction of the transform's X basis in plan.
                                ' The point is offset by the translation and then rotated about
                                ' the transform origin, and Z is dropped because only plan UV is
                                ' passed to the tag. Example: a point at (10,0), a translation of
                                ' (5,5), origin (5,5) and BasisX (0,1) give an angle of 90
                                ' degrees. The point (15,5) is rotated about (5,5) to (5,15).
                                Dim Angle As Double = Math.Atan2(Transform_translation.BasisX.Y, Transform_translation.BasisX.X)
                                Dim AxisPoint As XYZ = Transform_translation.Origin
                                Dim TransformRotate As Transform = Autodesk.Revit.DB.Transform.CreateRotationAtPoint(XYZ.BasisZ, Angle, AxisPoint)
                                Dim NewPointInView As XYZ = New XYZ(Location.Point.X + Transform_translationPoint.X, Location.Point.Y + Transform_translationPoint.Y, 0.0)
                                NewPointInView = TransformRotate.OfPoint(NewPointInView)
                                ViewPoint = New UV(NewPointInView.X, NewPointInView.Y)
                                Dim tg As SpaceTag
                                ' If the API refuses to place a tag in this view, that space is
                                ' skipped and the remaining ones are still tagged.
                                Try
                                    tg = MyDoc.Create.NewSpaceTag(ThisSpace, ViewPoint, thisView)
                                Catch ex As Exception
                                    Continue For
                                End Try
                                If RoomTagFamilyType Is Nothing Then
                                Else
                                    ' The symbol found at the start, which may be a fallback type
                                    ' of the same family, replaces the default tag type.
                                    tg.ChangeTypeId(RoomTagFamilyType.Id)
                                End If
                                SpaceTagList.Add(tg)
                            Else
                                Dim ThisRoom As Room = TryCast(Element, Room)
                                Dim Location As LocationPoint = TryCast(ThisRoom.Location, LocationPoint)
                                If Location Is Nothing Then
                                    Continue For
                                End If
                                ' This uses the same link transform and rotation as the space
                                ' branch, so room tags land at the room's point in host
                                ' coordinates.
                                Dim ViewPoint As UV
                                Dim Angle As Double = Math.Atan2(Transform_translation.BasisX.Y, Transform_translation.BasisX.X)
                                Dim AxisPoint As XYZ = Transform_translation.Origin
                                Dim TransformRotate As Transform = Autodesk.Revit.DB.Transform.CreateRotationAtPoint(XYZ.BasisZ, Angle, AxisPoint)
                                Dim NewPointInView As XYZ = New XYZ(Location.Point.X + Transform_translationPoint.X, Location.Point.Y + Transform_translationPoint.Y, 0.0)
                                NewPointInView = TransformRotate.OfPoint(NewPointInView)
                                ViewPoint = New UV(NewPointInView.X, NewPointInView.Y)
                                Dim NewTagToDeterminCategory As LinkElementId
                                ' A host room is referenced by its own id. A linked room is
                                ' referenced by the link instance plus its id inside the linked
                                ' document, so linked mode needs LinkInstance to have been found.
                                If opt.TagHostRoomsRadioButton.Checked = True Then
                                    NewTagToDeterminCategory = New LinkElementId(ThisRoom.Id)
                                Else
                                    NewTagToDeterminCategory = New LinkElementId(LinkInstance.Id, ThisRoom.Id)
                                End If
                                Dim rr As ElementId = NewTagToDeterminCategory.LinkedElementId
                                Dim ff As ElementId = NewTagToDeterminCategory.HostElementId
                                Dim tg As RoomTag
                                Try
                                    ' Room tags are created from the LinkElementId and the view
                                    ' id, while space tags above take the space and the view
                                    ' object.
                                    tg = MyDoc.Create.NewRoomTag(NewTagToDeterminCategory, ViewPoint, thisView.Id)
                                Catch ex As Exception
                                    Continue For
                                End Try
                                If RoomTagFamilyType Is Nothing Then
                                Else
                                    tg.ChangeTypeId(RoomTagFamilyType.Id)
                                End If
                                RoomTagList.Add(tg)
                            End If
                        End If
                    Next
                    ' The view is collected again after tagging. Any tag created here that this
                    ' view-scoped collector does not return is deleted, so only tags the view
                    ' itself reports are kept.
                    Dim NewViewCollector As FilteredElementCollector = New FilteredElementCollector(MyDoc, thisView.Id)
                    Dim ElementsNotAllowedInView As List(Of Element) = New List(Of Element)
                    ElementsNotAllowedInView.Clear()
                    If opt.TagHostSpacesRadioButton.Checked = True Then
                        Dim spaceTagIdsInView As IList(Of ElementId) = NewViewCollector.OfCategory(BuiltInCategory.OST_MEPSpaceTags).ToElementIds
                        For Each Element As SpaceTag In SpaceTagList
                            If Not spaceTagIdsInView.Contains(Element.Id) Then
                                ElementsNotAllowedInView.Add(Element)
                            End If
                        Next
                    Else
                        Dim roomTagIdsInView As IList(Of ElementId) = NewViewCollector.OfCategory(BuiltInCategory.OST_RoomTags).ToElementIds
                        For Each Element As RoomTag In RoomTagList
                            If Not roomTagIdsInView.Contains(Element.Id) Then
                                ElementsNotAllowedInView.Add(Element)
                            End If
                        Next
                    End If
                    For Each Element As Element In ElementsNotAllowedInView
                        MyDoc.Delete(Element.Id)
                    Next
                Next
            Next
        Catch ex As Exception
            ' Any exception ends all remaining views and links. The transaction is still committed
            ' below, so changes made before the error are kept.
            MsgBox("Error: " & ex.Message,,)
        End Try
        ' The progress UI is reset and the button re-enabled whether or not an error occurred, and
        ' the completion message is shown in both cases.
        ProgressBottomLabel.Text = "Idle..."
        ProgressBarBottom.Value = 0
        ProgressBottomLabel.Visible = False
        ProgressBarBottom.Visible = False
        TagTransaction.Commit()
        ManageViewsTagRoomsButton.Enabled = True
        MsgBox("Done tagging elements in the views selected.",, "Tag All")
    End Sub

    ''' <summary>
    ''' Returns "Family: Type" strings for every element type in the given category of the given
    ''' document. The category filter and the ElementType class filter are combined with a logical
    ''' AND, so placed instances are excluded. An empty list means no types of that category are
    ''' loaded.
    ''' </summary>
    Private Function GetFamilyTypeListFromCategory(ByVal MyBIC As BuiltInCategory, ByVal CurrentDocument As Document) As List(Of String)
        Dim collector As FilteredElementCollector = New FilteredElementCollector(CurrentDocument)
        Dim filter_cat As ElementCategoryFilter = New ElementCategoryFilter(MyBIC)
        Dim filter_class As ElementClassFilter = New ElementClassFilter(GetType(ElementType))
        Dim filter_and As LogicalAndFilter = New LogicalAndFilter(filter_cat, filter_class)
        Dim SelectedCategoryElements As ICollection(Of Element) = collector.WherePasses(filter_and).ToElements()
        Dim TypeList As List(Of String) = New List(Of String)
        Dim MyGeneralTools As New GeneralTools
        For Each element As Element In SelectedCategoryElements
            ' The family and type strings come from GeneralTools and are joined with ": ". That
            ' separator is the one the click handler splits on to recover the two names.
            Dim Nm01 As String = MyGeneralTools.GetFamilyStringFromElement(element, CurrentDocument)
            Dim Nm02 As String = MyGeneralTools.GetTypeStringFromElement(element, CurrentDocument)
            TypeList.Add(Nm01 & ": " & Nm02)
        Next
        Return TypeList
    End Function
End Class
