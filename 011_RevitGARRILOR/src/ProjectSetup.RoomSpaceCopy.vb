' Creates MEP spaces in the host model from one of three sources chosen on the form: spaces in a
' linked model, rooms in a linked model or in the host itself, or automatic placement on every
' host level. The click handler opens one transaction, optionally deletes existing host spaces,
' calls RunSpaceCopy or RunRoomCopy (both create elements only inside that open transaction), then
' commits. The two copy routines place each new space at the source point shifted by the XYZ from
' GetLinkTransformXYZ and rotated about the link transform origin. They snap each source level to
' the nearest host level by elevation and share the form's progress bar and label. Per-element
' failures are counted and reported once at the end with a stage code.
Option Explicit On
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.UI

Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole operation inside the single "Space Create" transaction, so the purge and
    ''' every creation are committed together by the Commit at the end. The helpers catch their own
    ''' exceptions, so control normally reaches that Commit.
    ''' </summary>
    Private Sub CreateSpacesButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateSpacesButton.Click

        ' Purges All Spaces (if checked), Runs Space Creations if Checked
        Dim experimentalDelete As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_MEPSpaces, MyDoc)
        ' The host spaces to purge are collected before this transaction starts, so the list holds
        ' only spaces that existed before this run.
        Dim t As Transaction = New Transaction(MyDoc, "Space Create")
        ' The button stays disabled until the commit, so a second click cannot start another
        ' transaction while DoEvents pumps messages during the loops.
        CreateSpacesButton.Enabled = False
        t.Start()

        ProgressLabel.Text = ""
        ProgressLabel.Visible = True
        SpaceProgressBar.Value = 0
        SpaceProgressBar.Visible = True

        ' Purging runs before any creation, so the new spaces are never in the delete list and are
        ' not removed.
        If PurgeExistingSpacesCheckBox.Checked = True Then
            For Each ele As Element In experimentalDelete
                MyDoc.Delete(ele.Id)

            Next ele
        End If

        ' Only one creation path runs, chosen by the first checked radio button. The current-model
        ' rooms option shares RunRoomCopy with linked rooms.
        If CopyLinkedSpacesRadio.Checked = True Then
            RunSpaceCopy()
        ElseIf CopyLinkedRoomsRadio.Checked = True Or CopyCurrentModelRoomsRadioButton.Checked = True Then
            RunRoomCopy()
        ElseIf SpacesAutoCreateRadioButton.Checked = True Then
            ' Auto-creation places spaces on every host level, using the phase of the active view
            ' and that view itself.
            Dim app As Autodesk.Revit.Creation.Document = MyApp.ActiveUIDocument.Document.Create
            ' Reads a built-in parameter of the active view by its numeric id. The element id it
            ' holds is loaded below as a Phase. If the view lacks it, nothing is created and the
            ' user is told to open a phased view.
            Dim tryPhases As Parameter = MyDoc.ActiveView.Parameter(CType(-1012102, BuiltInParameter))
            If tryPhases Is Nothing = False Then
                Dim p As Phase = MyDoc.GetElement(tryPhases.AsElementId)
                Dim levelsList As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_Levels, MyDoc)
                Dim levelMaps() As LevelMap = New LevelMap(0) {}
                Dim counter As Integer = 0

                Dim activeView As View = MyDoc.ActiveView

                If levelsList Is Nothing = False Then
                    SpaceProgressBar.Maximum = levelsList.Count
                End If

                ' Each level is handled on its own. An exception from NewSpaces2 for one level is
                ' swallowed, so that level is skipped without a report and without advancing the
                ' progress bar.
                For Each ele As Element In levelsList
                    Dim myLevel As Level = TryCast(ele, Level)
                    Try


                        app.NewSpaces2(myLevel, p, activeView)
                        SpaceProgressBar.Value += 1
                        ProgressLabel.Text = "Processing Spaces for Each Level"
                        SpaceProgressBar.Refresh()
                        ProgressLabel.Refresh()
                        ' DoEvents lets the form repaint the bar and label while the long
                        ' transaction is still open.
                        Windows.Forms.Application.DoEvents()
                    Catch ex As Exception
                    End Try
                Next ele

            Else
                MsgBox("Please open a view first that is set to the Phase on which to create all the new spaces", vbOKOnly, "Open a View with a Phase Setting.")

            End If


        Else

            'Perform nothing is this situation

        End If

        ' Commits whatever was created, even if some elements failed, because each helper reports
        ' and swallows its own errors.
        t.Commit()
        CreateSpacesButton.Enabled = True

        ProgressLabel.Text = ""
        ProgressLabel.Visible = False
        SpaceProgressBar.Visible = False

        ' This closing message appears after every path, including when a helper exited early
        ' because no linked model was selected.
        MsgBox("Done creating spaces.  Verify spaces in a space schedule.  If spaces were not created, verify the linked model is 'Room Bounding' and that a space tag exists in the project.", vbOKOnly, "Space Creation")

    End Sub

    ''' <summary>
    ''' Copies rooms as new host spaces. The source is the host model when the current-model radio
    ''' is checked, otherwise the open document named in the combo box. It must run inside an open
    ''' transaction. areaNoEndString records the last stage reached, so an error message names the
    ''' stage that threw.
    ''' </summary>
    Private Sub RunRoomCopy()
        Dim areaNoEndString As String = "S1"
        Dim counter As Integer = 0
        Dim errorString As String = ""
        Dim errorCounter As Integer = 0

        Try

            Dim doc As Document
            ' Load selected linkDoc name or current model
            If CopyCurrentModelRoomsRadioButton.Checked = True Then
                doc = MyDoc
            Else
                ' With no linked model chosen, the routine returns at once and nothing is created.
                ' The caller still commits and shows its done message.
                If LinkedModelComboBox.Text = "" Then
                    MsgBox("Select a linked model.", vbOKOnly, "No Linked Model Selected")
                    Exit Sub
                Else
                    doc = GetDocumentFromDocumentName(LinkedModelComboBox.Text)
                End If
            End If

            areaNoEndString = "S2"

            ' Maps host phase ids (keys, looked up in MyDoc below) to phase ids of the linked
            ' model (values, compared with each room's parameter). It stays empty when no link
            ' matches.
            Dim phaseMaps As New Dictionary(Of ElementId, ElementId)

            ' All host spaces are collected once, before the loop, so spaces created in this run
            ' are not in this list for the "only if missing" check.
            Dim spaceCollector As FilteredElementCollector = New FilteredElementCollector(MyDoc)
            Dim allSpaces As ICollection(Of Element)
            Dim spaceFilter As ElementCategoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_MEPSpaces)
            allSpaces = spaceCollector.WherePasses(spaceFilter).ToElements
            Dim allLinkedDocs As IList(Of Element) = New FilteredElementCollector(MyDoc).OfCategory(BuiltInCategory.OST_RvtLinks).OfClass(GetType(RevitLinkType)).ToElements

            areaNoEndString = "S3"
            ' Finds the link type whose name starts with the title of an open document whose file
            ' name equals the combo box text, ignoring case. Exit For leaves only the inner loop,
            ' so a later matching link type would replace the phase map. Errors for any link type
            ' are ignored.
            For Each ele As Element In allLinkedDocs
                Try

                    Dim linkedDoc As RevitLinkType = TryCast(ele, RevitLinkType)
                    For Each validateDoc As Document In MyApp.Application.Documents

                        If linkedDoc.Name.StartsWith(validateDoc.Title) = True Then
                            If System.IO.Path.GetFileName(validateDoc.PathName).ToLower = LinkedModelComboBox.Text.ToLower Then
                                phaseMaps = CType(linkedDoc.GetPhaseMap, Dictionary(Of ElementId, ElementId))
                                Exit For
                            End If
                        End If

                    Next validateDoc
                Catch ex As Exception

                End Try
            Next ele

            areaNoEndString = "S4"

            Dim linkView As View3D = Nothing
            ' The XYZ offset is added to source X, Y and level elevation. The transform supplies
            ' the rotation angle and pivot. Both come from the same source document.
            Dim bottomLeft As XYZ = GetLinkTransformXYZ(doc)
            Dim linkTransform As Transform = GetLinkTransform(doc)

            areaNoEndString = "S5"
            Dim linkedCollector As FilteredElementCollector = New FilteredElementCollector(doc)
            Dim linkedRooms As ICollection(Of Element)
            Dim linkedRoomFilter As ElementCategoryFilter
            linkedRoomFilter = New ElementCategoryFilter(BuiltInCategory.OST_Rooms)
            areaNoEndString = "S6"
            linkedRooms = linkedCollector.WherePasses(linkedRoomFilter).ToElements

            ' These host levels are the candidates for each room's base and upper-limit level.
            Dim levelsList As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_Levels, MyDoc)

            areaNoEndString = "S7"
            If linkedRooms Is Nothing = False Then
                SpaceProgressBar.Maximum = linkedRooms.Count
            End If

            areaNoEndString = "S8"
            ' When checked, a space is created only if the room's mapped phase is the same as the
            ' active view's phase.
            Dim validatingPhase As Boolean = OnlyRoomsOfSamePhaseCheckBox.Checked

            For Each ele As Element In linkedRooms

                Dim myView As Element = Nothing
                Dim myPhase As Phase = Nothing
                Dim myPhase2 As Phase = Nothing

                'Test Get View Phase
                Try
                    ' Starts from the active view's phase, read through the same numeric parameter
                    ' id as the click handler. myPhase2 keeps this view phase for the comparison
                    ' further down, while myPhase may be replaced by the mapped phase.
                    myView = MyDoc.GetElement(MyDoc.ActiveView.Parameter(CType(-1012102, BuiltInParameter)).AsElementId)
                    myPhase = TryCast(myView, Phase)
                    myPhase2 = myPhase
                Catch ex As Exception

                End Try

                'Potential Overwrite Original View Phase
                For Each entry As KeyValuePair(Of ElementId, ElementId) In phaseMaps
                    Try
                        ' Compares the room's phase parameter, read by numeric id, against each
                        ' link-side phase id. On a match, the host phase that maps to it becomes
                        ' myPhase.
                        If entry.Value = ele.Parameter(CType(-1012113, BuiltInParameter)).AsElementId Then
                            myView = MyDoc.GetElement(entry.Key)
                            myPhase = TryCast(myView, Phase)
                            Exit For
                        End If
                    Catch ex As Exception

                    End Try

                Next entry
                ' The counter advances before the location check, so rooms skipped below still
                ' move the bar. Maximum is the total room count, so the bar ends full.
                counter += 1
                SpaceProgressBar.Value = counter
                ProgressLabel.Text = "Processing Room/Space " & counter & "/" & linkedRooms.Count

                SpaceProgressBar.Refresh()
                ProgressLabel.Refresh()
                Windows.Forms.Application.DoEvents()
                Dim linkedRoom As Room = TryCast(ele, Room)
                areaNoEndString = "S9"
                Dim myLoc As LocationPoint = TryCast(linkedRoom.Location, LocationPoint)
                areaNoEndString = "S10"
                ' Rooms whose Location is not a LocationPoint are skipped without counting an
                ' error.
                If myLoc Is Nothing Then
                    Continue For
                End If
                areaNoEndString = "S11"
                Try


                    Dim levelEle As Element
                    Dim levelDef As Double = -1
                    Dim myLevel As Level
                    areaNoEndString = "S12"
                    ' Picks the host level closest to the room's level elevation plus the offset
                    ' Z. levelDef of -1 marks "none yet". Example: room level 10, offset Z 2, host
                    ' levels 0, 11 and 14 give distances 12, 1 and 2, so the level at 11 is
                    ' chosen.
                    For Each levelEle In levelsList
                        Dim lev As Level = TryCast(levelEle, Level)
                        Dim dist As Double = Math.Abs(lev.ProjectElevation - (linkedRoom.Level.ProjectElevation + bottomLeft.Z))
                        If levelDef = -1 Or dist < levelDef Then
                            myLevel = lev
                            levelDef = dist
                        End If
                    Next levelEle

                    areaNoEndString = "S13"
                    ' The rotation angle is the direction of the transform's X basis in plan. For
                    ' example, BasisX (0,1,0) gives Atan2(1,0) = pi/2, a quarter turn.
                    Dim realAngle As Double = Math.Atan2(linkTransform.BasisX.Y, linkTransform.BasisX.X)
                    Dim originalPoint As XYZ
                    areaNoEndString = "S14"
                    ' X and Y are the room point plus the offset. Z is set to the chosen host
                    ' level's elevation, so the containment test below is made at that level's
                    ' height.
                    originalPoint = New XYZ(myLoc.Point.X + bottomLeft.X, myLoc.Point.Y + bottomLeft.Y, myLevel.ProjectElevation)
                    Dim tfPoint As XYZ
                    areaNoEndString = "S15"
                    tfPoint = linkTransform.Origin
                    areaNoEndString = "S16"
                    Dim baseLine As Line = Line.CreateBound(New XYZ(tfPoint.X, tfPoint.Y, 0), New XYZ(tfPoint.X, tfPoint.Y, 1))
                    areaNoEndString = "S17"
                    ' Rotates the shifted point about a vertical axis through the transform
                    ' origin. Only the rotated X and Y are used as the placement point.
                    Dim transformWithRotationForAngle As Transform = Transform.CreateRotationAtPoint(XYZ.BasisZ, (realAngle), tfPoint)
                    originalPoint = transformWithRotationForAngle.OfPoint(originalPoint)
                    areaNoEndString = "S18"
                    Dim newPointToPlace As UV = New UV(originalPoint.X, originalPoint.Y)

                    areaNoEndString = "S19"

                    Dim createSpaceOnlyIfNotExist As Boolean = False
                    ' When checked, a room whose placement point already lies inside any
                    ' pre-existing host space is skipped entirely through jumpNext. No space is
                    ' created and no error is counted.
                    Dim doCheck As Boolean = CreateSpacesIfDontExistCheckBox.Checked

                    If doCheck = True Then
                        For Each SpaceMatch As Element In allSpaces
                            Dim s As Mechanical.Space = TryCast(SpaceMatch, Mechanical.Space)
                            If s.IsPointInSpace(originalPoint) = True Then
                                createSpaceOnlyIfNotExist = True
                                GoTo jumpNext
                            End If
                        Next SpaceMatch
                    End If

                    areaNoEndString = "S20"

                    Dim newSpace As Mechanical.Space = Nothing

                    ' In phase-validation mode, both the view phase and the (possibly mapped) room
                    ' phase must be known and equal. Otherwise newSpace stays Nothing and the room
                    ' is skipped.
                    If validatingPhase = True Then
                        If myPhase2 Is Nothing = False And myPhase Is Nothing = False Then
                            If myPhase.Id = myPhase2.Id Then
                                newSpace = MyDoc.Create.NewSpace(myLevel, newPointToPlace)

                            End If
                        End If

                    Else
                        ' Without validation, the space is created in the mapped or view phase
                        ' when one was found, and otherwise with the level-only overload.
                        If Not (myPhase Is Nothing) Then
                            newSpace = MyDoc.Create.NewSpace(myLevel, myPhase, newPointToPlace)
                        Else
                            newSpace = MyDoc.Create.NewSpace(myLevel, newPointToPlace)

                        End If
                    End If


                    ' A Nothing result happens only when phase validation rejected the room. It is
                    ' skipped without counting an error.
                    If newSpace Is Nothing Then
                        GoTo jumpNext
                    End If

                    areaNoEndString = "S21"
                    newSpace.Number = linkedRoom.Number
                    newSpace.Name = linkedRoom.Name
                    areaNoEndString = "S22"
                    ' If the name contains the number, as many trailing characters as the number
                    ' has are cut off and the rest is trimmed. Example: name "Office 101" and
                    ' number "101" give Substring(0, 10 - 3) = "Office ", which trims to "Office".
                    If InStr(newSpace.Name, newSpace.Number) <> 0 Then
                        newSpace.Name = linkedRoom.Name.Substring(0, Len(linkedRoom.Name) - Len(linkedRoom.Number)).Trim
                    End If

                    areaNoEndString = "S23"
                    levelDef = -1
                    Dim upperLimitLevel As Level
                    ' The upper limit is the host level nearest the room's upper-limit elevation
                    ' plus the offset Z. If the room has no upper limit, the space's own level is
                    ' used and the search stops at once.
                    For Each levelEle In levelsList
                        Dim lev As Level = TryCast(levelEle, Level)
                        If linkedRoom.UpperLimit Is Nothing Then
                            upperLimitLevel = newSpace.Level
                            Exit For
                        End If
                        Dim dist As Double = Math.Abs(lev.ProjectElevation - (linkedRoom.UpperLimit.ProjectElevation + bottomLeft.Z))
                        If levelDef = -1 Or dist < levelDef Then
                            upperLimitLevel = lev
                            levelDef = dist
                        End If
                    Next levelEle

                    If upperLimitLevel Is Nothing Then
                        'Skip current - cannot put upper
                    Else
                        newSpace.UpperLimit = upperLimitLevel
                    End If


                    areaNoEndString = "S24"
                    ' BaseOffset is copied without its own Try. A failure here is counted by the
                    ' outer catch with stage S24, and the rest of this room's settings are then
                    ' skipped.
                    newSpace.BaseOffset = linkedRoom.BaseOffset


                    areaNoEndString = "S25"

                    ' A LimitOffset that cannot be set is ignored silently, so it is not counted
                    ' as an error.
                    Try
                        newSpace.LimitOffset = linkedRoom.LimitOffset
                    Catch ex As Exception
                        Dim myText As String = ""
                    End Try

                    areaNoEndString = "S26"
                    Try
                        ' Sets a built-in parameter, addressed by numeric id, to 1 on the new
                        ' space. Any failure is ignored.
                        newSpace.Parameter(CType(-1114329, BuiltInParameter)).Set(1)
                    Catch ex As Exception

                    End Try

                Catch ex As Exception
                    ' Every failure is counted, but errorString keeps only the last message,
                    ' tagged with the stage reached.
                    errorCounter += 1
                    errorString = "Error Code " & areaNoEndString & ": " & ex.Message
                End Try

' The jump target sits just before Next, so GoTo jumpNext moves on to the next room and skips the
' rest of this one.
jumpNext:
            Next ele

            ' Reports the error count and the last error text. Spaces created before a failure
            ' remain in the transaction.
            If errorCounter > 0 Then
                MsgBox(errorCounter & " errors transferring parameter data were encountered.  Please verify in a space schedule whether the spaces were created properly.  Contact support if this continues to occur." & vbNewLine & vbNewLine & errorString, vbOKOnly, "Errors Encountered")
            End If
        Catch ex As Exception
            MsgBox("Error: " & ex.Message)
        End Try

        ' Resets the bar and label here. The caller hides them after the commit.
        SpaceProgressBar.Value = 0
        ProgressLabel.Text = ""
        Refresh()

    End Sub


    ''' <summary>
    ''' Copies spaces from the linked model named in the combo box into the host, carrying over many
    ''' HVAC and lighting properties. It must run inside the caller's open transaction. errorLine
    ''' records the last stage reached for error messages.
    ''' </summary>
    Private Sub RunSpaceCopy()

        Dim count As Integer = 0
        Dim errorLine As String = "E1"
        Dim errorString As String = ""

        Try

            If LinkedModelComboBox.Text = "" Then
                MsgBox("Select a linked model.", vbOKOnly, "No Linked Model Selected")
                Exit Sub
            End If

            ' This path always reads from the named open document. Unlike RunRoomCopy, there is no
            ' current-model option and no phase handling.
            Dim doc As Document = GetDocumentFromDocumentName(LinkedModelComboBox.Text)

            Dim linkView As View3D = Nothing

            Dim linkTransform As Transform = GetLinkTransform(doc)

            Dim bottomLeft As XYZ = GetLinkTransformXYZ(doc)
            Dim linkedCollector As FilteredElementCollector = New FilteredElementCollector(doc)
            Dim linkedSpaces As ICollection(Of Element)
            Dim linkedSpaceFilter As ElementCategoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_MEPSpaces)
            linkedSpaces = linkedCollector.WherePasses(linkedSpaceFilter).ToElements

            If linkedSpaces Is Nothing = False Then
                SpaceProgressBar.Maximum = linkedSpaces.Count
            End If

            ' Host levels are used to snap both the base level and the upper limit of each copied
            ' space.
            Dim levelsList As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_Levels, MyDoc)

            Dim spaceCollector As FilteredElementCollector = New FilteredElementCollector(MyDoc)
            Dim allSpaces As ICollection(Of Element)
            Dim spaceFilter As ElementCategoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_MEPSpaces)
            ' Host spaces are collected before the loop, so the "only if missing" check ignores
            ' spaces created in this run.
            allSpaces = spaceCollector.WherePasses(spaceFilter).ToElements

            errorLine = "E2"
            Dim errorCount As Integer = 0
            ' The counter advances before the location check, so the bar reaches its maximum even
            ' when some spaces are skipped.
            For Each part As Element In linkedSpaces

                count += 1
                SpaceProgressBar.Value = count
                ProgressLabel.Text = "Processing Space " & count & "/" & linkedSpaces.Count

                SpaceProgressBar.Refresh()
                ProgressLabel.Refresh()
                Windows.Forms.Application.DoEvents()

                ' Source spaces whose Location is not a LocationPoint are skipped without counting
                ' an error.
                Dim oldSpace As Space = TryCast(part, Space)
                Dim myLoc As LocationPoint = TryCast(oldSpace.Location, LocationPoint)
                If myLoc Is Nothing Then
                    Continue For
                End If
                errorLine = "E3"
                Try

                    Dim levelEle As Element
                    Dim levelDef As Double = -1
                    Dim myLevel As Level
                    ' Uses the same nearest-level rule as RunRoomCopy: the host level with the
                    ' smallest distance to the source level elevation plus the offset Z, with -1
                    ' meaning nothing has been chosen yet.
                    For Each levelEle In levelsList
                        Dim lev As Level = TryCast(levelEle, Level)
                        Dim dist As Double = Math.Abs(lev.ProjectElevation - (oldSpace.Level.ProjectElevation + bottomLeft.Z))
                        If levelDef = -1 Or dist < levelDef Then
                            myLevel = lev
                            levelDef = dist
                        End If
                    Next levelEle

                    ' Placement is computed as in RunRoomCopy: offset XY, Z from the host level,
                    ' then rotation about the transform origin by the angle of the X basis.
                    Dim realAngle As Double = Math.Atan2(linkTransform.BasisX.Y, linkTransform.BasisX.X)
                    Dim originalPoint As XYZ = New XYZ(myLoc.Point.X + bottomLeft.X, myLoc.Point.Y + bottomLeft.Y, myLevel.ProjectElevation)
                    Dim tfPoint As XYZ = linkTransform.Origin

                    Dim baseLine As Line = Line.CreateBound(New XYZ(tfPoint.X, tfPoint.Y, 0), New XYZ(tfPoint.X, tfPoint.Y, 1))

                    Dim transformWithRotationForAngle As Transform = Transform.CreateRotationAtPoint(XYZ.BasisZ, (realAngle), tfPoint)
                    originalPoint = transformWithRotationForAngle.OfPoint(originalPoint)
                    Dim newPointToPlace As UV = New UV(originalPoint.X, originalPoint.Y)

                    Dim createSpaceOnlyIfNotExist As Boolean = False
                    Dim doCheck As Boolean = CreateSpacesIfDontExistCheckBox.Checked

                    errorLine = "E4"

                    ' When checked, a point already inside an existing host space skips this
                    ' source space through jumpNext without creating it.
                    If doCheck = True Then
                        For Each SpaceMatch As Element In allSpaces
                            Dim s As Mechanical.Space = TryCast(SpaceMatch, Mechanical.Space)
                            If s.IsPointInSpace(originalPoint) = True Then
                                createSpaceOnlyIfNotExist = True
                                GoTo jumpNext
                            End If
                        Next SpaceMatch
                    End If

                    errorLine = "E5"

                    ' Created with the level-only overload, so the space takes the default phase
                    ' rather than a mapped one.
                    Dim newSpace2 As Mechanical.Space = MyDoc.Create.NewSpace(myLevel, newPointToPlace)

                    errorLine = "E6"
                    newSpace2.Number = oldSpace.Number
                    errorLine = "E7"
                    newSpace2.Name = oldSpace.Name
                    errorLine = "E8"
                    ' Strips a trailing number from the name, the same way as in RunRoomCopy.
                    If InStr(newSpace2.Name, newSpace2.Number) <> 0 Then
                        newSpace2.Name = oldSpace.Name.Substring(0, Len(oldSpace.Name) - Len(oldSpace.Number)).Trim
                    End If

                    errorLine = "E9"
                    newSpace2.BaseOffset = oldSpace.BaseOffset
                    errorLine = "E10"
                    newSpace2.CeilingReflectance = oldSpace.CeilingReflectance
                    errorLine = "E11"
                    newSpace2.ConditionType = oldSpace.ConditionType
                    errorLine = "E12"
                    newSpace2.DesignCoolingLoad = oldSpace.DesignCoolingLoad
                    errorLine = "E13"
                    newSpace2.DesignExhaustAirflow = oldSpace.DesignExhaustAirflow
                    errorLine = "E14"
                    newSpace2.DesignHVACLoadperArea = oldSpace.DesignHVACLoadperArea
                    errorLine = "E15"
                    newSpace2.DesignOtherLoadperArea = oldSpace.DesignOtherLoadperArea
                    errorLine = "E16"
                    newSpace2.DesignReturnAirflow = oldSpace.DesignReturnAirflow
                    errorLine = "E17"
                    newSpace2.DesignSupplyAirflow = oldSpace.DesignSupplyAirflow
                    errorLine = "E18"
                    newSpace2.FloorReflectance = oldSpace.FloorReflectance

                    errorLine = "E19"
                    ' The properties in this block share one Try. The first one that fails stops
                    ' the rest for this space and counts one error. The properties set above are
                    ' kept.
                    Try
                        newSpace2.LightingCalculationWorkplane = oldSpace.LightingCalculationWorkplane
                        errorLine = "E20"
                        newSpace2.LimitOffset = oldSpace.LimitOffset
                        errorLine = "E21"
                        newSpace2.ReturnAirflow = oldSpace.ReturnAirflow
                        errorLine = "E22"
                        newSpace2.SpaceType = oldSpace.SpaceType
                        errorLine = "E23"
                        ' Upper limit snapping runs only when the source space has one. Otherwise
                        ' the new space keeps its default upper limit.
                        If Not (oldSpace.UpperLimit Is Nothing) Then
                            Dim upperDef As Double = -1
                            Dim upperLimitLevel As Level = Nothing
                            For Each upperEle As Element In levelsList
                                Dim upperLev As Level = TryCast(upperEle, Level)
                                Dim upperDist As Double = Math.Abs(upperLev.ProjectElevation - (oldSpace.UpperLimit.ProjectElevation + bottomLeft.Z))
                                If upperDef = -1 Or upperDist < upperDef Then
                                    upperLimitLevel = upperLev
                                    upperDef = upperDist
                                End If
                            Next upperEle
                            If Not (upperLimitLevel Is Nothing) Then
                                newSpace2.UpperLimit = upperLimitLevel
                            End If
                        End If

                        errorLine = "E24"
                        newSpace2.WallReflectance = oldSpace.WallReflectance
                        errorLine = "E25"
                        newSpace2.LightingLoadUnit = oldSpace.LightingLoadUnit
                        errorLine = "E26"
                        newSpace2.OccupancyUnit = oldSpace.OccupancyUnit
                        errorLine = "E27"
                        ' The occupancy unit is copied first. Then only the per-unit value that
                        ' goes with that enum value is copied.
                        If newSpace2.OccupancyUnit = CType(1, OccupancyUnit) Then
                            newSpace2.AreaperPerson = oldSpace.AreaperPerson
                        ElseIf newSpace2.OccupancyUnit = CType(0, OccupancyUnit) Then
                            newSpace2.NumberofPeople = oldSpace.NumberofPeople
                        End If

                        errorLine = "E28"
                        newSpace2.PowerLoadUnit = oldSpace.PowerLoadUnit
                        errorLine = "E29"
                        ' DesignPowerLoad is copied only for this one enum value of the copied
                        ' PowerLoadUnit.
                        If newSpace2.PowerLoadUnit = CType(0, BaseLoadOn) Then
                            newSpace2.DesignPowerLoad = oldSpace.DesignPowerLoad
                        End If

                        errorLine = "E30"
                        ' BaseHeatLoadOn is copied from the source before it is tested.
                        newSpace2.BaseHeatLoadOn = oldSpace.BaseHeatLoadOn
                        ' The per-person heat gains are copied only for this one enum value of
                        ' BaseHeatLoadOn.
                        If newSpace2.BaseHeatLoadOn = CType(0, BaseLoadOn) Then
                            newSpace2.LatentHeatGainperPerson = oldSpace.LatentHeatGainperPerson
                            newSpace2.SensibleHeatGainperPerson = oldSpace.SensibleHeatGainperPerson
                        End If

                        errorLine = "E31"
                        ' Sets the same numerically addressed built-in parameter to 1 as
                        ' RunRoomCopy does. Here a failure is counted as error E31.
                        newSpace2.Parameter(CType(-1114329, BuiltInParameter)).Set(1)

                    Catch ex As Exception
                        'Skip if parameter does not exist or cannot be transferred

                        errorCount += 1
                        ' Only the last error text is kept. The count includes every failure from
                        ' either catch.
                        errorString = "Error Code:" & errorLine & " - " & ex.Message

                    End Try

                Catch ex As Exception

                    ' This outer catch covers level matching, creation and the properties from E5
                    ' to E18. A failure here leaves a space that was already created in place,
                    ' partly filled.
                    errorCount += 1
                    errorString = "Error Code:" & errorLine & " - " & ex.Message

                End Try

jumpNext:
            Next part

            ' One message reports all failures for the run, showing the last stage code and
            ' message.
            If errorCount > 0 Then
                MsgBox(errorCount & " errors transferring parameter data were encountered.  Please verify in a space schedule whether the spaces were created properly.  Contact support if this continues to occur." & vbNewLine & vbNewLine & errorString, vbOKOnly, "Errors Encountered")
            End If

        Catch ex As Exception
            MsgBox("Error: " & ex.Message)
        End Try

    End Sub

End Class
