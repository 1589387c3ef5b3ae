Imports System.Reflection
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection


Partial Public Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form

#Disable Warning BC42105, BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
    ''' <summary>
    ''' Builds the export location for one element, shifted and rotated by the link transforms.
    ''' Parameters MyDoc and currentElement hide the form fields of the same names, but the
    ''' curve-string helpers below still read the fields. AsSubtransaction must be True when the
    ''' caller already has a transaction open, because the floor-sketch step then has to nest inside
    ''' it.
    ''' </summary>
    Private Function GetLocationInfoFromElement(ByVal MyDoc As Document, ByVal currentElement As Element,
                                      ByVal UnitsDoc As Document, ByVal ReceivedLinkTransform As Transform,
                                      Optional ByVal AsSubtransaction As Boolean = False) As LocationInformation
        ' this module util is custom to this project:
        ' it includes spare code developed
        ' to assist in the project and may be used again for this project:
        ' it contains functions that:
        '   detect if a room (or other) the element is in or near is in the list of uniqueIDs to export
        '   etc (see the class)
        Dim generaltools As New GeneralTools
        ' CurvePointsList starts as an empty list, so the wire step can call Clear and Add without
        ' a null check.
        Dim locInfo = New LocationInformation()
        locInfo.CurvePointsList = New List(Of XYZ)
        '****************************************************************
        '=============BLOCK 105 BEGINS at the line below================
        '      This code establishes a multi-instance export of the current element
        '      so that the currentlink origin to the link origin of this projects
        '      Main Document Origin equals ZERO 
        '      Then relative to those linkages defined by the link origin 
        '          we copy that element for as many times as we need to place
        '          it in the project drawing
        '***************************************************************
        ' Create a new set of lists so this function does not overwrite the current list
        Dim ListOfAlternateStartPoints As List(Of XYZ) = New List(Of XYZ)
        Dim ListOfAlternateEndPoints As List(Of XYZ) = New List(Of XYZ)

        ' When ReceivedLinkTransform is given, this list stays empty, so the copy loops below
        ' never run and no alternate points or link rotation are added.
        Dim ListOfAllLinkTransform As List(Of Transform) = New List(Of Transform)
        Dim temptransform As Transform
        ' if a link transform is pre-selected to export, then use that
        ' if a link transform is NOT pre-selected, then get the list of transforms
        ' to export from the link we just walked for settings
        If ReceivedLinkTransform Is Nothing Then
            ' we are populating this data based on the link for a given element
            ListOfAllLinkTransform = GetAllLinkTransforms(UnitsDoc)
            ' if no link transform data received, (meaning a list of transforms 
            ' was not received), then get the list again for this unitsdoc
            temptransform = ListOfAllLinkTransform.First()
        Else
            temptransform = ReceivedLinkTransform
        End If

        ' A separate XYZ is made from the origin. For example, origin (10,5,0) gives
        ' LinkDeltaX=10, LinkDeltaY=5 and LinkDeltaZ=0. Point, tag, text, wire and panel positions
        ' are moved by these deltas but not rotated.
        Dim LinkTransOrg As XYZ = New XYZ(temptransform.Origin.X, temptransform.Origin.Y,
                                     temptransform.Origin.Z)

        Dim LinkDeltaX As Double = LinkTransOrg.X
        Dim LinkDeltaY As Double = LinkTransOrg.Y
        Dim LinkDeltaZ As Double = LinkTransOrg.Z
        '******************************************
        '=============BLOCK 105 ENDS ABOVE================
        '****************************************************************

        '************* BLOCK 106  **************   
        ' get the location information for the element depending on the type of element it is
        Dim cPoint As LocationPoint = TryCast(currentElement.Location, LocationPoint)
        ' Dispatch order is LocationPoint first, then LocationCurve, then type tests. The type
        ' tests run only for elements whose Location is neither of those.
        If cPoint Is Nothing Then

            ' this is a "line" structure
            Dim cCurve As LocationCurve = TryCast(currentElement.Location, LocationCurve)
            If cCurve Is Nothing Then
                ' this is a "Point" type structure so single out our origin node
                Dim FabPart As FabricationPart = TryCast(currentElement, FabricationPart)
                ' The checks run in order: fabrication part, schedule, panel schedule, then the
                ' sketch-based types. The first match wins.
                If FabPart IsNot Nothing Then
                    locInfo.StartPoint = FabPart.Origin
                    locInfo.LocationType = "POINT"
                Else
                    '=======================================================================
                    ' this code added to address schedules on the sheet
                    Dim ScheduleTableData As ScheduleSheetInstance = TryCast(currentElement, ScheduleSheetInstance)
                    If ScheduleTableData IsNot Nothing Then
                        locInfo.StartPoint = ScheduleTableData.Point
                        locInfo.LocationType = "POINT"
                    Else
                        Dim PanelScheduleTableData As Electrical.PanelScheduleSheetInstance = TryCast(currentElement, Electrical.PanelScheduleSheetInstance)
                        If PanelScheduleTableData IsNot Nothing Then
                            locInfo.StartPoint = PanelScheduleTableData.Origin
                            locInfo.LocationType = "POINT"
                        Else
                            '=======================================================================
                            '&&************* BLOCK 107 BEGINS AT THE LINE BELOW    **************   
                            '=======================================================================
                            ' this begins the code block to pull out "Filled Regions,
                            ' added Nov 7 2014
                            Dim FillRegion As FilledRegion = TryCast(currentElement, FilledRegion)
                            Dim floorElem As Floor = TryCast(currentElement, Floor)
                            Dim ceilingElem As Ceiling = TryCast(currentElement, Ceiling)
                            Dim RCloud As RevisionCloud = TryCast(currentElement, RevisionCloud)
                            If FillRegion IsNot Nothing Then
                                ' Return the list of curveloops that define the boundaries of the filled region
                                locInfo.LocationType = "CURVELOOP"
                                Dim crvloop As List(Of CurveLoop) = FillRegion.GetBoundaries
                                Dim SketchOutlineCurveLoop As String = ListOfCurveLoopsToString(crvloop)
                                locInfo.SketchOutline = SketchOutlineCurveLoop

                                ' get the center location for this filled region
                                Dim BBox As BoundingBoxXYZ = currentElement.BoundingBox(MyDoc.ActiveView)
                                ' BoundingBox depends on the active view and may be Nothing.
                                ' StartPoint is then left unset while the outline is still
                                ' exported.
                                If Not (BBox Is Nothing) Then
                                    Try
                                        ' this will reset the location to the center of the shape
                                        locInfo.StartPoint = (BBox.Min + BBox.Max) / 2.0

                                    Catch ex As Exception
                                        Dim errorstring As String = ""
                                    End Try
                                End If
                            ElseIf floorElem IsNot Nothing Then
                                ' IN THIS FORM WE ONLY ADDRESS FLOOR SKETCHES
                                ' (the outline of the floor), 
                                ' We do NOT address the floor fill here,
                                ' only the ability to export the outline sketch of the floor
                                '==================================================
                                locInfo.LocationType = "CURVELIST"
                                Dim TempCurveList As List(Of Curve) = New List(Of Curve)
                                ' Any failure here is caught below. The outline string then holds
                                ' only the curves gathered so far and may be empty.
                                Try
                                    ' we delete the floor to get the sketch
                                    ' ( note it does not tell us the thickness )
                                    ' inside a transaction that is rolled back
                                    ' after it has collected the ids of the deleted elements
                                    Dim DeletedFloorIDList As List(Of ElementId)
                                    ' Revit refuses to start a Transaction while another is open,
                                    ' and a SubTransaction needs an enclosing Transaction. The
                                    ' flag picks whichever one fits the caller's state.
                                    If AsSubtransaction = False Then
                                        Using trans = New Transaction(MyDoc, "FloorSketchRetrieval")
                                            If (trans.Start() = TransactionStatus.Started) Then
                                                ' Delete returns the ids of the floor and of
                                                ' everything deleted with it, which includes its
                                                ' sketch curves. These ids must be collected before
                                                ' the rollback.
                                                DeletedFloorIDList = MyDoc.Delete(floorElem.Id).ToList()
                                                ' The rollback restores the floor and its sketch, so
                                                ' the model is left as it was. That is also why the
                                                ' ids can be resolved to elements afterwards.
                                                trans.RollBack()
                                            End If
                                        End Using
                                    Else
                                        Using trans = New SubTransaction(MyDoc)
                                            If (trans.Start() = TransactionStatus.Started) Then
                                                DeletedFloorIDList = MyDoc.Delete(floorElem.Id).ToList()
                                                trans.RollBack()
                                            End If
                                        End Using
                                    End If
                                    For Each ElemeId As ElementId In DeletedFloorIDList
                                        ' keep the model curves of the sketch
                                        Dim modelArc As ModelCurve = Nothing
                                        ' GetElement works here only because the rollback has
                                        ' already brought these elements back.
                                        Dim CurrentElem As Element = MyDoc.GetElement(ElemeId)
                                        modelArc = TryCast(CurrentElem, ModelCurve)
                                        ' Only model curves are kept. Other dependents removed
                                        ' with the floor are skipped.
                                        If modelArc IsNot Nothing Then
                                            TempCurveList.Add(modelArc.GeometryCurve)
                                        End If
                                    Next
                                Catch ex As Exception
                                    Dim errorstring As String = ""
                                End Try
                                Dim SketchOutlineCurve As String = ListOfCurvesToString(TempCurveList)
                                locInfo.SketchOutline = SketchOutlineCurve

                                Dim BBox As BoundingBoxXYZ = currentElement.BoundingBox(MyDoc.ActiveView)
                                If Not (BBox Is Nothing) Then
                                    Try
                                        ' this will reset the location to the center of the shape
                                        locInfo.StartPoint = (BBox.Min + BBox.Max) / 2.0

                                    Catch ex As Exception
                                        Dim errorstring As String = ""
                                    End Try
                                End If
                            ElseIf ceilingElem IsNot Nothing Then
                                ' Ceilings export only a fixed message and the box centre, with no
                                ' outline curves.
                                locInfo.LocationType = "CEILING_EDITOR"
                                ' get and fill the text for our "don't know what to do call"
                                locInfo.SketchOutline = "CEILING SKETCHES ARE NOT SUPPORTED BY THE AUTODESK API"

                                Dim BBox As BoundingBoxXYZ = currentElement.BoundingBox(MyDoc.ActiveView)
                                If Not (BBox Is Nothing) Then
                                    Try
                                        ' this will reset the location to the center of the shape
                                        locInfo.StartPoint = (BBox.Min + BBox.Max) / 2.0

                                    Catch ex As Exception
                                        Dim errorstring As String = ""
                                    End Try
                                End If
                            ElseIf RCloud IsNot Nothing Then
                                locInfo.LocationType = "CURVELIST"
                                Dim crvlist As List(Of Curve) = RCloud.GetSketchCurves
                                Dim SketchOutlineCurve As String = ListOfCurvesToString(crvlist)
                                locInfo.SketchOutline = SketchOutlineCurve

                                Dim BBox As BoundingBoxXYZ = currentElement.BoundingBox(MyDoc.ActiveView)
                                If Not (BBox Is Nothing) Then
                                    Try
                                        ' this will reset the location to the center of the shape
                                        locInfo.StartPoint = (BBox.Min + BBox.Max) / 2.0

                                    Catch ex As Exception
                                        Dim errorstring As String = ""
                                    End Try
                                End If

                                '=======================================================================
                                ' Get our best guess for a good point of the object, if possible
                                '=======================================================================
                            Else
                                Try
                                    ' check to see if this element is tied to a view.
                                    If currentElement.ViewSpecific = True Then
                                        ' A view-specific element is measured in its owner view
                                        ' rather than the active view. If no box comes back,
                                        ' StartPoint and LocationType stay as they were.
                                        Dim BBox As BoundingBoxXYZ = currentElement.BoundingBox(MyDoc.GetElement(currentElement.OwnerViewId))
                                        If Not (BBox Is Nothing) Then
                                            Try
                                                ' this will reset the location to the center of the shape
                                                locInfo.StartPoint = (BBox.Min + BBox.Max) / 2.0
                                                locInfo.LocationType = "POINT"
                                            Catch ex As Exception
                                                Dim errorstring As String = ""
                                                ' LET'S JUST MARK IT AS UNKNOWN LOCATION,
                                                ' (contained by some view somewhere)
                                                locInfo.StartPoint = New XYZ(0, 0, 0)
                                                locInfo.LocationType = "UNKNOWN"
                                            End Try
                                        End If
                                    Else
                                        ' LET'S JUST MARK IT AS UNKNOWN LOCATION,
                                        locInfo.StartPoint = New XYZ(0, 0, 0)
                                        locInfo.LocationType = "UNKNOWN"
                                    End If
                                Catch ex As Exception
                                    ' LET'S JUST MARK IT AS UNKNOWN LOCATION,
                                    ' assigned to coordinate zero, zero, zero
                                    locInfo.StartPoint = New XYZ(0, 0, 0)
                                    locInfo.LocationType = "UNKNOWN"

                                End Try
                            End If
                            '=======================================================================
                            '*************  (ABOVE LINE) BLOCK 107 ENDS ABOVE *************
                            '=======================================================================
                        End If
                    End If
                End If

                '=======================================================================
                ' added this code to pull location for "importinstance component objects
                Try
                    ' This runs after the whole chain above. For an ImportInstance, the origin of
                    ' its total transform replaces any point found there.
                    Dim ImportInstanceDef As ImportInstance = TryCast(currentElement, ImportInstance)
                    If ImportInstanceDef IsNot Nothing Then
                        Dim MyImportTransform As Transform = ImportInstanceDef.GetTotalTransform
                        If Not (MyImportTransform Is Nothing) Then
                            locInfo.StartPoint = MyImportTransform.Origin
                            locInfo.LocationType = "POINT"
                        End If
                    End If
                Catch ex As Exception
                    Dim errorstring As String = ""
                End Try
                ' end of new code
                '=======================================================================

            Else

                ' BLOCK 109: get the location curve of the element
                Dim TempLocationCurve As Curve = cCurve.Curve
                ' the below command fills the location data from the curve
                locInfo = EditLocationInfoFromCurve(locInfo, TempLocationCurve, generaltools, UnitsDoc)

                ' Accommodate all the linked locations
                ' based on the link transform and the active transform
                ' --------------------------------------------------------
                If UnitsDoc.PathName <> MyDoc.PathName Then

                    ' The unrotated start and end are saved before the first pass overwrites
                    ' locInfo, so every copy is built from the same base points.
                    Dim CurrentPoint As XYZ = locInfo.StartPoint
                    Dim CurrentEndPoint As XYZ = locInfo.EndPoint

                    Dim FirstPassFlag As Boolean = True
                    ' The first transform is treated as the primary placement, and each later one
                    ' adds a copy. This matches temptransform being First of this same list.
                    For Each tran In ListOfAllLinkTransform
                        Dim temprotation As Double
                        If FirstPassFlag = True Then
                            FirstPassFlag = False

                            ' get the rotation
                            temprotation = Math.Atan2(temptransform.BasisX.Y, temptransform.BasisX.X)
                            Dim temporigin As XYZ = temptransform.Origin
                            ' get the rotation matrix from this link's perspective
                            ' then rotate the coordinate system for the primary
                            ' (first instance) so your points are the same for both our
                            ' primary placement and also our copy placement
                            Dim rotatetransform As Transform = Transform.CreateRotationAtPoint(XYZ.BasisZ, temprotation, temporigin)
                            ' The points turn about the vertical axis through the link origin, so
                            ' Z is unchanged.
                            locInfo.StartPoint = rotatetransform.OfPoint(locInfo.StartPoint)
                            locInfo.EndPoint = rotatetransform.OfPoint(locInfo.EndPoint)
                        Else
                            ' Just populate the data in the secondary copy placements
                            ' not the original primary base location instance
                            ' but for all copy instances
                            ' Use the base origin of the current link
                            ' and displace that "origin" the amount of the 
                            ' difference between the current link and
                            ' the tran current base link
                            Dim instancetpt As XYZ = New XYZ(CurrentPoint.X - temptransform.Origin.X + tran.Origin.X,
                                                      CurrentPoint.Y - temptransform.Origin.Y + tran.Origin.Y,
                                                      CurrentPoint.Z - temptransform.Origin.Z + tran.Origin.Z)
                            Dim instanceEDpt As XYZ = New XYZ(CurrentEndPoint.X - temptransform.Origin.X + tran.Origin.X,
                                                      CurrentEndPoint.Y - temptransform.Origin.Y + tran.Origin.Y,
                                                      CurrentEndPoint.Z - temptransform.Origin.Z + tran.Origin.Z)
                            ' Rotate your other instance orientations from the first
                            ' get the rotation
                            temprotation = Math.Atan2(tran.BasisX.Y, tran.BasisX.X)
                            Dim temporigin As XYZ = tran.Origin
                            ' get the rotation matrix from this link's perspective
                            Dim rotatetransform As Transform = Transform.CreateRotationAtPoint(XYZ.BasisZ, temprotation, temporigin)
                            instancetpt = rotatetransform.OfPoint(instancetpt)
                            ' A copy that lands on the primary point, within Revit's tolerance, is
                            ' not listed, so no alternate repeats the primary location.
                            If instancetpt.IsAlmostEqualTo(locInfo.StartPoint) Then
                            Else
                                ListOfAlternateStartPoints.Add(instancetpt)
                            End If
                            instanceEDpt = rotatetransform.OfPoint(instanceEDpt)
                            If instanceEDpt.IsAlmostEqualTo(locInfo.EndPoint) Then
                            Else
                                ' when an alternate location is the same as the
                                ' origin location (you have a one directional link)
                                ' as opposed to a two way link
                                ' THEN we have a FAMILY of possible EndPoint locations
                                ' BUT we won't know their true orientation until we 
                                ' define the topology
                                ListOfAlternateEndPoints.Add(instanceEDpt)
                            End If
                        End If
                    Next
                    ' With no copies, AlternateStartPoints and AlternateEndPoints keep whatever
                    ' LocationInformation starts with.
                    If ListOfAlternateStartPoints.Count > 0 Then
                        locInfo.AlternateStartPoints = ListOfAlternateStartPoints
                    End If
                    If ListOfAlternateEndPoints.Count > 0 Then
                        locInfo.AlternateEndPoints = ListOfAlternateEndPoints
                    End If

                End If


                ' ***************************************************
                ' Get the list of connected elements (IDs) for each end of the piece based on Connector 
                ' Manager Data 
                ' ***************************************************

                locInfo.StartConnectedElementGUIDs = GetConnectedIDs(currentElement, locInfo.StartPoint, cCurve, 0)
                locInfo.EndConnectedElementGUIDs = GetConnectedIDs(currentElement, locInfo.EndPoint, cCurve, 1)

            End If
        Else
            locInfo.LocationType = "POINT"
            ' Point elements take a plain shift by the first link origin. For example, (2,3,0)
            ' with origin (10,5,0) gives (12,8,0).
            locInfo.StartPoint = New XYZ(cPoint.Point.X + LinkDeltaX, cPoint.Point.Y + LinkDeltaY,
                                         cPoint.Point.Z + LinkDeltaZ)
            ' Accommodate all the linked locations
            ' based on the link transform and the active transform
            ' --------------------------------------------------------
            If UnitsDoc.PathName <> MyDoc.PathName Then
                Dim FirstPassFlag As Boolean = True
                For Each tran In ListOfAllLinkTransform
                    Dim temprotation As Double
                    If FirstPassFlag = True Then
                        FirstPassFlag = False

                        ' get the rotation
                        temprotation = Math.Atan2(temptransform.BasisX.Y, temptransform.BasisX.X)
                        Dim temporigin As XYZ = temptransform.Origin
                        ' get the rotation matrix from this link's perspective
                        ' then rotate the coordinate system for the primary
                        ' (first instance) so your points are the same for both our
                        ' primary placement and also our copy placement
                        Dim rotatetransform As Transform = Transform.CreateRotationAtPoint(XYZ.BasisZ, temprotation, temporigin)
                        locInfo.StartPoint = rotatetransform.OfPoint(locInfo.StartPoint)
                    Else
                        ' Just populate the data in the secondary copy placements
                        ' not the original primary base location instance
                        ' but for all copy instances
                        Dim instancetpt As XYZ = New XYZ(cPoint.Point.X + tran.Origin.X,
                                                  cPoint.Point.Y + tran.Origin.Y,
                                                  cPoint.Point.Z + tran.Origin.Z)
                        ' Rotate your other instance orientations from the first
                        ' get the rotation
                        temprotation = Math.Atan2(tran.BasisX.Y, tran.BasisX.X)
                        Dim temporigin As XYZ = tran.Origin
                        ' get the rotation matrix from this link's perspective
                        Dim rotatetransform As Transform = Transform.CreateRotationAtPoint(XYZ.BasisZ, temprotation, temporigin)
                        instancetpt = rotatetransform.OfPoint(instancetpt)
                        If instancetpt.IsAlmostEqualTo(locInfo.StartPoint) Then
                        Else
                            ListOfAlternateStartPoints.Add(instancetpt)
                        End If
                    End If
                Next
                If ListOfAlternateStartPoints.Count > 0 Then
                    locInfo.AlternateStartPoints = ListOfAlternateStartPoints
                End If
            End If

            '=============================================================
            ' set the FAMILY_INSTANCE rotation of a fixed point object
            ' (furniture, doors, fixtures, etc) from its HAND ORIENTATION.
            ' If the facing orientation has no X or Y part, the hand
            ' orientation is turned 90 degrees first.
            ' The angle is exported in degrees.
            '=============================================================
            Dim FamInst As FamilyInstance = TryCast(currentElement, FamilyInstance)
            If FamInst IsNot Nothing Then
                Dim FacingDirection As XYZ = New XYZ()
                FacingDirection = FamInst.FacingOrientation
                Dim HandDirection As XYZ = New XYZ()
                HandDirection = FamInst.HandOrientation
                ' The facing vector has no X or Y part below 0.0001, so it points straight up or
                ' down. The hand vector is then turned -90° in plan, (x,y) to (y,-x). For example,
                ' (1,0,0) becomes (0,-1,0).
                If Math.Abs(FacingDirection.X) < 0.0001 And Math.Abs(FacingDirection.Y) < 0.0001 Then
                    HandDirection = New XYZ(HandDirection.Y, -HandDirection.X, HandDirection.Z)
                    FacingDirection = New XYZ(HandDirection.Y, -HandDirection.X, HandDirection.Z)
                End If
                ' The result is the hand angle in the element's own document, in degrees from -180
                ' to 180, rounded to 3 places. For example, a hand of (0,1,0) gives 90.0. The link
                ' rotation is not added.
                Dim HandAngle As Double = Math.Atan2(HandDirection.Y, HandDirection.X)
                locInfo.Rotation = Math.Round(HandAngle * 180.0 / Math.PI, 3)
            End If

        End If
        '************* OUTER BLOCK 110 BEGINS AT THE LINE BELOW **************  

        Dim vp As Viewport = TryCast(currentElement, Viewport)
        ' The blocks from here on run for every element, and each later match overwrites the
        ' location found earlier.
        If vp Is Nothing Then
            ' not placed on a sheet as a viewport: keep the location found above
        Else
            ' if this is used by a sheet
            locInfo.LocationType = "POINT"
            ' Get the sheet
            Dim sheet As ViewSheet = TryCast(vp.Document.GetElement(vp.OwnerViewId), ViewSheet)

            ' ***************************************************************************
            ' see https://forums.autodesk.com/t5/revit-api-forum/get-viewsheet-from-viewport/m-p/3249498
            ' if it fails, then we get the data a slightly different way
            '    get sheet in which viewport is placed
            ' ***************************************************************************
            If sheet Is Nothing Then
                ' get sheet in which viewport is placed
                sheet = generaltools.GetViewSheetFromViewport(vp, UnitsDoc) ' As ViewSheet

            End If
            ' ***************************************************************************
            ' if it still fails, leave the location as it is
            ' ***************************************************************************
            If sheet Is Nothing Then
            Else
                ' get the position of the viewport in relation to the sheet
                locInfo.StartPoint = generaltools.GetViewPositionOnSheet(currentElement, sheet, False, UnitsDoc)

            End If
        End If

        '=======================================================================
        ' this code added to address text tagging for these items
        '=======================================================================
        ' Get the tag locations for elements
        Dim IndependentTextTag As IndependentTag = TryCast(currentElement, IndependentTag)
        ' Tag heads take only the first link's shift, with no rotation and no copies.
        If Not IndependentTextTag Is Nothing Then
            If Not (IndependentTextTag.TagHeadPosition Is Nothing) Then
                locInfo.LocationType = "POINT"
                locInfo.StartPoint = New XYZ(IndependentTextTag.TagHeadPosition.X + LinkDeltaX,
                                             IndependentTextTag.TagHeadPosition.Y + LinkDeltaY,
                                             IndependentTextTag.TagHeadPosition.Z + LinkDeltaZ)
            End If
        End If

        '=======================================================================
        ' this code added to address text notes
        '=======================================================================
        Dim TextNoteIndependentTextTag As TextNote = TryCast(currentElement, TextNote)
        If Not TextNoteIndependentTextTag Is Nothing Then
            If Not (TextNoteIndependentTextTag.Coord Is Nothing) Then
                locInfo.LocationType = "POINT"
                locInfo.StartPoint = New XYZ(TextNoteIndependentTextTag.Coord.X + LinkDeltaX,
                       TextNoteIndependentTextTag.Coord.Y + LinkDeltaY,
                       TextNoteIndependentTextTag.Coord.Z + LinkDeltaZ)
            End If
        End If

        '=======================================================================
        ' wires: export the list of vertices
        '=======================================================================
        Dim WireData As Electrical.Wire = TryCast(currentElement, Electrical.Wire)
        If WireData IsNot Nothing Then

            ' Wires keep the LocationType set above. Only the vertex list is replaced.
            locInfo.CurvePointsList.Clear()
            ' With zero vertices the loop does not run, and the list stays empty.
            For i = 0 To WireData.NumberOfVertices - 1
                Dim vertex As XYZ = WireData.GetVertex(i)
                locInfo.CurvePointsList.Add(New XYZ(vertex.X + LinkDeltaX, vertex.Y + LinkDeltaY,
                                                    vertex.Z + LinkDeltaZ))
            Next
        End If

        Dim panelElem As Panel = TryCast(currentElement, Panel)
        If panelElem IsNot Nothing Then
            locInfo.LocationType = "POINT"
            locInfo.StartPoint = New XYZ(panelElem.Transform.Origin.X + LinkDeltaX, panelElem.Transform.Origin.Y + LinkDeltaY,
                                         panelElem.Transform.Origin.Z + LinkDeltaZ)
        End If
        ' These fields are cleared on every path, so anything EditLocationInfoFromCurve put in
        ' them is not exported.
        locInfo.CurrentLevel = Nothing
        locInfo.StartTangent = Nothing
        locInfo.EndTangent = Nothing
        locInfo.NormalAtUV = Nothing
        locInfo.SourceHostElement = Nothing
        locInfo.SourceReference = Nothing
        locInfo.SourceVectorDirection = Nothing

        ' The identity comes from the element's own document, which for a linked element is the
        ' link rather than the host.
        locInfo.SourceElementID = currentElement.Id
        locInfo.SourceElementGUID = currentElement.UniqueId.ToString
        locInfo.SourceElementDocumentName = GetDocCentralName(currentElement.Document)

        GetLocationInfoFromElement = locInfo
    End Function
#Enable Warning BC42105, BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths

    ''' <summary>
    ''' Returns "[(c)(c)][(c)]", one bracket pair per loop, and "" for Nothing or an empty list. It
    ''' reads the form fields currentElement and MyDoc, so those must hold the element being
    ''' exported.
    ''' </summary>
    Private Function ListOfCurveLoopsToString(ByVal TempCurveLoopList As List(Of CurveLoop)) As String
        ' format: [(curve)(curve)...][(curve)...]
        ' This function gets a string rendition of your list of Curve loops
        If TempCurveLoopList Is Nothing Then Return ""
        Dim TempCurveListStr As String = ""
        Dim StrList As List(Of String) = New List(Of String)

        ' On an exception the pieces built so far are still joined. The result can then end inside
        ' an open bracket.
        Try
            For Each CurLoop As CurveLoop In TempCurveLoopList
                StrList.Add("[")
                For Each Curv As Curve In CurLoop
                    StrList.Add("(")
                    StrList.Add(GetCurveString(Curv, currentElement.Id.IntegerValue.ToString(),
                                GetFamilyStringFromElement(currentElement, MyDoc),
                                GetTypeStringFromElement(currentElement, MyDoc), True))
                    StrList.Add(")")
                Next
                StrList.Add("]")
            Next
        Catch ex As Exception
            Dim myerror As String = ex.Message
        End Try
        For Each Strng As String In StrList
            TempCurveListStr = TempCurveListStr & Strng
        Next
        ListOfCurveLoopsToString = TempCurveListStr
    End Function

    ''' <summary>
    ''' Returns "(c)(c)", and "" for Nothing or an empty list. It has the same field dependence and
    ''' partial-result rule as the loop version.
    ''' </summary>
    Private Function ListOfCurvesToString(ByVal TempCurveList As List(Of Curve)) As String
        ' format: (curve)(curve)...
        ' This function gets a string rendition of your list of Curves or Arcs
        If TempCurveList Is Nothing Then Return ""
        Dim TempCurveListStr As String = ""
        Dim StrList As List(Of String) = New List(Of String)

        Try
            For Each Curv As Curve In TempCurveList
                StrList.Add("(")
                StrList.Add(GetCurveString(Curv, currentElement.Id.IntegerValue.ToString(),
                                GetFamilyStringFromElement(currentElement, MyDoc),
                                GetTypeStringFromElement(currentElement, MyDoc), True))
                StrList.Add(")")
            Next
        Catch ex As Exception
            Dim myerror As String = ex.Message
        End Try
        For Each Strng As String In StrList
            TempCurveListStr = TempCurveListStr & Strng
        Next
        ListOfCurvesToString = TempCurveListStr
    End Function

#Disable Warning BC42105
    ''' <summary>
    ''' Returns the UniqueIds found at one end of a linear element. CurveEndID 0 means the start and
    ''' 1 means the end. Cable trays, ducts, pipes and conduits use the connector nearest to the
    ''' point. Other elements use the joins of the location curve.
    ''' </summary>
    Private Function GetConnectedIDs(ByVal CurrentLinearElement As Element, ByVal ConnectorLocation As XYZ,
                                     ByVal TempLocationCurve As LocationCurve,
                                     ByVal CurveEndID As Integer) As List(Of String)
        ' returns a list of element IDs joined to Endpoint 0 for CurveEndId=0, EndPoint 1 for CurveEndID 1

        Dim idList As List(Of String) = New List(Of String)()

        ' Does this element have connectors?
        ' if an element does not have connectors, but is 
        '       connected and has the same coincident point
        '       at the endpoint, make sure you output that 
        '       point.
        '           This does not mean that every 
        '           element drawn with the same coincident points
        '           is connected to each other.
        ' However, if they actually can be connected
        '               to one another, then they can be fabricated
        '               to share a common point, thus making a discrete
        '               connectivity item.
        '               At the RVT export stage, you can use
        '               the rvt itself to let you know which points are discretely
        '               connected.

        Dim TempConnector As Connector
        Dim NewConnector As Connector
        Dim TempDist As Double
        Dim NewDist As Double
        ' This returns Nothing rather than an empty list, so callers must test for Nothing.
        If ConnectorLocation Is Nothing Then
            ' this location (an endpoint) has no XYZ coordinates?
            Return Nothing
        End If

        Dim ccable As Electrical.CableTray = TryCast(CurrentLinearElement, Electrical.CableTray)
        If ccable IsNot Nothing Then
            ' find the connector nearest to this end
            Dim eIterator3 As ConnectorSetIterator = ccable.ConnectorManager.Connectors.ForwardIterator()
            ' -1 marks that no connector has been read yet, since a distance is never negative.
            ' With the strict < test, a tie keeps the earlier connector. For example, connectors
            ' at (0,0,0) and (10,0,0) with the point at (9.9,0,0) pick the second one.
            TempDist = -1
            While eIterator3.MoveNext()
                If TempDist = -1 Then
                    TempConnector = eIterator3.Current
                    TempDist = TempConnector.Origin.DistanceTo(ConnectorLocation)
                Else
                    NewConnector = eIterator3.Current
                    NewDist = NewConnector.Origin.DistanceTo(ConnectorLocation)
                    If NewDist < TempDist Then
                        TempConnector = NewConnector
                        TempDist = NewDist
                    End If
                End If
            End While
            idList = GetGUIDsFromConnector(TempConnector, CurrentLinearElement.UniqueId.ToString, CurrentLinearElement.GetTypeId)
            Return idList
        Else
            Dim duct As Mechanical.Duct = TryCast(CurrentLinearElement, Mechanical.Duct)
            If duct IsNot Nothing Then
                Dim eIterator As ConnectorSetIterator = duct.ConnectorManager.Connectors.ForwardIterator()
                TempDist = -1
                While eIterator.MoveNext
                    If TempDist = -1 Then
                        TempConnector = eIterator.Current
                        TempDist = TempConnector.Origin.DistanceTo(ConnectorLocation)
                    Else
                        NewConnector = eIterator.Current
                        NewDist = NewConnector.Origin.DistanceTo(ConnectorLocation)
                        If NewDist < TempDist Then
                            TempConnector = NewConnector
                            TempDist = NewDist
                        End If
                    End If
                End While
                idList = GetGUIDsFromConnector(TempConnector, CurrentLinearElement.UniqueId.ToString,
                                               CurrentLinearElement.GetTypeId)
                Return idList
            Else
                Dim pipe As Plumbing.Pipe = TryCast(CurrentLinearElement, Plumbing.Pipe)
                If pipe IsNot Nothing Then
                    Dim eIterator As ConnectorSetIterator = pipe.ConnectorManager.Connectors.ForwardIterator()
                    TempDist = -1
                    While eIterator.MoveNext
                        If TempDist = -1 Then
                            TempConnector = eIterator.Current
                            TempDist = TempConnector.Origin.DistanceTo(ConnectorLocation)
                        Else
                            NewConnector = eIterator.Current
                            NewDist = NewConnector.Origin.DistanceTo(ConnectorLocation)
                            If NewDist < TempDist Then
                                TempConnector = NewConnector
                                TempDist = NewDist
                            End If
                        End If
                    End While
                    idList = GetGUIDsFromConnector(TempConnector, CurrentLinearElement.UniqueId.ToString,
                                                   CurrentLinearElement.GetTypeId)
                    Return idList
                Else
                    Dim condu As Electrical.Conduit = TryCast(CurrentLinearElement, Electrical.Conduit)
                    If condu IsNot Nothing Then
                        Dim eIterator As ConnectorSetIterator = condu.ConnectorManager.Connectors.ForwardIterator()
                        TempDist = -1
                        While eIterator.MoveNext
                            If TempDist = -1 Then
                                TempConnector = eIterator.Current
                                TempDist = TempConnector.Origin.DistanceTo(ConnectorLocation)
                            Else
                                NewConnector = eIterator.Current
                                NewDist = NewConnector.Origin.DistanceTo(ConnectorLocation)
                                If NewDist < TempDist Then
                                    TempConnector = NewConnector
                                    TempDist = NewDist
                                End If
                            End If
                        End While
                        idList = GetGUIDsFromConnector(TempConnector, CurrentLinearElement.UniqueId.ToString,
                                                       CurrentLinearElement.GetTypeId)
                        Return idList
                    Else
                        ' the element has no connector manager:
                        ' return the elements joined at this end of the location curve
                        Dim ValueList As List(Of String) = New List(Of String)()
                        ' ElementsAtJoin(0) lists what is joined at the curve start and
                        ' ElementsAtJoin(1) what is joined at its end.
                        Dim ConnectorElementIds As ElementArray = TempLocationCurve.ElementsAtJoin(CurveEndID) ' Index 0 means the orientation of the curve itself beginning from the start point.
                        For Each item As Element In ConnectorElementIds
                            ' The element itself can appear in its own join list, so it is
                            ' filtered out by UniqueId.
                            If item.UniqueId.ToString() <> CurrentLinearElement.UniqueId.ToString() Then
                                ValueList.Add(item.UniqueId.ToString())
                            End If
                        Next
                        Return ValueList
                    End If
                End If
            End If
        End If
    End Function
#Enable Warning BC42105


End Class
