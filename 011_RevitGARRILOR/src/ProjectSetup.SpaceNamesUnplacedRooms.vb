' Copies room names and numbers from a chosen linked model onto the host model's MEP spaces,
' creates unplaced rooms from a grid of numbers and names, and sends that grid to a workbook for
' editing. The space update runs in one transaction. It first finds the matching link instance's
' transform and phase map. For each space it then takes the space's Room or, when that is empty,
' maps the space location into link coordinates and asks GetRoomFromXYZ for a room. Room creation
' reads the active view's phase and creates one room per nonblank grid row. The workbook export
' clears old rows, writes the grid from row 2 down, saves, and brings the window forward.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Architecture
Imports System.IO
Imports Microsoft.Office.Interop
Imports System.Text.RegularExpressions

Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Walks every link-category element in the host and returns the total transform of the first
    ''' instance whose type name is contained in the linked document's path. With no match it
    ''' returns the identity, so points pass through unchanged. Because the test is Contains, the
    ''' first instance in collector order whose name is a substring of the path wins.
    ''' </summary>
    Private Function GetLinkTransform(MyLink As Document) As Transform
        GetLinkTransform = Transform.Identity
        Dim collector As FilteredElementCollector = New FilteredElementCollector(MyDoc)
        Dim filter As ElementFilter = New ElementCategoryFilter(BuiltInCategory.OST_RvtLinks)
        Dim collection As ICollection(Of Element) = collector.WherePasses(filter).ToElements()
        For Each link As Element In collection
            Dim Instance = TryCast(link, Instance)
            If Not Instance Is Nothing Then
                Dim type As Element = MyDoc.GetElement(link.GetTypeId())
                Dim Name As String = type.Name
                If MyLink.PathName.Contains(Name) Then
                    GetLinkTransform = Instance.GetTotalTransform
                    Exit For
                End If
            End If
        Next
    End Function
    ''' <summary>
    ''' Uses the same search as GetLinkTransform but returns only the origin of the instance's
    ''' GetTransform, so it carries translation and no rotation. With no match it returns (0,0,0).
    ''' </summary>
    Private Function GetLinkTransformXYZ(MyLink As Document) As XYZ
        GetLinkTransformXYZ = New XYZ(0, 0, 0)
        Dim collector As FilteredElementCollector = New FilteredElementCollector(MyDoc)
        Dim filter As ElementFilter = New ElementCategoryFilter(BuiltInCategory.OST_RvtLinks)
        Dim collection As ICollection(Of Element) = collector.WherePasses(filter).ToElements()
        For Each link As Element In collection
            Dim Instance = TryCast(link, Instance)
            If Not Instance Is Nothing Then
                Dim type As Element = MyDoc.GetElement(link.GetTypeId())
                Dim Name As String = type.Name
                If MyLink.PathName.Contains(Name) Then
                    Dim xform = Instance.GetTransform()
                    GetLinkTransformXYZ = New XYZ(xform.Origin.X, xform.Origin.Y, xform.Origin.Z)
                    Exit For
                End If
            End If
        Next
    End Function
    Private Sub UpdateSpaceNamesButton_Click(sender As Object, e As EventArgs) Handles UpdateSpaceNamesButton.Click
        ' An empty combo text returns before any transaction starts, so the model is not touched.
        If LinkedModelComboBox.Text = "" Then
            MsgBox("Select a linked model.", MsgBoxStyle.OkOnly, "No Linked Model Selected")
        Else
            ' Every parameter change below happens inside this one transaction, committed once
            ' after the loop. Per-space exceptions are caught and counted inside the loop, so one
            ' bad space still lets the commit run.
            Dim UpdateSpaceTransaction As Transaction = New Transaction(MyDoc, "Refresh Space Names")
            UpdateSpaceTransaction.Start()

            'Get the linked model from the combo box text
            Dim LinkedModel As Document = GetDocumentFromDocumentName(LinkedModelComboBox.Text)

            'Get the link instance transform
            Dim LinkTransform As Transform = GetLinkTransform(LinkedModel)

            'Create Lists to hold the linked model rooms and phases
            Dim LinkedRooms As List(Of Element) = New List(Of Element)
            ' These rooms feed the last-resort location-point match in GetRoomFromXYZ.
            LinkedRooms = ReturnElementCollectionFromCategory(BuiltInCategory.OST_Rooms, LinkedModel)

            Dim LinkPhases As List(Of Element) = New List(Of Element)
            Dim LinkedModelPhases As New FilteredElementCollector(LinkedModel)
            ' Linked phases, in collector order, are the fallback search order when the mapped
            ' phase yields no room.
            LinkPhases = LinkedModelPhases.OfClass(GetType(Phase)).ToElements()

            'Create a phase map of the link and the phase of the link instance (as referenced in the current document)
            Dim pm As Dictionary(Of ElementId, ElementId) = New Dictionary(Of ElementId, ElementId)
            Dim rvtLnks As DocumentSet = GetLinkedDocuments(MyDoc)
            Dim MyCollector As FilteredElementCollector = New FilteredElementCollector(MyDoc)
            ' Only RevitLinkInstance elements are walked, and each one's loaded document is
            ' compared with the selected linked model.
            Dim rvtCol = MyCollector.OfCategory(BuiltInCategory.OST_RvtLinks).OfClass(GetType(RevitLinkInstance)).ToElements()

            ' An exception from any one instance is swallowed by the outer Catch, so the search
            ' moves on to the next instance.
            For Each rvtLInst As Element In rvtCol
                Try
                    Dim Link As RevitLinkInstance = TryCast(rvtLInst, RevitLinkInstance)
                    If Not Link Is Nothing Then
                        If Link IsNot Nothing Then
                            Dim lDoc As Document = Link.GetLinkDocument()
                            ' An instance whose link is not loaded has no document and is skipped,
                            ' leaving the transform and phase map untouched.
                            If lDoc IsNot Nothing Then
                                Try
                                    ' Links are matched by central model GUID, and also by title
                                    ' when that GUID is empty. If reading it
                                    ' throws, the Catch falls back to comparing document titles.
                                    ' The first matching instance wins and replaces the transform
                                    ' found by GetLinkTransform.
                                    If lDoc.WorksharingCentralGUID = LinkedModel.WorksharingCentralGUID AndAlso (lDoc.WorksharingCentralGUID <> System.Guid.Empty OrElse lDoc.Title = LinkedModel.Title) Then
                                        LinkTransform = Link.GetTotalTransform
                                        Dim rvtLnk As RevitLinkType = TryCast(MyDoc.GetElement(Link.GetTypeId()), RevitLinkType)
                                        ' The map's keys are looked up below with each space's own
                                        ' ROOM_PHASE id, and the value found becomes the phase
                                        ' searched in the linked model. If no instance matches,
                                        ' the map stays empty.
                                        pm = rvtLnk.GetPhaseMap()
                                        Exit For
                                    End If
                                Catch ex As Exception
                                    If lDoc.Title = LinkedModel.Title Then
                                        LinkTransform = Link.GetTotalTransform
                                        Dim rvtLnk As RevitLinkType = TryCast(MyDoc.GetElement(Link.GetTypeId()), RevitLinkType)
                                        pm = rvtLnk.GetPhaseMap()
                                        Exit For
                                    End If
                                End Try
                            End If
                        End If
                    End If
                Catch ex As Exception

                End Try
            Next

            ' The linked document is passed as the source document when the room's name and number
            ' are read.
            Dim CurrentDoc As Document = LinkedModel
            Dim Gen As GeneralTools = New GeneralTools

            Dim MyCollectorSpaces As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_MEPSpaces, MyDoc)
            ' Counts spaces whose update threw. The count is reported in the closing message.
            Dim FailedSpaces As Integer = 0
            For Each MEPSpace As Element In MyCollectorSpaces
                ' Elements that are not Space give Nothing here, so FoundRoom stays False and
                ' nothing is written for them.
                Dim CurrentMEPSpace As Space = TryCast(MEPSpace, Space)

                Try
                    Dim CurrentLinkedRoom As Element = Nothing
                    Dim FoundRoom As Boolean = False
                    If Not CurrentMEPSpace Is Nothing Then
                        Try
                            ' FoundRoom records that Room was read without throwing. Only then is
                            ' the point search tried, so a space whose Room read throws gets no
                            ' fallback.
                            CurrentLinkedRoom = CurrentMEPSpace.Room
                            FoundRoom = True
                        Catch ex As Exception
                            Dim boop As String = ""
                        End Try
                    End If

                    'If we did not find a linked room, then see if we can find another
                    Dim MEPRoomPoint As XYZ = Nothing
                    ' The point search runs only when Room was readable but returned Nothing.
                    If CurrentLinkedRoom Is Nothing And FoundRoom = True Then
                        Dim LinkedPhaseID As ElementId = Nothing

                        ' With an empty map, or a phase missing from it, LinkedPhaseID stays
                        ' Nothing and GetRoomFromXYZ goes straight to trying every linked phase.
                        If pm.Count > 0 Then
                            pm.TryGetValue(MEPSpace.Parameter(BuiltInParameter.ROOM_PHASE).AsElementId, LinkedPhaseID)
                        End If

                        ' A point location is used directly. A curve location falls back to its
                        ' first end point. Any other location leaves MEPRoomPoint Nothing, so no
                        ' search is made.
                        Dim MEPSpacePoint As LocationPoint = TryCast(MEPSpace.Location, LocationPoint)
                        If MEPSpacePoint Is Nothing Then
                            Dim MEPSpaceCurve As LocationCurve = TryCast(MEPSpace.Location, LocationCurve)
                            If MEPSpaceCurve Is Nothing Then
                            Else
                                MEPRoomPoint = New XYZ(MEPSpaceCurve.Curve.GetEndPoint(0).X, MEPSpaceCurve.Curve.GetEndPoint(0).Y, MEPSpaceCurve.Curve.GetEndPoint(0).Z)
                            End If
                        Else
                            MEPRoomPoint = New XYZ(MEPSpacePoint.Point.X, MEPSpacePoint.Point.Y, MEPSpacePoint.Point.Z)
                        End If

                        ' XYZ.Zero is passed as the offset because the point is already in link
                        ' coordinates, so GetRoomFromXYZ subtracts nothing further.
                        If Not MEPRoomPoint Is Nothing Then
                            'Find the room of the linked model at the space point
                            If CurrentLinkedRoom Is Nothing Then
                                ' The point is brought into link coordinates with the inverse
                                ' of LinkTransform, so rotation is applied as well.
                                CurrentLinkedRoom = GetRoomFromXYZ(LinkTransform.Inverse.OfPoint(MEPRoomPoint), LinkedModel, XYZ.Zero, LinkedRooms, LinkPhases, LinkedPhaseID)
                            End If
                        End If

                    End If

                    'Now try and find a room name and number from above
                    If Not CurrentLinkedRoom Is Nothing Then
                        ' Name and Number are read through GeneralTools from the linked room, with
                        ' both documents supplied.
                        Dim CurrentLinkName As String = Gen.GetParameterOrPropertyValue(CurrentLinkedRoom, "Name", CurrentDoc, "Instance", MyDoc)
                        Dim CurrentLinkedNumber As String = Gen.GetParameterOrPropertyValue(CurrentLinkedRoom, "Number", CurrentDoc, "Instance", MyDoc)

                        ' ROOM_NAME and ROOM_NUMBER are the space's own built-in name and number.
                        ' Both are overwritten from the linked room together.
                        Dim CurrentSpaceName As Parameter = CurrentMEPSpace.Parameter(BuiltInParameter.ROOM_NAME)
                        CurrentSpaceName.Set(CurrentLinkName)

                        Dim CurrentSpaceNumber As Parameter = CurrentMEPSpace.Parameter(BuiltInParameter.ROOM_NUMBER)
                        CurrentSpaceNumber.Set(CurrentLinkedNumber)
                    End If
                Catch ex As Exception
                    Dim GenericMsg As String = ""
                    FailedSpaces = FailedSpaces + 1
                End Try
            Next

            UpdateSpaceTransaction.Commit()
            ' For example, if 3 spaces threw, the message ends with "3 space(s) could not be
            ' updated."; with none the suffix is empty.
            MsgBox("Finished updating space names and numbers from linked room names and numbers." & If(FailedSpaces > 0, vbNewLine & vbNewLine & FailedSpaces.ToString & " space(s) could not be updated.", ""), MsgBoxStyle.OkOnly, "Refresh Space Names")
        End If
    End Sub
    ''' <summary>
    ''' Looks for a linked room at a point in three stages: the mapped phase, then every linked
    ''' phase, then an exact match against each room's location point. The first hit returns at
    ''' once. Nothing comes back when all stages fail or the point is Nothing.
    ''' </summary>
    Private Function GetRoomFromXYZ(ByVal CurrentXYZ As XYZ, ByVal CurrentLinkedDocument As Document, ByVal DocumentTransform As XYZ, ByVal ListOfRooms As List(Of Element), ByVal ListOfPhases As List(Of Element), ByVal LinkedPhaseID As ElementId) As Element
        ' A Nothing point skips every search and the function returns Nothing.
        If CurrentXYZ Is Nothing Then
        Else
            'Bump end points to UP one in Z so as not to intersect the floors
            CurrentXYZ = CurrentXYZ + New XYZ(0, 0, 1)

            'Start with nothing
            'Create a generic spatial element, whether a room or area, called LinkedSpatialElement
            Dim LinkedSpatialElement As Architecture.Room = Nothing

            'Account for the link transform if the MEP was modeled in the link or instead leave it the same
            Dim AdjustedXYZ As XYZ = New XYZ(CurrentXYZ.X - DocumentTransform.X, CurrentXYZ.Y - DocumentTransform.Y, CurrentXYZ.Z - DocumentTransform.Z)

            'Does the link instance have an override to its phase
            Dim CorrectPhase As Element = Nothing
            ' LinkedPhaseID is Nothing when the phase map had no entry. GetElement gives Nothing
            ' for an id not in the link, which also skips the mapped-phase step.
            If Not LinkedPhaseID Is Nothing Then
                CorrectPhase = CurrentLinkedDocument.GetElement(LinkedPhaseID)
            End If

            If Not CorrectPhase Is Nothing Then
                ' GetRoomAtPoint only considers rooms of the given phase, so the mapped phase is
                ' tried before the broader loop.
                LinkedSpatialElement = CurrentLinkedDocument.GetRoomAtPoint(AdjustedXYZ, CorrectPhase)
                If Not LinkedSpatialElement Is Nothing Then
                    Return LinkedSpatialElement
                End If
            End If

            'Try each phase of the linked model
            For Each PhaseInModel As Element In ListOfPhases
                ' Phases are tried in collector order. A point covered by rooms in several phases
                ' returns the room of the first phase that has one there.
                LinkedSpatialElement = CurrentLinkedDocument.GetRoomAtPoint(AdjustedXYZ, PhaseInModel)
                If Not LinkedSpatialElement Is Nothing Then
                    Return LinkedSpatialElement
                End If
            Next

            ' Reached only when no phase produced a room, since every hit returned early.
            If LinkedSpatialElement Is Nothing Then
                'Loop through the rooms of the linked model
                For Each LinkedSpace As Element In ListOfRooms
                    Try
                        Dim LinkedRoom As Room = TryCast(LinkedSpace, Room)
                        Dim PointElement As LocationPoint = TryCast(LinkedSpace.Location, LocationPoint)
                        If Not PointElement Is Nothing Then
                            Dim RoomPoint As XYZ = New XYZ(PointElement.Point.X, PointElement.Point.Y, PointElement.Point.Z)
                            ' AdjustedXYZ already includes the one-unit Z raise. For example, a
                            ' space point (10,5,0) with a zero offset becomes (10,5,1), which
                            ' matches only a room whose location point is at (10,5,1) within the
                            ' default tolerance.
                            If AdjustedXYZ.IsAlmostEqualTo(RoomPoint) Then
                                LinkedSpatialElement = LinkedRoom
                                Return LinkedSpatialElement
                            Else
                            End If
                        End If
                    Catch ex As Exception
                        Dim genericMsg As String = ""
                    End Try
                Next
            End If
            ' Nothing here means every stage failed.
            Return LinkedSpatialElement
        End If
    End Function

    ''' <summary>
    ''' Creates one room per grid row that has a number or a name. NewRoom with only a phase gives
    ''' an unplaced room. All rooms are created in one transaction.
    ''' </summary>
    Private Sub CreateUnplacedRoomsButton_Click(sender As Object, e As EventArgs) Handles CreateUnplacedRoomsButton.Click
        Dim CreateRoomTransaction As Transaction = New Transaction(MyDoc, "Create Unplaced Rooms")
        CreateRoomTransaction.Start()

        ' Cell 0 holds the number and cell 1 the name. Rows where both are blank, such as an empty
        ' new-row, are skipped.
        For Each Row As DataGridViewRow In UnplacedRoomsDataGrid.Rows
            Dim RoomName As String
            If Not Row.Cells(1).Value Is Nothing Then
                RoomName = Row.Cells(1).Value.ToString
            Else
                RoomName = ""
            End If

            Dim RoomNumber As String
            If Not Row.Cells(0).Value Is Nothing Then
                RoomNumber = Row.Cells(0).Value.ToString
            Else
                RoomNumber = ""
            End If

            If RoomNumber <> "" Or RoomName <> "" Then
                Try
                    'Create the room
                    Dim ActiveView As Autodesk.Revit.DB.View = MyDoc.ActiveView
                    ' The phase is read from the active view for each row. A view without a valid
                    ' VIEW_PHASE makes this throw into the Catch below.
                    Dim PhaseParam As Parameter = ActiveView.Parameter(BuiltInParameter.VIEW_PHASE)
                    Dim ViewPhase As Phase = MyDoc.GetElement(PhaseParam.AsElementId)

                    Dim NewRoom As Room = MyDoc.Create.NewRoom(ViewPhase)
                    NewRoom.Name = RoomName
                    NewRoom.Number = RoomNumber
                Catch ex As Exception
                    ' The first failure stops the loop, but rooms created for earlier rows remain,
                    ' because the transaction is still committed afterwards.
                    MsgBox("Unable to create rooms on phase of the current view.  Verify that you are in a view with a valid 'Phase' set", MsgBoxStyle.OkOnly, "Unable to create rooms")
                    Exit For
                End Try
            End If
        Next

        CreateRoomTransaction.Commit()
        MsgBox("Done Creating Unplaced Rooms." & vbNewLine & vbNewLine & "Use the Parameter Transformer or a Revit Schedule to modify any additional parameter data for your unplaced rooms.", MsgBoxStyle.OkOnly, "Created Unplaced Rooms")
    End Sub

    ''' <summary>
    ''' Writes the unplaced-room grid into a copy of the bundled workbook template and shows it in
    ''' Excel.
    ''' </summary>
    Private Sub EditRoomsInExcelButton_Click(sender As Object, e As EventArgs) Handles EditRoomsInExcelButton.Click
        Try
            ' Personal is the user's Documents folder, so the workbook lives under
            ' Documents\BradeRia Files.
            Dim strDesktopLocation As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal)
            Dim strProjectFolderLocation As String = strDesktopLocation + "\BradeRia Files\"
            ' CreateDirectory leaves an existing folder as it is.
            My.Computer.FileSystem.CreateDirectory(strProjectFolderLocation)
            Dim strExcelFilePath As String = strProjectFolderLocation + "RoomsToCreate.xlsx"
            Try
                ' The template overwrites any earlier copy. If writing fails, for example because
                ' the file is open, the existing file is used as it is.
                File.WriteAllBytes(strExcelFilePath, My.Resources.RoomsToCreate)
            Catch ex As Exception

            End Try
            ' Must run before the loop below, which reads mExcelWorkbook and mExcelApplication.
            InitializeExcel(strExcelFilePath, True, Excel.XlWindowState.xlMaximized, False)

            ' A sheet named Sheet1 is preferred; failing that, the first worksheet is used.
            For Each Sheet As Excel.Worksheet In mExcelWorkbook.Worksheets
                If Sheet.Name = "Sheet1" Then
                    mExcelWorksheet = Sheet
                End If
            Next
            If mExcelWorksheet Is Nothing Then
                For Each Sheet As Excel.Worksheet In mExcelWorkbook.Worksheets
                    mExcelWorksheet = Sheet
                    Exit For
                Next
            End If

            mExcelWorksheet.Activate()
            Try
                mExcelWorksheet.Range("A2").Select()
                mExcelApplication.Goto(mExcelWorksheet.Range("A1"), True)
            Catch ex As Exception

            End Try

            Dim CurrentRowValue As Integer = 0
            Dim CurrentRowPosition As Integer = 0
            ' Data starts at row 2, and row 1 is never written. CurrentRowPosition is the
            ' zero-based offset from row 2.
            Dim StartingRowValue As Integer = 2
            Try

                CurrentRowPosition = 0
                Try
                    ' Clears old data downward from row 2 and stops at the first row where both A
                    ' and B are blank. A row whose cells hold only empty text also ends the loop.
                    While Not (mExcelWorksheet.Range("A" & (CurrentRowPosition + StartingRowValue)).Value Is Nothing) Or Not (mExcelWorksheet.Range("B" & (CurrentRowPosition + StartingRowValue)).Value Is Nothing)
                        Dim RoomNumberValue As String = ""
                        If Not mExcelWorksheet.Range("A" & (CurrentRowPosition + StartingRowValue)).Value Is Nothing Then
                            RoomNumberValue = mExcelWorksheet.Range("A" & (CurrentRowPosition + StartingRowValue)).Value.ToString
                        End If
                        Dim RoomNameValue As String = ""
                        If Not mExcelWorksheet.Range("B" & (CurrentRowPosition + StartingRowValue)).Value Is Nothing Then
                            RoomNameValue = mExcelWorksheet.Range("B" & (CurrentRowPosition + StartingRowValue)).Value.ToString
                        End If

                        If RoomNumberValue = "" And RoomNameValue = "" Then
                            Exit While
                        Else
                            mExcelWorksheet.Range("A" & CurrentRowPosition + StartingRowValue).Value = ""
                            mExcelWorksheet.Range("B" & CurrentRowPosition + StartingRowValue).Value = ""
                        End If

                        CurrentRowPosition = CurrentRowPosition + 1
                    End While
                Catch ex As Exception
                    Dim genericMsg As String = ""
                End Try

                CurrentRowPosition = 0
                Dim CurrentRowDGV As Integer = 0
                ' Rows.Count - 1 leaves out the grid's last row. With 4 grid rows, rows 0 to 2 go
                ' to sheet rows 2 to 4.
                Do While CurrentRowDGV < UnplacedRoomsDataGrid.Rows.Count - 1

                    Dim RoomNumberValue As String
                    If UnplacedRoomsDataGrid.Rows(CurrentRowDGV).Cells(0).Value Is Nothing Then
                        RoomNumberValue = ""
                    Else
                        RoomNumberValue = UnplacedRoomsDataGrid.Rows(CurrentRowDGV).Cells(0).Value.ToString
                    End If

                    If RoomNumberValue.Length > 0 Then
                        Dim TrimmedRoomNumber As String = RoomNumberValue.Replace(".", "").Replace(",", "")

                        ' A number that is only digits and spaces once dots and commas are removed
                        ' gets a leading apostrophe, so the sheet keeps it as text. For example,
                        ' 1.10 is written as '1.10 instead of becoming 1.1, while A101 is written
                        ' unchanged.
                        If Regex.IsMatch(TrimmedRoomNumber, "^[0-9 ]+$") Then
                            RoomNumberValue = "'" + RoomNumberValue
                        End If
                    End If

                    mExcelWorksheet.Range("A" & CurrentRowPosition + StartingRowValue).Value = RoomNumberValue
                    ' The name cell is written as the raw cell value, without the text treatment
                    ' given to numbers.
                    mExcelWorksheet.Range("B" & CurrentRowPosition + StartingRowValue).Value = UnplacedRoomsDataGrid.Rows(CurrentRowDGV).Cells(1).Value
                    CurrentRowDGV = CurrentRowDGV + 1
                    CurrentRowPosition = CurrentRowPosition + 1
                Loop
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

            ' Saving here makes the file on disk match what the user now sees.
            mExcelWorkbook.Save()
            mExcelApplication.ScreenUpdating = True

            ' Every window of the workbook is made visible so the user can edit the sheet.
            For Each w As Excel.Window In mExcelWorkbook.Windows
                w.Visible = True
            Next

            Dim MsgBoxMod As ModelessMessage = New ModelessMessage("Finished Writing to Excel." & vbNewLine & vbNewLine & "Note: This message can be ignored and will automatically close.", "Finished Write to Excel", 0.75, 3)
            MsgBoxMod.Show()

            Dim ffiMain As FileInfo = New FileInfo(strExcelFilePath)
            Dim ffFileName As String = ffiMain.Name

            ' The window is looked up by the file name alone, without its folder, and then brought
            ' to the front.
            Dim hwnd As IntPtr = FindWindowByTitle(ffFileName)
            SetForegroundWindow(hwnd)

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
End Class
