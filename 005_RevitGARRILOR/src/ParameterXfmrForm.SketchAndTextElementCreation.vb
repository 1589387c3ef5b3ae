' Builds Revit elements from serialized location data: filled regions, floors and revision clouds
' from a sketch outline string, and text notes at a point. The three sketch-based creators pass
' CurrentLocationInfo.SketchOutline to GetCurveLoopListFromString, which splits the string into
' loops and curves, converts point coordinates with ConvertProjectUnitsToFeet and returns
' CurveLoops. Each creator works in MyDoc and its active view, wraps its work in a Try, and
' returns the new element's ElementId or Nothing when a step fails, so callers must check for
' Nothing. Revit accepts these changes only inside a transaction the caller has open.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports System.IO
Imports System.Linq
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Structure

Partial Public Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Picks or prepares a FilledRegionType, then creates a filled region in the active view from
    ''' the outline. The first type whose name contains TypeString is used unchanged. When none
    ''' matches, a type named RF_Solid is reused or duplicated, and its foreground and background
    ''' patterns are set to a solid fill. With no FilledRegionType in the document at all, the
    ''' fallback reaches Nothing and the Catch returns Nothing.
    ''' </summary>
    Private Function CreateFilledRegionAtLocation(ByVal CurrentLocationInfo As LocationInformation, ByVal CurrentElementToCreate As ElementWithTypeInfo) As ElementId
        Dim NewFilledRegionId As ElementId = Nothing

        Try
            Dim MatchingFilledRegionType As FilledRegionType = Nothing
            Dim TypeElementCollector As New FilteredElementCollector(MyDoc)
            TypeElementCollector.OfClass(GetType(FilledRegionType))
            Dim AllTypesColl As ICollection(Of Element)
            AllTypesColl = TypeElementCollector.ToElements

            For Each CurrentFilledRegionType As FilledRegionType In AllTypesColl
                Dim TypeName As String
                TypeName = CurrentFilledRegionType.Name

                ' Matching is by substring, so a TypeString of "Solid" would also match a type
                ' named "RF_Solid"; the first match in collector order wins.
                If TypeName.Contains(CurrentElementToCreate.TypeString) Then
                    'Found a type that already exists.
                    MatchingFilledRegionType = CurrentFilledRegionType
                    Exit For
                End If
            Next

            If MatchingFilledRegionType Is Nothing Then
                ' FirstFilledRegionType ends as the first type whose name contains "Solid"; if
                ' none does, the loop runs to the end and leaves the last type, which then becomes
                ' the source for Duplicate.
                Dim FirstFilledRegionType As FilledRegionType = Nothing
                For Each CurrentFilledRegionType As FilledRegionType In AllTypesColl
                    FirstFilledRegionType = CurrentFilledRegionType
                    Dim TypeName As String
                    TypeName = CurrentFilledRegionType.Name
                    If TypeName.Contains("Solid") Then
                        Exit For
                    End If
                Next
                ' Duplicate needs a name not already used by a type of this class, so an existing
                ' type of that name is reused. If the call throws, the Catch returns Nothing and no
                ' region is created.
                For Each CurrentFilledRegionType As FilledRegionType In AllTypesColl
                    If CurrentFilledRegionType.Name = "RF_Solid" Then
                        MatchingFilledRegionType = CurrentFilledRegionType
                        Exit For
                    End If
                Next
                If MatchingFilledRegionType Is Nothing Then
                    MatchingFilledRegionType = DirectCast(FirstFilledRegionType.Duplicate("RF_Solid"), FilledRegionType)
                End If

                ' Only this fallback branch sets patterns, so a matched type keeps its own. The
                ' first solid fill pattern in collector order is taken; if there is none, the type
                ' keeps the patterns it was duplicated with.
                Dim FillPatternElement As Element = New FilteredElementCollector(MyDoc).OfClass(GetType(Autodesk.Revit.DB.FillPatternElement)).Cast(Of Autodesk.Revit.DB.FillPatternElement)().FirstOrDefault(Function(fp) fp.GetFillPattern().IsSolidFill)
                If FillPatternElement IsNot Nothing Then
                    Dim FillPatternObj As FillPatternElement = TryCast(FillPatternElement, FillPatternElement)
                    If FillPatternObj IsNot Nothing Then
                        Dim CurrentParameter As Parameter = MatchingFilledRegionType.Parameter(BuiltInParameter.FILLED_REGION_FILL_PATTERN_ID)
                        If CurrentParameter IsNot Nothing Then
                            CurrentParameter.Set(FillPatternObj.Id)
                        End If

                        CurrentParameter = MatchingFilledRegionType.Parameter(BuiltInParameter.FILLED_REGION_BACKGROUND_FILL_PATTERN_ID)
                        If CurrentParameter IsNot Nothing Then
                            CurrentParameter.Set(FillPatternObj.Id)
                        End If
                    End If
                End If
            End If

            ' A Nothing outline gives Nothing here, so no region is made and Nothing is returned
            ' without an error.
            Dim AllProfiles As List(Of CurveLoop) = GetCurveLoopListFromString(CurrentLocationInfo.SketchOutline)
            If AllProfiles IsNot Nothing Then
                Dim CurrentViewId As ElementId = MyDoc.ActiveView.Id
                Dim NewFilledRegion As FilledRegion = FilledRegion.Create(MyDoc, MatchingFilledRegionType.Id, CurrentViewId, AllProfiles)
                NewFilledRegionId = NewFilledRegion.Id
            End If


        Catch ex As Exception
            Dim TempString As String = ""
        End Try

        Return NewFilledRegionId
    End Function
    ''' <summary>
    ''' Creates a floor on CurrentLocationInfo.CurrentLevel from the outline loops.
    ''' MatchingFloorType is overwritten on every pass, so when no type name contains TypeString the
    ''' last FloorType in collector order is used. With no FloorType at all it stays Nothing,
    ''' reading its Id throws, and the Catch returns Nothing.
    ''' </summary>
    Private Function CreateFloorAtLocation(ByVal CurrentLocationInfo As LocationInformation, ByVal CurrentElementToCreate As ElementWithTypeInfo) As ElementId
        Dim NewFloorId As ElementId = Nothing

        Try
            Dim MatchingFloorType As FloorType = Nothing
            Dim TypeElementCollector As New FilteredElementCollector(MyDoc)
            TypeElementCollector.OfClass(GetType(FloorType))
            Dim AllTypesColl As ICollection(Of Element)
            AllTypesColl = TypeElementCollector.ToElements
            For Each CurrentFloorType As FloorType In AllTypesColl
                MatchingFloorType = CurrentFloorType

                Dim TypeName As String
                TypeName = CurrentFloorType.Name

                If TypeName.Contains(CurrentElementToCreate.TypeString) Then
                    'Found a type that already exists.
                    MatchingFloorType = CurrentFloorType
                    Exit For
                End If
            Next

            Dim AllProfiles As List(Of CurveLoop) = GetCurveLoopListFromString(CurrentLocationInfo.SketchOutline)
            If AllProfiles IsNot Nothing Then
                Dim CurrentViewId As ElementId = MyDoc.ActiveView.Id
                Dim NewFloor As Floor = Floor.Create(MyDoc, AllProfiles, MatchingFloorType.Id, CurrentLocationInfo.CurrentLevel.Id)
                NewFloorId = NewFloor.Id
            End If


        Catch ex As Exception
            Dim TempString As String = ""
        End Try

        Return NewFloorId
    End Function

    ''' <summary>
    ''' Creates a revision cloud in the active view from every curve of the outline, flattened out
    ''' of its loops into one list. RevId ends as the last id returned by
    ''' Revision.GetAllRevisionIds, so the cloud is assigned to that revision; with no revisions
    ''' RevId stays Nothing.
    ''' </summary>
    Private Function CreateRevisionCloudAtLocation(ByVal CurrentLocationInfo As LocationInformation) As ElementId
        Dim NewRevisionId As ElementId = Nothing
        Try
            Dim AllProfiles As List(Of CurveLoop) = GetCurveLoopListFromString(CurrentLocationInfo.SketchOutline)
            Dim AllCurves As New List(Of Curve)
            ' The loops are walked before the Nothing check below, so a Nothing outline throws
            ' here and the method returns Nothing from the Catch.
            For Each CurrentCurveLoop As CurveLoop In AllProfiles
                For Each CurrentCurve As Curve In CurrentCurveLoop
                    AllCurves.Add(CurrentCurve)
                Next
            Next

            If AllProfiles IsNot Nothing Then
                Dim AllRevisions As IList(Of ElementId) = Revision.GetAllRevisionIds(MyDoc)
                Dim RevId As ElementId = Nothing
                For Each CurrentRevId As ElementId In AllRevisions
                    RevId = CurrentRevId
                Next

                ' All curves go into one call, so separate outline loops become a single cloud
                ' element.
                Dim MyNewRevisionCloud As Autodesk.Revit.DB.RevisionCloud =
                    Autodesk.Revit.DB.RevisionCloud.Create(MyDoc, MyDoc.ActiveView, RevId, AllCurves)

                NewRevisionId = MyNewRevisionCloud.Id
            End If

        Catch ex As Exception
            Dim TempString As String = ""
        End Try

        Return NewRevisionId

    End Function
    ''' <summary>
    ''' Parses an outline string into CurveLoops. Loops are separated by ']', curves by ')' and
    ''' fields by ';', and leftover brackets are stripped. Field 0 is the kind (line, circle or arc,
    ''' any case); fields 1-3 and 4-6 are start and end points, 7-9 a circle centre or arc third
    ''' point, 10 a radius and 11 an arc length. Example: "[(line;0;0;0;10;0;0)(line;10;0;0;0;0;0)]"
    ''' gives one loop of two lines plus an empty loop from the text after the last ']'. Returns
    ''' Nothing only for a Nothing input.
    ''' </summary>
    Private Function GetCurveLoopListFromString(ByVal LoopString As String) As List(Of CurveLoop)
        GetCurveLoopListFromString = Nothing

        If LoopString Is Nothing Then
            Return GetCurveLoopListFromString
        End If

        Dim CurveLoopSet As New List(Of CurveLoop)
        Dim AllLoops() As String = LoopString.Split("]"c)

        For Each CurrentLoopString As String In AllLoops
            Dim CurCurveLoop As New CurveLoop
            Dim AllCurveStrings2() As String = CurrentLoopString.Split(")"c)

            Dim DoubleCurves As Boolean = False
            ' Only the first two curves are checked to decide whether the curve order must be
            ' reversed. A parse failure leaves their points Nothing, so no reversal happens.
            If AllCurveStrings2.Count > 1 Then
                '3/1/2022 added transform here because reverse curves causes too many problems.
                'This didn't fix the non-closed loop problem, that's currently presumed to be inside the curve loop
                Dim FirstCurveStart As XYZ = Nothing
                Dim FirstCurveEnd As XYZ = Nothing
                Dim SecondCurveStart As XYZ = Nothing
                Dim SecondCurveEnd As XYZ = Nothing

                Dim CurrentString As String = AllCurveStrings2(0)
                CurrentString = CurrentString.Replace("[", "")
                CurrentString = CurrentString.Replace("]", "")
                CurrentString = CurrentString.Replace("(", "")
                CurrentString = CurrentString.Replace(")", "")
                Dim TransformMySplit() As String = CurrentString.Split(";"c)
                Try
                    If TransformMySplit.Count > 1 Then
                        If TransformMySplit(0).ToLower = "line" Then

                            ' Lines and arcs both keep their start and end in fields 1-6, so only
                            ' those are read here; a circle leaves the points Nothing.
                            FirstCurveStart = New XYZ(ConvertProjectUnitsToFeet(CDbl(TransformMySplit(1))), ConvertProjectUnitsToFeet(CDbl(TransformMySplit(2))), ConvertProjectUnitsToFeet(CDbl(TransformMySplit(3))))
                            FirstCurveEnd = New XYZ(ConvertProjectUnitsToFeet(CDbl(TransformMySplit(4))), ConvertProjectUnitsToFeet(CDbl(TransformMySplit(5))), ConvertProjectUnitsToFeet(CDbl(TransformMySplit(6))))

                        ElseIf TransformMySplit(0).ToLower = "arc" Then

                            FirstCurveStart = New XYZ(ConvertProjectUnitsToFeet(CDbl(TransformMySplit(1))), ConvertProjectUnitsToFeet(CDbl(TransformMySplit(2))), ConvertProjectUnitsToFeet(CDbl(TransformMySplit(3))))
                            FirstCurveEnd = New XYZ(ConvertProjectUnitsToFeet(CDbl(TransformMySplit(4))), ConvertProjectUnitsToFeet(CDbl(TransformMySplit(5))), ConvertProjectUnitsToFeet(CDbl(TransformMySplit(6))))

                        End If
                    End If
                Catch ex As Exception
                    Dim TempString As String = ""
                End Try

                CurrentString = AllCurveStrings2(1)
                CurrentString = CurrentString.Replace("[", "")
                CurrentString = CurrentString.Replace("]", "")
                CurrentString = CurrentString.Replace("(", "")
                CurrentString = CurrentString.Replace(")", "")
                Dim TransformMySplit2() As String = CurrentString.Split(";"c)
                Try
                    If TransformMySplit2.Count > 1 Then
                        If TransformMySplit2(0).ToLower = "line" Then

                            SecondCurveStart = New XYZ(ConvertProjectUnitsToFeet(CDbl(TransformMySplit2(1))), ConvertProjectUnitsToFeet(CDbl(TransformMySplit2(2))), ConvertProjectUnitsToFeet(CDbl(TransformMySplit2(3))))
                            SecondCurveEnd = New XYZ(ConvertProjectUnitsToFeet(CDbl(TransformMySplit2(4))), ConvertProjectUnitsToFeet(CDbl(TransformMySplit2(5))), ConvertProjectUnitsToFeet(CDbl(TransformMySplit2(6))))

                        ElseIf TransformMySplit2(0).ToLower = "arc" Then

                            SecondCurveStart = New XYZ(ConvertProjectUnitsToFeet(CDbl(TransformMySplit2(1))), ConvertProjectUnitsToFeet(CDbl(TransformMySplit2(2))), ConvertProjectUnitsToFeet(CDbl(TransformMySplit2(3))))
                            SecondCurveEnd = New XYZ(ConvertProjectUnitsToFeet(CDbl(TransformMySplit2(4))), ConvertProjectUnitsToFeet(CDbl(TransformMySplit2(5))), ConvertProjectUnitsToFeet(CDbl(TransformMySplit2(6))))

                        End If
                    End If
                Catch ex As Exception
                    Dim TempString As String = ""
                End Try

                ' DoubleCurves becomes True when the first curve's end is not at the second's
                ' start while the second's end is at the first's start. Example: first A to B and
                ' second C to A with B different from C triggers the reversal.
                If FirstCurveStart IsNot Nothing And FirstCurveEnd IsNot Nothing And SecondCurveStart IsNot Nothing And SecondCurveEnd IsNot Nothing Then
                    If Not FirstCurveEnd.IsAlmostEqualTo(SecondCurveStart) And SecondCurveEnd.IsAlmostEqualTo(FirstCurveStart) Then
                        DoubleCurves = True
                    End If
                End If
            End If

            'Reverse is necessary because there seems to be a bug in creating a curve loop from this many arcs. 
            If DoubleCurves = True Then
                ' This reverses the order of whole curve pieces, not the direction of each curve.
                ' The empty piece after the last ')' moves to the front and is still skipped.
                AllCurveStrings2 = AllCurveStrings2.Reverse.ToArray
            End If


            For Each CurveString As String In AllCurveStrings2
                CurveString = CurveString.Replace("[", "")
                CurveString = CurveString.Replace("]", "")
                CurveString = CurveString.Replace("(", "")
                CurveString = CurveString.Replace(")", "")

                Dim AllCurveStrings() As String = CurveString.Split(";"c)
                ' Pieces with no ';', such as that empty trailing piece, are skipped.
                If AllCurveStrings.Count > 1 Then

                    Dim FirstResult As XYZ = Nothing
                    Dim SecondResult As XYZ = Nothing
                    Dim CenterResult As XYZ = Nothing

                    ' Any parse or geometry error drops just this curve and parsing goes on.
                    ' CurveLoop.Append also throws when a curve does not start where the previous
                    ' one ended, which lands here too, so a loop can come out open.
                    Try
                        If AllCurveStrings.Count > 1 Then
                            If AllCurveStrings(0).ToLower = "line" Then

                                FirstResult = New XYZ(ConvertProjectUnitsToFeet(CDbl(AllCurveStrings(1))), ConvertProjectUnitsToFeet(CDbl(AllCurveStrings(2))), ConvertProjectUnitsToFeet(CDbl(AllCurveStrings(3))))
                                SecondResult = New XYZ(ConvertProjectUnitsToFeet(CDbl(AllCurveStrings(4))), ConvertProjectUnitsToFeet(CDbl(AllCurveStrings(5))), ConvertProjectUnitsToFeet(CDbl(AllCurveStrings(6))))

                                Dim CurrentLine As Autodesk.Revit.DB.Line = Autodesk.Revit.DB.Line.CreateBound(FirstResult, SecondResult)

                                CurCurveLoop.Append(CType(CurrentLine, Curve))
                            ElseIf AllCurveStrings(0).ToLower = "circle" Then

                                ' A circle reads only its centre (7-9) and radius (10). The radius
                                ' is used as read, without ConvertProjectUnitsToFeet, to build a
                                ' full 0 to 2π arc in the XY plane.
                                CenterResult = New XYZ(ConvertProjectUnitsToFeet(CDbl(AllCurveStrings(7))), ConvertProjectUnitsToFeet(CDbl(AllCurveStrings(8))), ConvertProjectUnitsToFeet(CDbl(AllCurveStrings(9))))

                                Dim MyRadius As Double = CDbl(AllCurveStrings(10))

                                Dim CurrentArc As Arc = Arc.Create(CenterResult, MyRadius, 0, 2 * Math.PI, XYZ.BasisX, XYZ.BasisY)

                                CurCurveLoop.Append(CType(CurrentArc, Curve))
                            ElseIf AllCurveStrings(0).ToLower = "arc" Then
                                ' The arc is rebuilt through its two endpoints and a corrected
                                ' interior point. The fields 7-9 point is the pivot that the start
                                ' point is rotated about.
                                FirstResult = New XYZ(ConvertProjectUnitsToFeet(CDbl(AllCurveStrings(1))), ConvertProjectUnitsToFeet(CDbl(AllCurveStrings(2))), ConvertProjectUnitsToFeet(CDbl(AllCurveStrings(3))))
                                SecondResult = New XYZ(ConvertProjectUnitsToFeet(CDbl(AllCurveStrings(4))), ConvertProjectUnitsToFeet(CDbl(AllCurveStrings(5))), ConvertProjectUnitsToFeet(CDbl(AllCurveStrings(6))))
                                Dim ThirdResult As XYZ = New XYZ(ConvertProjectUnitsToFeet(CDbl(AllCurveStrings(7))), ConvertProjectUnitsToFeet(CDbl(AllCurveStrings(8))), ConvertProjectUnitsToFeet(CDbl(AllCurveStrings(9))))
                                Dim MyRadius As Double = CDbl(AllCurveStrings(10))
                                Dim ArcLengthInches As Double = CDbl(AllCurveStrings(11))
                                Dim newCenterPoint As XYZ = FirstResult

                                'Code to move arc here because Dynamo arcs move incorrectly
                                Dim wx As Double
                                Dim newCenterPointX As Double
                                Dim newCenterPointY As Double
                                Dim Rotation As Double
                                Dim D As Double

                                ' Corrections start here
                                Dim w As Double = ArcLengthInches / MyRadius 'w= the arc angle, which is the arclength divided by the radius

                                ' D is the arc length when it is nonzero and below the radius,
                                ' otherwise the radius. For a non-negative arc length this keeps D
                                ' / (4 * radius) in (0, 1/4], a valid Asin argument.
                                If ArcLengthInches <> 0 And ArcLengthInches < MyRadius Then
                                    D = ArcLengthInches
                                Else
                                    D = MyRadius
                                End If

                                ' Example: radius 10 and arc length 4 give D = 4, wx = asin(0.1) ≈
                                ' 0.1002 and Rotation ≈ 0.2003 rad. An arc length of 12 gives D =
                                ' 10, wx = asin(0.25) ≈ 0.2527 and Rotation ≈ 0.5054 rad.
                                wx = Math.Asin(D / 4 / MyRadius)
                                Rotation = 2 * wx

                                Try
                                    ' MidAngle is the counterclockwise angle about Z, from 0 to
                                    ' 2π, from the start point to the end point as seen from the
                                    ' pivot. The rotation is flipped when MidAngle is closer to 2π
                                    ' − w than to w. Example: w = 0.4 and MidAngle = 5.9 give
                                    ' radX1 = 5.5 and radX2 ≈ 0.017, so it flips. If this throws,
                                    ' the positive direction is kept.
                                    Dim midLine1 As XYZ = FirstResult - ThirdResult
                                    Dim midLine2 As XYZ = SecondResult - ThirdResult
                                    Dim MidAngle As Double = midLine1.AngleOnPlaneTo(midLine2, XYZ.BasisZ)
                                    Dim radX1 As Double = Math.Abs(MidAngle - w)
                                    Dim radX2 As Double = Math.Abs(MidAngle - (2 * Math.PI - w))

                                    If radX1 > radX2 Then
                                        Rotation = -Rotation
                                    End If
                                Catch ex As Exception
                                    Dim TempString As String = ""
                                End Try


                                'Rotate the point on the arc about the third point to correct the position
                                newCenterPointX = (Math.Cos(Rotation) * (newCenterPoint.X - ThirdResult.X)) - (Math.Sin(Rotation) * (newCenterPoint.Y - ThirdResult.Y)) + ThirdResult.X
                                newCenterPointY = (Math.Sin(Rotation) * (newCenterPoint.X - ThirdResult.X)) + (Math.Cos(Rotation) * (newCenterPoint.Y - ThirdResult.Y)) + ThirdResult.Y

                                ' Only X and Y are rotated, a turn about the Z axis through the
                                ' pivot; Z keeps the start point's height.
                                newCenterPoint = New XYZ(newCenterPointX, newCenterPointY, newCenterPoint.Z)
                                ' Corrections end here

                                'Assume the only circular arc option is a partial arc with a small amount of curve. Any full arc would be a circle
                                Dim CurrentArc As Arc = Arc.Create(FirstResult, SecondResult, newCenterPoint)

                                ' Arc.Create with two ends and a third point reads that point as
                                ' lying on the arc, so the arc passes through newCenterPoint. If
                                ' the three points are collinear or coincide, Create throws and
                                ' the arc is dropped.
                                CurCurveLoop.Append(CType(CurrentArc, Curve))
                            End If
                        End If
                    Catch ex As Exception
                        Dim TempString As String = ""
                    End Try
                End If
            Next

            ' The loop is added even if some or all of its curves were dropped.
            CurveLoopSet.Add(CurCurveLoop)
        Next

        Return CurveLoopSet

    End Function
    ''' <summary>
    ''' Creates one text note with placeholder text in the active view at
    ''' CurrentLocationInfo.StartPoint. It uses MyTextNoteType and the alignment, width and wrap
    ''' strings carried on the location. The list below holds only CurrentLocationInfo, so the loop
    ''' runs once. Returns the note's id, or Nothing if creation failed.
    ''' </summary>
    Private Function CreateTextAtLocation(ByVal CurrentLocationInfo As LocationInformation, ByVal MyLinkedDoc As Document, ByVal MyTextNoteType As TextNoteType) As ElementId
        Dim NewTextNoteId As ElementId = Nothing
        Dim UseLinkedDocAsWell As Boolean = False
        Dim UseUnfilteredLocations As Boolean = True
        Dim ShouldCutGeometry As Boolean = False
        Dim ShouldAlsoCreateOnStartOfCurves As Boolean = False
        Dim ShouldAlsoCreateOnEndOfCurves As Boolean = False
        Dim SearchAlongPath As Boolean = False
        Dim ShouldCreateNewHost As Boolean = False
        Dim ImportFromCADInfoRadioButton_RayCast As Boolean = False
        If TabControl1.SelectedIndex = 3 Then
            UseLinkedDocAsWell = Me.CheckBoxRelativeOffset.Checked
            ShouldAlsoCreateOnStartOfCurves = Me.CheckBoxAtPathStart.Checked
            ShouldAlsoCreateOnEndOfCurves = Me.CheckBoxAtPatheEnd.Checked
            SearchAlongPath = Me.CheckBoxAlongPath.Checked
            ShouldCreateNewHost = CreateNewTypesCheckBox.Checked
            ImportFromCADInfoRadioButton_RayCast = RadioButtonRayCast.Checked
        End If

        Try
            Dim CurveLocationPairs As New List(Of LocationInformation)
            CurveLocationPairs.Add(CurrentLocationInfo)

            For Each CurrentPair As LocationInformation In CurveLocationPairs
                Dim TextNote1 As TextNote = Nothing
                Try
                    Dim MyTextNoteOptions As New TextNoteOptions()
                    MyTextNoteOptions.TypeId = MyTextNoteType.Id
                    MyTextNoteOptions.Rotation = 0
                    MyTextNoteOptions.KeepRotatedTextReadable = False


                    ' Alignments are matched case-sensitively against enum member names such as
                    ' "Left" or "Top". Any other value, or Nothing, leaves the TextNoteOptions
                    ' default.
                    If CurrentPair.TextHorizontalAlignment IsNot Nothing Then
                        If CurrentPair.TextHorizontalAlignment = HorizontalTextAlignment.Left.ToString Then
                            MyTextNoteOptions.HorizontalAlignment = HorizontalTextAlignment.Left
                        ElseIf CurrentPair.TextHorizontalAlignment = HorizontalTextAlignment.Right.ToString Then
                            MyTextNoteOptions.HorizontalAlignment = HorizontalTextAlignment.Right
                        ElseIf CurrentPair.TextHorizontalAlignment = HorizontalTextAlignment.Center.ToString Then
                            MyTextNoteOptions.HorizontalAlignment = HorizontalTextAlignment.Center
                        End If

                    End If

                    If CurrentPair.TextVerticalAlignment IsNot Nothing Then
                        If CurrentPair.TextVerticalAlignment = VerticalTextAlignment.Middle.ToString Then
                            MyTextNoteOptions.VerticalAlignment = VerticalTextAlignment.Middle
                        ElseIf CurrentPair.TextVerticalAlignment = VerticalTextAlignment.Bottom.ToString Then
                            MyTextNoteOptions.VerticalAlignment = VerticalTextAlignment.Bottom
                        ElseIf CurrentPair.TextVerticalAlignment = VerticalTextAlignment.Top.ToString Then
                            MyTextNoteOptions.VerticalAlignment = VerticalTextAlignment.Top
                        End If
                    End If
                    ' The default 2/12 is in Revit's internal unit of feet, that is 2 inches. A
                    ' TextWidth string such as "0.5" is taken as feet directly, and one that fails
                    ' to parse keeps the default.
                    Dim TextWidth As Double = 2 / 12

                    If CurrentPair.TextWidth IsNot Nothing Then
                        If CurrentPair.TextWidth <> "" Then
                            Try
                                TextWidth = CDbl(CurrentPair.TextWidth)
                            Catch ex As Exception

                            End Try
                        End If
                    End If

                    ' Wrapping stays on unless TextWrap is "false" in any letter case. The wrapped
                    ' overload fixes the note's width, and the other overload creates unwrapped
                    ' text.
                    Dim ShouldWrap As Boolean = True
                    If CurrentPair.TextWrap IsNot Nothing Then
                        If CurrentPair.TextWrap.ToLower = "false" Then
                            ShouldWrap = False
                        End If
                    End If

                    If ShouldWrap Then
                        TextNote1 = TextNote.Create(MyDoc, MyDoc.ActiveView.Id, CurrentPair.StartPoint, TextWidth, "<SET PROPERTY.TEXT FOR TEXT NOTE>", MyTextNoteOptions)
                    Else
                        TextNote1 = TextNote.Create(MyDoc, MyDoc.ActiveView.Id, CurrentPair.StartPoint, "<SET PROPERTY.TEXT FOR TEXT NOTE>", MyTextNoteOptions)
                    End If

                    If TextNote1 IsNot Nothing Then
                        ' If the parameter is missing, Set throws into the Catch even though the
                        ' note already exists.
                        Dim CurrentParameter As Parameter = TextNote1.Parameter(BuiltInParameter.TEXT_ALWAYS_USE_VIEW_DIRECTION_AS_UP)
                        CurrentParameter.Set(0)
                        NewTextNoteId = TextNote1.Id
                    End If

                Catch ex As Exception
                    Dim TempString As String = ""
                End Try

                ' The id is recorded again outside the Try, so a note created before a later step
                ' threw still has its id returned.
                If TextNote1 IsNot Nothing Then
                    NewTextNoteId = TextNote1.Id
                End If

            Next

        Catch ex As Exception

        End Try

        Return NewTextNoteId

    End Function
End Class
