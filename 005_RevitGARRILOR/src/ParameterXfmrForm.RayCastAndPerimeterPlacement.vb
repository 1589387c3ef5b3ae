' Casts rays through a 3D view to place point locations on the faces they hit, and builds
' perimeter rays that march along the boundary of the room or space under each given location.
' GetPerimeterRays turns each received location into PointRayPair entries spaced along connected
' boundary segments. GetLocationInfoAtAtRayTrace takes one such ray, keeps the nearest accepted
' hit, and returns its point, normal and rotation in host coordinates. GetRoomFromXYZ maps a host
' point into each listed document and searches rooms by phase. All three share form-level state:
' MyDoc, the progress bar, the cancel button, the HasCancelled flag, and the document and link
' lists.
Imports System.ComponentModel
Imports System.Exception
Imports System.Reflection
Imports System.Reflection.Emit
Imports System.Text.RegularExpressions
Imports System.Windows
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System.Windows.Forms
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Architecture
Imports System.Math
Imports System.Collections.Concurrent

Partial Public Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form

    'Just use variables at the form level for now

    Private Function GetLocationInfoAtAtRayTrace(RayToSend As PointRayPair, MyLinkedDoc As Document, My3Dview As View3D) As LocationInformation
        ' The result starts with StartPoint set to Nothing. Every branch below that returns
        ' ThisLocation without a usable hit leaves it that way, so a Nothing StartPoint marks "no
        ' placement".
        Dim ThisLocation As LocationInformation
        ThisLocation = New LocationInformation
        ThisLocation.StartPoint = Nothing

        Dim CurrentVector As XYZ
        Dim CurrentPoint As XYZ
        Dim ShortestPoint As XYZ
        CurrentVector = RayToSend.RayDirection
        CurrentPoint = RayToSend.SourcePoint
        ' A ray with no direction or no source point cannot be cast, so an empty location comes
        ' back at once.
        If CurrentVector Is Nothing Or CurrentPoint Is Nothing Then
            Return ThisLocation
        End If

        Dim ella As IList
        Try
            Dim IntersectorA As ReferenceIntersector
            ' The intersector is built on the given 3D view with no element filter, so Find
            ' returns every reference along the ray; filtering by category and distance happens in
            ' the loop below.
            IntersectorA = New ReferenceIntersector(My3Dview)
            ella = IntersectorA.Find(CurrentPoint, CurrentVector)
        Catch ex As Exception
            ' If the intersector cannot be built, the user is told, and Exit Function returns
            ' Nothing rather than an empty LocationInformation.
            MsgBox("There was an error accessing a valid 3D view.  If you continue to receive this error, contact support@addin-support.example." & vbNewLine & "Error: " & ex.Message, , "Raytrace Element Creator")
            Exit Function
        End Try


        'Now, check only for the closest
        If ella.Count > 0 Then

            ' The first hit seeds shortestRef. A distance of 2000 acts as the "nothing found yet"
            ' marker, so a hit 2000 or more units away can never be chosen.
            Dim myContext As ReferenceWithContext = TryCast(ella.Item(0), ReferenceWithContext)
            Dim myRef As Reference = myContext.GetReference()
            Dim shortestDistance As Double
            shortestDistance = 2000
            Dim LocationId As Integer
            LocationId = 0
            Dim shortestRef As Reference = myRef
            Dim FoundHostElement As Element
            FoundHostElement = Nothing
            For LocationId = 0 To (ella.Count - 1)
                Dim myContextA As ReferenceWithContext = TryCast(ella.Item(LocationId), ReferenceWithContext)
                Dim myRefA As Reference = myContextA.GetReference()
                Dim CurrentIntersectElement As Element = MyLinkedDoc.GetElement(myRefA.ElementId)


                'Check if the found reference matches my category goal.  No point tracing to walls if I want to find ceilings
                If CurrentVector.IsAlmostEqualTo(XYZ.BasisZ) Or CurrentVector.IsAlmostEqualTo(-XYZ.BasisZ) Then
                    If Not CurrentIntersectElement.Category.Id.IntegerValue = -2000038 And Not CurrentIntersectElement.Category.Id.IntegerValue = -2000032 Then
                        Continue For
                    End If
                Else
                    If Not CurrentIntersectElement.Category.Id.IntegerValue = -2000011 And Not CurrentIntersectElement.Category.Id.IntegerValue = -2000170 And Not CurrentIntersectElement.Category.Id.IntegerValue = -2000171 Then
                        Continue For
                    End If

                End If


                Dim myDistance As Double
                myDistance = 2000
                Dim myPoint As XYZ = myRefA.GlobalPoint
                If myPoint Is Nothing Then
                    Continue For
                Else
                    If CurrentVector.IsAlmostEqualTo(XYZ.BasisZ) Or CurrentVector.IsAlmostEqualTo(-XYZ.BasisZ) Then
                        ' Vertical rays measure only the Z gap, while other rays measure the plan
                        ' (XY) distance and ignore height. For example, source (0,0,3) and hit
                        ' (3,4,5) give a plan distance of 5.
                        myDistance = (Math.Abs(CurrentPoint.Z - myPoint.Z))
                    Else
                        myDistance = Math.Sqrt(((CurrentPoint.X - myPoint.X) * (CurrentPoint.X - myPoint.X)) + ((CurrentPoint.Y - myPoint.Y) * (CurrentPoint.Y - myPoint.Y)))

                    End If
                End If

                ' A hit without a UV point is skipped, because the UV is needed later to evaluate
                ' the face normal.
                Dim myUV As UV = myRefA.UVPoint
                If myUV Is Nothing Then
                    Continue For
                End If

                ' The comparison is strictly less-than, so when two hits are equally close the
                ' earlier one in the Find results is kept.
                If myDistance < shortestDistance Then
                    shortestRef = myRefA
                    FoundHostElement = MyLinkedDoc.GetElement(shortestRef.ElementId)
                    ShortestPoint = shortestRef.GlobalPoint
                    shortestDistance = myDistance
                End If
            Next
            ' If no hit passed the filters, shortestRef is still the unfiltered first hit but
            ' ShortestPoint was never set, so the check below returns an empty location.
            Dim is1 = MyLinkedDoc.GetElement(shortestRef)

            If ShortestPoint Is Nothing Then
                Return ThisLocation
            End If
            Dim shortestGeo = is1.GetGeometryObjectFromReference(shortestRef)
            If shortestGeo Is Nothing Then
                MsgBox("Unable to find geometry to analyze for current element:" & is1.Name, , "Geometry Missing")
                Return ThisLocation
            End If
            Dim uv1 = shortestRef.UVPoint

            Dim shortestFace As Face = TryCast(shortestGeo, Face)
            If shortestFace Is Nothing Then
                Return ThisLocation
            End If
            ' ComputeDerivatives at the hit UV gives a transform whose BasisZ is the face normal
            ' at that spot.
            Dim faceNormal = shortestFace.ComputeDerivatives(uv1).BasisZ
            Dim faceNormalRotated As XYZ
            Dim BisectionNormal As XYZ
            If CurrentVector.IsAlmostEqualTo(XYZ.BasisZ) Or CurrentVector.IsAlmostEqualTo(-XYZ.BasisZ) Then

            Else
                Dim RayAngle As Double
                ' This is the plan angle between the reversed ray and the normal, folded into
                ' 0..π. Above π/2 the normal points away from the ray source, so it is flipped to
                ' face back toward it. Example: ray (1,0,0) reversed has angle π, normal (1,0,0)
                ' has angle 0, the difference π is over π/2, and the normal becomes (-1,0,0).
                RayAngle = Abs(Math.Atan2(-CurrentVector.Y, -CurrentVector.X) - Math.Atan2(faceNormal.Y, faceNormal.X))
                If RayAngle > PI Then
                    RayAngle = Abs(RayAngle - (2 * PI))
                End If
                If RayAngle > PI / 2 Then
                    faceNormal = -faceNormal
                End If
            End If
            ' The normal is rotated +90° in plan to give the direction stored as
            ' SourceVectorDirection. For example, normal (1,0,0) gives (0,1,0).
            faceNormalRotated = New XYZ(-faceNormal.Y, faceNormal.X, faceNormal.Z)
            BisectionNormal = New XYZ(faceNormal.Y, -faceNormal.X, faceNormal.Z)
            If CurrentVector.IsAlmostEqualTo(XYZ.BasisZ) Or CurrentVector.IsAlmostEqualTo(-XYZ.BasisZ) Then
                Dim newZ As Double
                Try
                    ' For vertical rays the direction is rebuilt from the normal. Simplified, newZ
                    ' equals -nX - nY²/nZ; for a flat face with normal (0,0,1) that is 0, giving
                    ' direction (1,0,0).
                    newZ = ((faceNormal.X * ShortestPoint.X + faceNormal.Y * ShortestPoint.Y + faceNormal.Z * ShortestPoint.Z - faceNormal.X * (ShortestPoint.X + faceNormal.Z) - faceNormal.Y * (ShortestPoint.Y + faceNormal.Y)) / faceNormal.Z) - ShortestPoint.Z

                Catch ex As Exception
                    newZ = faceNormal.X
                End Try
                faceNormalRotated = New XYZ(faceNormal.Z, faceNormal.Y, newZ)
            Else
                faceNormalRotated = faceNormalRotated
            End If


            If RayToSend.IsPerimeterTrace Then
                ' Perimeter rays carry the boundary point they aim at. A hit more than 0.5 feet (6
                ' inches) from that point is rejected, so a ray that reaches some farther surface
                ' produces no placement.
                If RayToSend.BoundaryPoint.DistanceTo(New XYZ(ShortestPoint.X, ShortestPoint.Y, ShortestPoint.Z)) > (1 / 12) * 6 Then 'Check to see if the found location is within 6 inches of the expected location for the boundary.  
                    Return ThisLocation
                End If
            End If
            Try
                'First, check whether the existing document is the same as the one the source element is embedded.
                'If the same, the code can continue as normal
                If MyDoc.PathName = MyLinkedDoc.PathName Then
                    ThisLocation.SourceElementDocumentName = GetDocCentralName(MyDoc)
                Else  'If not, then the assumption is the source elements are being pulled from a different document and must be transformed to the current document before urther analysis.  The transformation is fixed in Revit API and so replicated here.  

                    ThisLocation.SourceElementDocumentName = GetDocCentralName(MyLinkedDoc)
                    Dim CurrentLinkTransform As Transform
                    ' The hit point goes from link to host coordinates by adding the link origin
                    ' and then rotating about that origin by the link's plan angle. Example:
                    ' origin (10,0,0), angle 90°, link point (1,0,0) becomes (11,0,0), then
                    ' (10,1,0) after the rotation.
                    CurrentLinkTransform = GetLinkTransform(MyLinkedDoc)
                    Dim CurrentLinkoffset As XYZ
                    CurrentLinkoffset = New XYZ(CurrentLinkTransform.Origin.X, CurrentLinkTransform.Origin.Y, CurrentLinkTransform.Origin.Z)


                    Dim X, Y, Z As Double
                    X = CurrentLinkoffset.X
                    Y = CurrentLinkoffset.Y
                    Z = CurrentLinkoffset.Z
                    ShortestPoint = New XYZ(ShortestPoint.X + X, ShortestPoint.Y + Y, ShortestPoint.Z + Z)

                    Dim RotationAngle As Double
                    ' Only rotation about Z is taken, read from the plan direction of BasisX; any
                    ' tilt in the link transform is not applied.
                    RotationAngle = Math.Atan2(CurrentLinkTransform.BasisX.Y, CurrentLinkTransform.BasisX.X)

                    Dim RotateOrigin As XYZ
                    RotateOrigin = CurrentLinkTransform.Origin
                    Dim CurrentRotateTransform = Transform.CreateRotationAtPoint(XYZ.BasisZ, RotationAngle, RotateOrigin)

                    ShortestPoint = CurrentRotateTransform.OfPoint(ShortestPoint)
                End If

                ' StartPoint is set only here, after the conversion, so a failure earlier in this
                ' Try still leaves an empty location.
                ThisLocation.StartPoint = ShortestPoint
                ThisLocation.EndPoint = Nothing
                ThisLocation.CurvePointsList = Nothing
                ThisLocation.LocationType = "POINT"
                ThisLocation.SourceReference = shortestRef
                ThisLocation.SourceVectorDirection = faceNormalRotated
                ThisLocation.SourceHostElement = FoundHostElement
                ThisLocation.NormalAtUV = faceNormal
                Dim RotationHorizontalAngle As Double
                ' Rotation is the plan angle of the normal in degrees, rounded to 3 places. For
                ' example, normal (0,1,0) gives 90.
                RotationHorizontalAngle = Math.Atan2(faceNormal.Y, faceNormal.X)

                ThisLocation.Rotation = Math.Round(RotationHorizontalAngle * 180 / PI, 3)
            Catch ex As Exception
                Dim Msg As String
                Msg = ""
            End Try
        End If

        Return ThisLocation
    End Function


    ''' <summary>
    ''' Returns the array of perimeter rays. The array starts with one slot, so when no point is
    ''' produced the result is that single entry, never filled. On cancel or a view error the result
    ''' is Nothing.
    ''' </summary>
    Private Function GetPerimeterRays(ReceivedListOfLocations As List(Of LocationInformation), MyLinkedDoc As Document, My3Dview As View3D, Spacing As Double, MinWallLength As Double, MinDevicesPerWall As Double, MinDistanceFromCorners As Double) As PointRayPair()
        Dim locationSpacingToUse As Double
        ' A spacing of zero would never move the walker forward, so it is replaced by 12^0, which
        ' is 1 foot.
        If Spacing = 0 Then
            locationSpacingToUse = 12 ^ 0
        Else
            locationSpacingToUse = Spacing
        End If

        'This array of pointray pairs to send back to the call
        Dim myPointRayPairarray(0) As PointRayPair
        ' PointsFinished counts the filled entries and is also the next index; each new point
        ' grows the array by one with ReDim Preserve.
        Dim PointsFinished As Integer = 0
        'Some corner and line test points
        Dim testNormalBottom As XYZ
        testNormalBottom = XYZ.BasisY

        Dim testNormalTop As XYZ
        testNormalTop = -XYZ.BasisY

        Dim testNormalLeft As XYZ
        testNormalLeft = -XYZ.BasisX

        Dim testNormalRight As XYZ
        testNormalRight = XYZ.BasisX

        Dim testNormalUp As XYZ
        testNormalUp = -XYZ.BasisY

        Dim testVectorZ As XYZ
        ' The probe ray that finds the surface under each location points straight down.
        testVectorZ = -XYZ.BasisZ

        ' The progress bar counts received locations. DoEvents runs on every tenth one so a click
        ' on the cancel button can set HasCancelled.
        ProgressBar1.Maximum = ReceivedListOfLocations.Count
        ProgressBar1.Value = 0
        ExcelCancelButton.Visible = True
        HasCancelled = False
        For Each CurrentLocation As LocationInformation In ReceivedListOfLocations
            If ProgressBar1.Value Mod 10 = 0 Then
                Application.DoEvents()
            End If
            ' On cancel the progress UI is reset and Exit Function returns Nothing, dropping any
            ' rays already built.
            If HasCancelled Then
                MsgBox("User Cancelled.", , "User Cancelled")
                HasCancelled = False
                ProgressBar1.Visible = False
                ExcelCancelButton.Visible = False
                ProgressBar1.Value = 0
                Me.Refresh()
                Exit Function
            End If

            ProgressBar1.Value = ProgressBar1.Value + 1
            ProgressBar1.Refresh()

            Dim HostElement As Element
            ' A room is looked up first with no phase element, then a space as fallback. Locations
            ' inside neither are skipped.
            HostElement = GetRoomFromXYZ(CurrentLocation.StartPoint, Nothing)
            If HostElement Is Nothing Then
                HostElement = GetSpaceFromXYZ(CurrentLocation.StartPoint)
            End If
            If HostElement Is Nothing Then
                Continue For
            End If

            Dim CurrentLinkTransform As Transform
            ' The start point is converted from host to link coordinates, the inverse of the
            ' conversion in GetLocationInfoAtAtRayTrace. The point is rotated by the negative link
            ' angle about the link origin, then the origin is subtracted. Example: host (10,1,0)
            ' with origin (10,0,0) and angle 90° becomes (11,0,0), then (1,0,0).
            CurrentLinkTransform = GetLinkTransform(MyLinkedDoc)
            Dim CurrentLinkoffset As XYZ
            CurrentLinkoffset = New XYZ(CurrentLinkTransform.Origin.X, CurrentLinkTransform.Origin.Y, CurrentLinkTransform.Origin.Z)
            'Save the current start point of the raytrace.  This will be done
            'In the event that a valid ray is not found and a null set is returned.
            'In that event, you want to keep the same start point for analysis on the next go around and not contaminate it with the newly linkedconverted startpoint
            Dim existingStartPointForLink As XYZ
            existingStartPointForLink = CurrentLocation.StartPoint


            If Not CurrentLinkTransform Is Nothing Then

                Dim CurrentRotationFromTransform As Double

                CurrentRotationFromTransform = Math.Atan2(CurrentLinkTransform.BasisX.Y, CurrentLinkTransform.BasisX.X)
                Dim RotatedOrigin As XYZ
                RotatedOrigin = CurrentLinkTransform.Origin

                Dim RevitRotationTransform As Transform
                RevitRotationTransform = Transform.CreateRotationAtPoint(XYZ.BasisZ, (-CurrentRotationFromTransform), RotatedOrigin)

                Dim RotatedStartPoint As XYZ
                RotatedStartPoint = RevitRotationTransform.OfPoint(existingStartPointForLink)

                Dim Xa As Double = CurrentLinkoffset.X
                Dim Ya As Double = CurrentLinkoffset.Y
                Dim Za As Double = CurrentLinkoffset.Z

                Dim FinalStartPoint As XYZ
                FinalStartPoint = New XYZ(RotatedStartPoint.X - Xa, RotatedStartPoint.Y - Ya, RotatedStartPoint.Z - Za)

                existingStartPointForLink = FinalStartPoint

            End If


            ' The test is always true because testVectorZ is fixed at -Z, so the start point is
            ' always raised by 1/12 foot (one inch) before casting down.
            If testVectorZ.IsAlmostEqualTo(XYZ.BasisZ) Or testVectorZ.IsAlmostEqualTo(-XYZ.BasisZ) Then

                existingStartPointForLink = New XYZ(existingStartPointForLink.X, existingStartPointForLink.Y, existingStartPointForLink.Z + (1 / 12))
            End If



            Dim ella As IList(Of ReferenceWithContext)
            Try

                Dim IntersectorA As ReferenceIntersector
                IntersectorA = New ReferenceIntersector(My3Dview)
                ella = IntersectorA.Find(existingStartPointForLink, testVectorZ)
            Catch ex As Exception
                MsgBox("There was an error accessing a valid 3D view for Ray Casting.  If you continue to receive this error, contact support@addin-support.example." & vbNewLine & "Error: " & ex.Message, , "Raytrace Element Creator")
                ' A failure to build the intersector ends the whole run with Nothing, not just
                ' this location.
                Return Nothing
            End Try

            ' A location whose downward ray hits nothing produces no perimeter rays; the Else
            ' below moves on to the next location.
            If ella.Count > 0 Then

                Dim myContext As ReferenceWithContext = TryCast(ella.Item(0), ReferenceWithContext)
                Dim myRef As Reference = myContext.GetReference()
                Dim LocationId As Integer
                LocationId = 0
                Dim shortestRef As Reference = myRef
                ' ShortestPoint is seeded from the first hit whether or not that hit passes the
                ' category filter. LastFoundPoint records the last non-null hit point and is used
                ' as the fallback below.
                Dim ShortestPoint As XYZ = myRef.GlobalPoint
                Dim LastFoundPoint As XYZ
                Dim shortestDistance As Double
                shortestDistance = 2000
                Dim FoundHostElement As Element
                FoundHostElement = Nothing
                For LocationId = 0 To (ella.Count - 1)
                    Dim myContextA As ReferenceWithContext = TryCast(ella.Item(LocationId), ReferenceWithContext)
                    Dim myRefA As Reference = myContextA.GetReference()
                    Dim CurrentIntersectElement As Element = MyLinkedDoc.GetElement(myRefA.ElementId)


                    'Check if the found reference matches my category goal.  No point tracing to walls if I want to find ceilings
                    If testVectorZ.IsAlmostEqualTo(XYZ.BasisZ) Or testVectorZ.IsAlmostEqualTo(-XYZ.BasisZ) Then
                        ' Same category filter as in GetLocationInfoAtAtRayTrace. The vertical
                        ' branch is always the one taken here.
                        If Not CurrentIntersectElement.Category.Id.IntegerValue = -2000038 And Not CurrentIntersectElement.Category.Id.IntegerValue = -2000032 Then
                            Continue For
                        End If
                    Else
                        If Not CurrentIntersectElement.Category.Id.IntegerValue = -2000011 And Not CurrentIntersectElement.Category.Id.IntegerValue = -2000170 And Not CurrentIntersectElement.Category.Id.IntegerValue = -2000171 Then
                            Continue For
                        End If

                    End If

                    Dim myDistance As Double
                    myDistance = 2000
                    Dim myPoint As XYZ = myRefA.GlobalPoint
                    If myPoint Is Nothing Then
                        Continue For
                    Else
                        LastFoundPoint = myPoint
                        If testVectorZ.IsAlmostEqualTo(XYZ.BasisZ) Or testVectorZ.IsAlmostEqualTo(-XYZ.BasisZ) Then
                            myDistance = (Math.Abs(existingStartPointForLink.Z - myPoint.Z))
                        Else
                            myDistance = Math.Sqrt(((existingStartPointForLink.X - myPoint.X) * (existingStartPointForLink.X - myPoint.X)) + ((existingStartPointForLink.Y - myPoint.Y) * (existingStartPointForLink.Y - myPoint.Y)))

                        End If
                    End If

                    Dim myUV As UV = myRefA.UVPoint
                    If myUV Is Nothing Then
                        Continue For
                    End If

                    If myDistance < shortestDistance Then
                        shortestRef = myRefA
                        FoundHostElement = MyLinkedDoc.GetElement(shortestRef.ElementId)
                        ShortestPoint = shortestRef.GlobalPoint
                        shortestDistance = myDistance
                    End If
                Next
                If ShortestPoint Is Nothing Then
                    ShortestPoint = LastFoundPoint
                End If
                ' The geometry object serves only as a gate: a hit with no geometry skips the
                ' location.
                Dim is1 = MyLinkedDoc.GetElement(shortestRef)

                Dim shortestGeo = is1.GetGeometryObjectFromReference(shortestRef)
                If shortestGeo Is Nothing Then
                    Continue For
                End If
                Dim uv1 = shortestRef.UVPoint

                'Now, find the host room or space and get its boundary segments

                Dim boundaryOptions As SpatialElementBoundaryOptions
                boundaryOptions = New SpatialElementBoundaryOptions()
                Dim boundarySegmentsList As IList(Of IList(Of BoundarySegment))

                ' HostElement is either a Room or a Space, because the lookups above return only
                ' those or skip the location. The Space cast is used when it is not a Room.
                Dim hostRoom = TryCast(HostElement, Room)
                If Not hostRoom Is Nothing Then

                    boundarySegmentsList = hostRoom.GetBoundarySegments(boundaryOptions)

                Else
                    Dim hostSpace = TryCast(HostElement, Space)
                    boundarySegmentsList = hostSpace.GetBoundarySegments(boundaryOptions)
                End If


                Dim shortestoverallDistance As Double
                shortestoverallDistance = 2000
                Dim shortestBoundarySegment As BoundarySegment
                shortestBoundarySegment = Nothing

                ' A room or space with no boundary loops produces no rays for this location.
                If boundarySegmentsList.Count = 0 Then
                    Continue For

                Else  'Assuming at least 1 boundary to return, 



                    ' The boundary segment nearest to the hit point is chosen across all loops.
                    ' The "= 2000" test makes the first segment win even when its distance is 2000
                    ' or more.
                    For Each boundarySegmentunion As IList(Of BoundarySegment) In boundarySegmentsList

                        For Each boundarySegment As BoundarySegment In boundarySegmentunion
                            Dim segmentStartPoint As XYZ = boundarySegment.GetCurve().GetEndPoint(0)
                            Dim segmentEndPoint As XYZ = boundarySegment.GetCurve().GetEndPoint(1)
                            Dim currentDistance = DistanceFromPointToLineSegment(ShortestPoint, segmentStartPoint, segmentEndPoint)
                            If currentDistance < shortestoverallDistance Or shortestoverallDistance = 2000 Then
                                shortestoverallDistance = currentDistance
                                shortestBoundarySegment = boundarySegment
                            End If
                        Next
                    Next

                    Dim NewShortCurveStartPoint As XYZ
                    Dim NewShortCurveEndPoint As XYZ

                    ' Only the X and Y of this segment vector feed the angle below. Its Z holds
                    ' the start point's height, not a difference.
                    Dim NewShortCurveVector As New XYZ(shortestBoundarySegment.GetCurve().GetEndPoint(1).X - shortestBoundarySegment.GetCurve().GetEndPoint(0).X, shortestBoundarySegment.GetCurve().GetEndPoint(1).Y - shortestBoundarySegment.GetCurve().GetEndPoint(0).Y, shortestBoundarySegment.GetCurve().GetEndPoint(0).Z)
                    Dim testNewCurvenAngle As Double
                    ' The angle is π/2 (the direction of -testNormalTop, which is +Y) minus the
                    ' segment's plan angle, wrapped back into range. Example: segment direction
                    ' (1,0) gives π/2 and keeps its order. Direction (-1,0) gives -π/2, so the
                    ' endpoints are swapped and the walk runs toward +X.
                    testNewCurvenAngle = (Math.Atan2(-testNormalTop.Y, -testNormalTop.X)) - (Math.Atan2(NewShortCurveVector.Y, NewShortCurveVector.X))

                    If testNewCurvenAngle > PI Then
                        testNewCurvenAngle = Abs(testNewCurvenAngle - (2 * PI))
                    End If
                    If testNewCurvenAngle < -PI Then
                        testNewCurvenAngle = Abs(testNewCurvenAngle + (2 * PI))
                    End If
                    If testNewCurvenAngle < 0 Then
                        'End point will serve as the starting location source.  Start Point will serve as the "prior location vector"
                        NewShortCurveStartPoint = shortestBoundarySegment.GetCurve().GetEndPoint(1)
                        NewShortCurveEndPoint = shortestBoundarySegment.GetCurve().GetEndPoint(0)
                    Else
                        'Start Point will serve as the starting location source.  End Point will serve as the "prior location vector"
                        NewShortCurveEndPoint = shortestBoundarySegment.GetCurve().GetEndPoint(1)
                        NewShortCurveStartPoint = shortestBoundarySegment.GetCurve().GetEndPoint(0)
                    End If
                    'Get the shortest Boundary segment. Where shortestBoundarySegment.GetCurve() I get the curve of the wall
                    Dim CurrentCurve As BoundarySegment
                    ' CurrentCurve is the segment being walked. LoopStartPoint is where the walk
                    ' began, and the walk stops once a segment starts there again.
                    CurrentCurve = shortestBoundarySegment
                    Dim LoopStartPoint As XYZ
                    LoopStartPoint = NewShortCurveStartPoint
                    'Domain loop warning
                    Dim LineDistance As Double
                    ' LineDistance carries the leftover length from the previous segment, so
                    ' spacing continues evenly around corners.
                    LineDistance = 0
                    Dim ListOfTestBoundaries As New List(Of BoundarySegment)
                    Dim GoodToLoop As Boolean
                    Dim tolerance As Double
                    tolerance = 0.000001
Start:
                    ' Each segment is walked only once per location. Reaching one already walked,
                    ' including when no adjoining segment was found and CurrentCurve did not
                    ' change, ends the walk and moves to the next received location.
                    If ListOfTestBoundaries.Contains(CurrentCurve) Then
                        Continue For
                    End If
                    ListOfTestBoundaries.Add(CurrentCurve)
                    ' DoEvents runs here, once per segment, so cancel also works during long
                    ' boundary walks.
                    Application.DoEvents()
                    If HasCancelled Then
                        MsgBox("User Cancelled.", , "User Cancelled")
                        HasCancelled = False
                        ProgressBar1.Visible = False
                        ExcelCancelButton.Visible = False
                        ProgressBar1.Value = 0
                        Me.Refresh()
                        Exit Function
                    End If

                    'Check to see if y'all have capture this wall already in the existing cross-section wall list. If yes, gtfo



                    Dim currentPerimeterlength As Double = 0
                    Dim RayDirectionPoint As XYZ
                    Dim MidRayRayPoint As XYZ
                    ' The walking direction is the segment's plan direction as a unit vector, with
                    ' Z dropped.
                    RayDirectionPoint = New XYZ(NewShortCurveEndPoint.X - NewShortCurveStartPoint.X, NewShortCurveEndPoint.Y - NewShortCurveStartPoint.Y, 0.0).Normalize
                    GoodToLoop = False
                    'Ensure that the ray does not near equal the corners of the perimeter boundary segment
                    Dim priorRayDirection As XYZ

                    MidRayRayPoint = NewShortCurveStartPoint

                    ' The walker keeps stepping while the next step still ends inside the segment.
                    ' The first step is spacing minus the carried LineDistance. Example: spacing
                    ' 4, segment length 10 and no carry-over place points at 4 and 8; at 8, 8+4=12
                    ' is past 10, so the walk stops.
                    While (currentPerimeterlength + ((locationSpacingToUse - LineDistance))) < CurrentCurve.GetCurve().ApproximateLength
                        ' GoodToLoop is true when the corner skip below already moved the walker,
                        ' so that iteration tests the new position without stepping again.
                        If Not GoodToLoop Then
                            MidRayRayPoint = MidRayRayPoint + ((locationSpacingToUse - LineDistance) * RayDirectionPoint)
                        Else
                            GoodToLoop = False
                        End If
                        currentPerimeterlength = currentPerimeterlength + ((locationSpacingToUse - LineDistance))


                        ' The ray direction is the walking direction rotated -90° in plan.
                        ' Example: walking (1,0,0) gives (0,-1,0). The source sits one foot back
                        ' along it at MidRayRayPoint + (0,1,0), and BoundaryPoint is
                        ' MidRayRayPoint itself.
                        priorRayDirection = New XYZ(RayDirectionPoint.Y, -RayDirectionPoint.X, RayDirectionPoint.Z)
                        Dim RayDirectionPointRotated As XYZ
                        RayDirectionPointRotated = MidRayRayPoint - priorRayDirection
                        ' Points within MinDistanceFromCorners of either end of the segment are
                        ' not emitted. Instead the walker jumps ahead by that distance and tries
                        ' again on the next pass.
                        If MidRayRayPoint.DistanceTo(NewShortCurveStartPoint) > MinDistanceFromCorners And MidRayRayPoint.DistanceTo(NewShortCurveEndPoint) > MinDistanceFromCorners Then

                            ' The carry-over is cleared after the first emitted point, so later
                            ' steps on this segment use the full spacing.
                            LineDistance = 0


                            ReDim Preserve myPointRayPairarray(PointsFinished)
                            myPointRayPairarray(PointsFinished).SourcePoint = RayDirectionPointRotated
                            myPointRayPairarray(PointsFinished).RayDirection = priorRayDirection
                            myPointRayPairarray(PointsFinished).IsPerimeterTrace = True
                            myPointRayPairarray(PointsFinished).BoundaryPoint = RayDirectionPointRotated + priorRayDirection
                            PointsFinished = PointsFinished + 1
                        Else
                            MidRayRayPoint = MidRayRayPoint + (MinDistanceFromCorners * RayDirectionPoint)
                            currentPerimeterlength = currentPerimeterlength + MinDistanceFromCorners
                            GoodToLoop = True
                        End If
                    End While


                    ' The new carry-over is the distance from the last walker position to the
                    ' segment end, plus the old carry-over, modulo spacing. Example: spacing 4,
                    ' length 10, last point at 8 gives a carry of 2, so the next segment's first
                    ' point falls 2 in, keeping points 4 apart along the perimeter.
                    LineDistance = (LineDistance + MidRayRayPoint.DistanceTo(NewShortCurveEndPoint)) Mod locationSpacingToUse

                    For Each boundarySegmentunion As IList(Of BoundarySegment) In boundarySegmentsList

                        For Each boundarySegment As BoundarySegment In boundarySegmentunion
                            Dim segmentStartPoint As XYZ = boundarySegment.GetCurve().GetEndPoint(0)
                            Dim segmentEndPoint As XYZ = boundarySegment.GetCurve().GetEndPoint(1)
                            ' The next segment is one that touches the current end point within
                            ' tolerance at either end, but whose other end is not the current
                            ' start. This excludes the segment just walked. It is oriented so the
                            ' walk continues from the shared point.
                            If segmentStartPoint.IsAlmostEqualTo(NewShortCurveEndPoint, tolerance) And Not segmentEndPoint.IsAlmostEqualTo(NewShortCurveStartPoint, tolerance) Then
                                CurrentCurve = boundarySegment
                                NewShortCurveStartPoint = segmentStartPoint
                                NewShortCurveEndPoint = segmentEndPoint
                                Exit For
                            ElseIf segmentEndPoint.IsAlmostEqualTo(NewShortCurveEndPoint, tolerance) And Not segmentStartPoint.IsAlmostEqualTo(NewShortCurveStartPoint, tolerance) Then
                                CurrentCurve = boundarySegment
                                NewShortCurveStartPoint = segmentEndPoint
                                NewShortCurveEndPoint = segmentStartPoint
                                Exit For
                            End If
                        Next
                    Next

                    ' The walk repeats with the new segment until it returns to the point where
                    ' this location's walk began.
                    If Not NewShortCurveStartPoint.IsAlmostEqualTo(LoopStartPoint, tolerance) Then
                        GoTo Start
                    End If
                End If

            Else  'No sufficient boundary at this location
                Continue For
            End If
        Next
        ' On normal completion only the cancel button is hidden, and the progress bar is left as
        ' it stands.
        ExcelCancelButton.Visible = False
        Return myPointRayPairarray

    End Function

    ''' <summary>
    ''' Searches each listed document in order and returns the first room found for the point, or
    ''' Nothing. currentElement is optional and only steers which phase is tried first.
    ''' </summary>
    Private Function GetRoomFromXYZ(CurrentXYZ As XYZ, currentElement As Element) As Element
        If CurrentXYZ Is Nothing Then
            Return Nothing
        End If

        Dim myFinalRoom As Room
        myFinalRoom = Nothing
        Dim testRoom As Room

        For Each eachdocumentanditems As DocumentWithRooomSpaceLists In ListofDocumentsWithRooomSpaceLists
            Dim tryLinkDBLDocument As Document
            tryLinkDBLDocument = eachdocumentanditems.DocumentElement

            Dim PointToCheck As XYZ
            PointToCheck = CurrentXYZ

            Dim PointTransform As Transform
            ' The point is moved into each document's coordinates: rotated by the negative link
            ' angle about the link origin, then shifted by that document's stored
            ' DocumentTransform offset. When GetLinkTransform gives Nothing, the point is used
            ' unchanged.
            PointTransform = GetLinkTransform(eachdocumentanditems.DocumentElement)

            If Not PointTransform Is Nothing Then
                Dim RotationAngle As Double

                RotationAngle = Math.Atan2(PointTransform.BasisX.Y, PointTransform.BasisX.X)

                Dim RotateOrigin = PointTransform.Origin

                Dim Transformation = Transform.CreateRotationAtPoint(XYZ.BasisZ, (-RotationAngle), RotateOrigin)

                PointToCheck = Transformation.OfPoint(PointToCheck)
                PointToCheck = New XYZ(PointToCheck.X - eachdocumentanditems.DocumentTransform.X, PointToCheck.Y - eachdocumentanditems.DocumentTransform.Y, PointToCheck.Z - eachdocumentanditems.DocumentTransform.Z)



            End If

            ' The phase map comes from the first link instance whose type name appears in this
            ' document's path. If none matches, the map stays empty and the phase-specific lookup
            ' is skipped.
            Dim phaseKeyValuesDictionary As Dictionary(Of ElementId, ElementId)  'This is the key value pair of the phasemap for creating versus parent phases in the links

            phaseKeyValuesDictionary = New Dictionary(Of ElementId, ElementId)
            For Each eachlinkedInstance As Element In ListOfLinkedModelElements
                Dim eachLinkInstance As Instance
                eachLinkInstance = TryCast(eachlinkedInstance, Instance)
                If Not eachLinkInstance Is Nothing Then
                    Dim eachLinkInstanceType As Element
                    eachLinkInstanceType = MyDoc.GetElement(eachLinkInstance.GetTypeId)
                    Dim eachleItype As RevitLinkType
                    eachleItype = TryCast(eachLinkInstanceType, RevitLinkType)

                    Dim TypeName As String
                    TypeName = eachLinkInstanceType.Name
                    If tryLinkDBLDocument.PathName.Contains(TypeName) Then
                        phaseKeyValuesDictionary = eachleItype.GetPhaseMap
                        Exit For
                    End If
                End If
            Next

            ' A Room or Space reads its phase from the parameter with id -1012113; other elements
            ' read PHASE_CREATED. The mapped phase becomes the first one tried in the linked
            ' document.
            If Not currentElement Is Nothing Then
                Dim phaseElementIDforLookup As ElementId
                phaseElementIDforLookup = Nothing
                If phaseKeyValuesDictionary.Count > 0 Then
                    Try
                        Dim spaceoftest As Space
                        spaceoftest = TryCast(currentElement, Space)
                        Dim roomoftest As Room
                        roomoftest = TryCast(currentElement, Room)
                        'If I specify a view that does not include the architectural pahse, then the need for Architectural phase stated below is valid

                        Dim testArchitecturalPhaseParameter As Parameter
                        If Not spaceoftest Is Nothing Or Not roomoftest Is Nothing Then

                            testArchitecturalPhaseParameter = currentElement.get_Parameter(CType(-1012113, BuiltInParameter))

                            If Not testArchitecturalPhaseParameter Is Nothing Then
                                phaseKeyValuesDictionary.TryGetValue(testArchitecturalPhaseParameter.AsElementId, phaseElementIDforLookup)
                            End If
                        Else
                            'Phase Created
                            testArchitecturalPhaseParameter = currentElement.get_Parameter(BuiltInParameter.PHASE_CREATED)
                            If Not testArchitecturalPhaseParameter Is Nothing Then
                                phaseKeyValuesDictionary.TryGetValue(testArchitecturalPhaseParameter.AsElementId, phaseElementIDforLookup)
                            End If

                        End If


                        ' When the -1012113 parameter exists, its lookup replaces the earlier
                        ' result for any element type. On a miss TryGetValue resets the output to
                        ' Nothing, which clears any earlier match.
                        If Not currentElement.get_Parameter(CType(-1012113, BuiltInParameter)) Is Nothing Then
                            phaseKeyValuesDictionary.TryGetValue(currentElement.get_Parameter(CType(-1012113, BuiltInParameter)).AsElementId, phaseElementIDforLookup)
                        End If
                    Catch ex As Exception
                        Dim myMsg As String
                        myMsg = ""
                    End Try
                End If


                'if I have a specific phase as sent in by Current Element, 
                If Not phaseElementIDforLookup Is Nothing Then
                    Dim specificphaselookupElement As Element
                    specificphaselookupElement = tryLinkDBLDocument.GetElement(phaseElementIDforLookup)

                    If Not specificphaselookupElement Is Nothing Then
                        ' A room found in the mapped phase is returned immediately, ahead of the
                        ' general phase scan.
                        testRoom = tryLinkDBLDocument.GetRoomAtPoint(PointToCheck, specificphaselookupElement)
                        If Not testRoom Is Nothing Then
                            Return TryCast(testRoom, Element)
                        End If

                    End If
                End If

            End If
            ' Each phase in the document's list is tried in order, and the first phase that yields
            ' a room wins.
            For Each eachPhaseElement As Element In eachdocumentanditems.ListOfPhases

                testRoom = tryLinkDBLDocument.GetRoomAtPoint(PointToCheck, eachPhaseElement)

                If Not testRoom Is Nothing Then
                    Return TryCast(testRoom, Element)
                End If
            Next
            'if still nothing at this poiont, then check the room list points here

            If testRoom Is Nothing Then
                ' As a last resort, a room counts as a match only when its location point almost
                ' equals the converted point; this uses the default tolerance of IsAlmostEqualTo.
                For Each eachRoom As Element In eachdocumentanditems.ListOfRooms
                    Try
                        Dim currentRoom As Room
                        currentRoom = TryCast(eachRoom, Room)

                        Dim aLocPoint As LocationPoint
                        aLocPoint = TryCast(eachRoom.Location, LocationPoint)
                        If Not aLocPoint Is Nothing Then

                            Dim LocationPointXYZ As XYZ
                            LocationPointXYZ = New XYZ(aLocPoint.Point.X, aLocPoint.Point.Y, aLocPoint.Point.Z)
                            If PointToCheck.IsAlmostEqualTo(LocationPointXYZ) Then
                                myFinalRoom = currentRoom
                                Return TryCast(myFinalRoom, Element)
                            End If

                        End If
                    Catch ex As Exception
                        Dim prompt As String = ""
                    End Try

                Next

            End If
        Next
        ' Reached only when no document produced a room, so this returns Nothing.
        Return TryCast(myFinalRoom, Element)
    End Function

End Class
