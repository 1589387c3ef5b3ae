' Places one or more instances of a family type in the active document for one location record. It
' first picks a level. Line locations are then expanded into start, end and evenly spaced points.
' When asked, it also finds or duplicates a type whose family-and-type text matches the source
' element. For each point, the family's placement type decides which creation call is used.
' Work-plane families need a face, so when the record has none, a temporary floor (horizontal) or
' wall (vertical) is built through the point, its face is used, and the host is deleted after
' placement. The source element's mark, and on the options tab a user-chosen parameter, are then
' written to each new instance, and most failures are caught and swallowed.
Imports System.IO
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports System.Text.RegularExpressions
Imports Autodesk.Revit.Exceptions
Imports Autodesk.Revit.DB.Analysis
Imports Autodesk.Revit.DB.Structure
Imports System.ComponentModel
Imports Autodesk.Revit.UI.Events
Imports Autodesk.Revit.UI.Selection
Imports System.Math

Partial Public Class ParameterXfmrForm


    ''' <summary>
    ''' Returns the Id held by MyFamilyInstance after the latest pass through the location loop, or
    ''' Nothing when no instance was made or an exception reached the outer Try. Elements are
    ''' created, moved and deleted in MyDoc, so the caller must have a Revit transaction open.
    ''' MyFamilySymbol may be replaced by a matched or duplicated type partway through, and later
    ''' records then use that type.
    ''' </summary>
    Private Function CreateElementAtLocation(ByVal CurrentLocationInfo As LocationInformation, ByVal MyLinkedDoc As Document, ByVal MyFamilySymbol As FamilySymbol) As ElementId
        Dim MyElementID As ElementId = Nothing
        ' Turns on the extra rotation about a vertical axis for non-work-plane families in the
        ' local branch; only the relative-offset checkbox on tab 3 can set it.
        Dim CreateOnFaces As Boolean = False
        ' True selects a temporary floor host and False a temporary wall host. It starts True, and
        ' outside tab 3 it is only ever set to False, so once a record with a vertical host
        ' orientation is seen it stays False for the rest of the loop.
        Dim IsFaceBased As Boolean = True


        ' These flags decide which points of a line location get an instance and whether types are
        ' matched or duplicated. Ray casting also decides whether a source in another document
        ' sends a record to the branch that always builds a temporary host.
        Dim MyAtPathStart As Boolean = False
        Dim MyAtPathEnd As Boolean = False
        Dim MyAlongPath As Boolean = False
        Dim MakeNewFamilyTypes As Boolean = False
        Dim MyRayCast As Boolean = False


        ' Only the options tab (index 3) reads these controls. From any other tab every flag stays
        ' False, so a line location yields no points at all and no types are created.
        If Me.TabControl1.SelectedIndex = 3 Then
            CreateOnFaces = Me.CheckBoxRelativeOffset.Checked
            MyAtPathStart = Me.CheckBoxAtPathStart.Checked
            MyAtPathEnd = Me.CheckBoxAtPatheEnd.Checked
            MyAlongPath = Me.CheckBoxAlongPath.Checked
            MakeNewFamilyTypes = Me.CreateNewTypesCheckBox.Checked
            MyRayCast = Me.RadioButtonRayCast.Checked
        End If

        Dim MyFamilyInstance As FamilyInstance = Nothing

        Try

            'Don't use the wrong level
            If Not IsNothing(CurrentLocationInfo.CurrentLevel) Then
                ' A level belonging to the document whose path name equals MyDoc's is cleared, so
                ' the search below picks one from ListOfLevels instead.
                If CurrentLocationInfo.CurrentLevel.Document.PathName = MyDoc.PathName Then
                    CurrentLocationInfo.CurrentLevel = Nothing
                End If
            End If


            'Dont just use the first level found.
            If IsNothing(CurrentLocationInfo.CurrentLevel) Then
                ' Picks the highest level at or below the start point, using -1 as the marker for
                ' "nothing picked yet". The first listed level is kept as a fallback when none
                ' lies below, and an empty ListOfLevels leaves CurrentLevel as Nothing. Example
                ' with Z = 12.3 and levels listed 20, 0, 10: 20 is taken first (difference -7.7).
                ' Level 0 replaces it because 20 lies above the point (difference 12.3). Level 10
                ' replaces that because 2.3 < 12.3, so the result is level 10.
                Dim templvl As Level = Nothing
                Dim ElevationDiff As Double = -1
                For Each MyLevel As Element In Me.ListOfLevels
                    Dim FoundLevel As Level = TryCast(MyLevel, Level)
                    If ElevationDiff = -1 Then
                        templvl = FoundLevel
                        ElevationDiff = CurrentLocationInfo.StartPoint.Z - FoundLevel.ProjectElevation

                    End If

                    ' Z is rounded to four decimals, so a point a tiny amount below a level still
                    ' counts that level as at or below it; for example, 9.99999 rounds to 10
                    ' against a level at 10.
                    If FoundLevel.ProjectElevation <= Math.Round(CurrentLocationInfo.StartPoint.Z, 4) Then
                        If ElevationDiff = -1 Then
                            templvl = FoundLevel
                            ElevationDiff = CurrentLocationInfo.StartPoint.Z - FoundLevel.ProjectElevation
                        Else
                            'lower than start point so take it if it is closer
                            If templvl.ProjectElevation > Math.Round(CurrentLocationInfo.StartPoint.Z, 4) Or CurrentLocationInfo.StartPoint.Z - FoundLevel.ProjectElevation < ElevationDiff Then
                                templvl = FoundLevel
                                ElevationDiff = CurrentLocationInfo.StartPoint.Z - FoundLevel.ProjectElevation
                            End If
                        End If
                    End If
                Next

                ' The chosen level is stored on the incoming record. The level-based branch below
                ' reads it from there rather than from each point record.
                CurrentLocationInfo.CurrentLevel = templvl

            End If


            ' Holds one record per instance to place. An empty list means the loop does nothing
            ' and the function returns Nothing.
            Dim MyLocationInformation As New List(Of LocationInformation)

            ' Any type other than POINT, UNKNOWN or empty is handled as a path. Path records use
            ' the stored rotation plus 90 degrees for every point taken from them.
            If CurrentLocationInfo.LocationType <> "POINT" And CurrentLocationInfo.LocationType <> "UNKNOWN" And CurrentLocationInfo.LocationType <> "" Then 'line
                'might need to compare more things, if its just the orientation rotation then it is fine,
                'maintain is use
                Dim MyNewLocationInformationRotated As LocationInformation = CurrentLocationInfo
                MyNewLocationInformationRotated.Rotation = MyNewLocationInformationRotated.Rotation + 90

                If MyAtPathStart = True Then
                    MyLocationInformation.Add(MyNewLocationInformationRotated)
                End If

                If MyAtPathEnd = True Then
                    ' The end-of-path record is the rotated record with StartPoint replaced by
                    ' EndPoint, because every placement below reads StartPoint.
                    Dim AddPathEnd As LocationInformation = MyNewLocationInformationRotated
                    AddPathEnd.StartPoint = MyNewLocationInformationRotated.EndPoint
                    MyLocationInformation.Add(AddPathEnd)
                End If


                If MyAlongPath = True Then
                    ' Blank spacing boxes are written back as "0" before parsing. Non-numeric text
                    ' makes CDbl throw, which the outer Try catches, and the function then returns
                    ' Nothing.
                    If Me.TextBoxMinDistanceFromCorners.Text = "" Then Me.TextBoxMinDistanceFromCorners.Text = "0"
                    If Me.TextBoxDeviceSpacing.Text = "" Then Me.TextBoxDeviceSpacing.Text = "0"
                    Dim MinDistance As Double = CDbl(Me.TextBoxDeviceSpacing.Text)
                    Dim CornerDistance As Double = CDbl(Me.TextBoxMinDistanceFromCorners.Text)

                    ' Both distances are converted to feet, Revit's internal length unit, using
                    ' the unit names chosen in each combo box.
                    MinDistance = ConvertOtherUnitsToFeet(MinDistance, Me.ComboBoxIntervalUnits.Text)
                    CornerDistance = ConvertOtherUnitsToFeet(CornerDistance, Me.ComboBoxFromCornerUnits.Text)

                    Dim PointList As List(Of XYZ) = GetPointsFromCurveAndSpacing(MyNewLocationInformationRotated, MinDistance, 0, CornerDistance)

                    ' Each returned point becomes a record. The loop stops on reaching a point
                    ' equal to the list's last point, so that point, and any point after an equal
                    ' one, gets no instance.
                    For Each CurrentPoint As XYZ In PointList
                        If CurrentPoint.Equals(PointList.Last) Then
                            Exit For
                        End If
                        Dim NewLocInfo As LocationInformation = MyNewLocationInformationRotated
                        NewLocInfo.StartPoint = CurrentPoint
                        MyLocationInformation.Add(NewLocInfo)
                    Next
                End If
            Else
                ' A point or empty-typed location is used as given. UNKNOWN adds nothing.
                If CurrentLocationInfo.LocationType <> "UNKNOWN" Then MyLocationInformation.Add(CurrentLocationInfo)
            End If

            ' The source element's mark and one type value are read once, before the loop. Every
            ' placed instance reuses them, and they also name duplicated types. Any failure leaves
            ' both as empty strings.
            Dim SourceElementTagValue As String = ""
            Dim SourceElementTypeValue As String = ""
            Try
                Dim MySourceDoc As Document = GetDocumentFromDocumentName(CurrentLocationInfo.SourceElementDocumentName)
                If Not IsNothing(MySourceDoc) Then
                    If Not IsNothing(CurrentLocationInfo.SourceElementID) Then

                        Dim MySourceElement As Element = MySourceDoc.GetElement(CurrentLocationInfo.SourceElementID)
                        If Not IsNothing(MySourceElement) Then
                            'Label Number, BuiltInParameter.ALL_MODEL_MARK
                            Dim MyTestParam As Parameter = MySourceElement.Parameter(BuiltInParameter.ALL_MODEL_MARK)
                            If Not IsNothing(MyTestParam) Then
                                ' An empty or missing mark keeps SourceElementTagValue empty,
                                ' which skips the mark copy after placement.
                                SourceElementTagValue = MyTestParam.AsString
                            End If

                            Dim MySourceFi As FamilyInstance = TryCast(MySourceElement, FamilyInstance)
                            If Not IsNothing(MySourceFi) Then
                                ' The type parameter is looked up by a built-in id written as a
                                ' raw integer. It is read only when the source is a family
                                ' instance.
                                Dim SymbolParam As Parameter = MySourceFi.Symbol.Parameter(CType(-1001405, BuiltInParameter))
                                If Not IsNothing(SymbolParam) Then
                                    SourceElementTypeValue = SymbolParam.AsString
                                End If
                            End If
                        End If
                    End If
                End If

            Catch ex As Exception
                Dim MyExabee As String = ""
            End Try

            ' Each record gets one placement attempt. Placement and parameter copying each sit in
            ' their own Try, so a failure in one record usually leaves the later records to run.
            For Each CurrentLocationInfo0 As LocationInformation In MyLocationInformation
                'If I use the location orientation I dont need it to be based off the band information of horizontal or vertical
                If Me.TabControl1.SelectedIndex = 3 Then
                    ' On the options tab, the horizontal radio button sets the host kind for every
                    ' record. Elsewhere, a HostOrientation equal to "vertical", ignoring case,
                    ' switches to a wall host.
                    IsFaceBased = Me.RadioButtonHorizontal.Checked
                Else
                    If CurrentLocationInfo0.HostOrientation IsNot Nothing Then
                        If CurrentLocationInfo0.HostOrientation.ToLower = "vertical" Then
                            IsFaceBased = False
                        End If
                    End If
                End If

                ' A missing document name becomes an empty string, which the branch test below
                ' treats like a local source.
                If CurrentLocationInfo0.SourceElementDocumentName Is Nothing Then
                    CurrentLocationInfo0.SourceElementDocumentName = ""
                End If

                Dim SymbolName As String = ""
                ' Type matching reads the source again from the incoming record, not the per-point
                ' one. It runs once per record, so a type duplicated for the first record can be
                ' found, rather than duplicated again, for later ones.
                If MakeNewFamilyTypes Then
                    Try
                        Dim MySourceDoc As Document = GetDocumentFromDocumentName(CurrentLocationInfo.SourceElementDocumentName)
                        If Not IsNothing(MySourceDoc) Then
                            If Not IsNothing(CurrentLocationInfo.SourceElementID) Then

                                Dim MySourceElement As Element = MySourceDoc.GetElement(CurrentLocationInfo.SourceElementID)
                                If Not IsNothing(MySourceElement) Then

                                    ' The source element's family-and-type text is the key that a
                                    ' family type must carry to count as a match.
                                    Dim MyFamAndTypeName As String = GetParameterOrPropertyValue(MySourceElement, "Family and Type", MySourceElement.Document, "Either", False)
                                    Dim familyIDs As HashSet(Of ElementId) = MyFamilySymbol.Family.GetFamilySymbolIds
                                    Dim FoundType As Boolean = False
                                    Dim MySymbolNames As New List(Of String)

                                    ' Every type of the current symbol's family is checked for one
                                    ' whose parameter, fetched by a raw built-in id, equals the
                                    ' key. When several match, the last one scanned wins. All
                                    ' names are collected so a new name can avoid them.
                                    For Each ElemID As ElementId In familyIDs
                                        Dim CurrentFamilySymbol As FamilySymbol = MyDoc.GetElement(ElemID)
                                        If Not IsNothing(CurrentFamilySymbol) Then
                                            MySymbolNames.Add(CurrentFamilySymbol.Name)
                                            Dim TestParam As Parameter = CurrentFamilySymbol.Parameter(CType(-1010104, BuiltInParameter))
                                            If Not IsNothing(TestParam) Then
                                                Dim TestName As String = TestParam.AsString
                                                If TestName = MyFamAndTypeName Then
                                                    MyFamilySymbol = CurrentFamilySymbol
                                                    FoundType = True
                                                End If
                                            End If
                                        End If

                                    Next

                                    If FoundType = False Then
                                        ' Naming a new type: with a source type value, suffixes
                                        ' are tried until the name is unused; for example, with A
                                        ' and A_1 taken the result is A_2. Without it, every
                                        ' character other than ASCII letters, digits, hyphen and
                                        ' slash is removed, so "Door: 900 x 2100" becomes
                                        ' "Door900x2100", and that name is not checked for
                                        ' clashes.
                                        Dim MyNewType As String = "_"

                                        If SourceElementTypeValue <> "" Then
                                            MyNewType = SourceElementTypeValue
                                            Dim intFoundTest As Integer = 1
                                            Do While MySymbolNames.Contains(MyNewType)
                                                MyNewType = SourceElementTypeValue & "_" & intFoundTest.ToString
                                                intFoundTest = intFoundTest + 1
                                            Loop

                                        Else
                                            MyNewType = Regex.Replace(MyFamAndTypeName, "[^A-Za-z0-9\-/]", "")
                                        End If

                                        Try
                                            ' If Duplicate throws, the catch leaves MyFamilySymbol
                                            ' as the existing type, and placement still proceeds
                                            ' with it.
                                            Dim NewElementType As ElementType = MyFamilySymbol.Duplicate(MyNewType)

                                            If Not IsNothing(NewElementType) Then
                                                ' From here the duplicate is the type placed for
                                                ' this and later records. Its key parameter is set
                                                ' to the family-and-type text so later searches
                                                ' match it, and the source type value is copied onto
                                                ' it.
                                                MyFamilySymbol = NewElementType
                                                Try
                                                    Dim TestParam As Parameter = NewElementType.Parameter(CType(-1010104, BuiltInParameter))
                                                    If Not IsNothing(TestParam) Then
                                                        TestParam.Set(MyFamAndTypeName)
                                                    End If

                                                    Dim TestparamMod As Parameter = NewElementType.Parameter(CType(-1001405, BuiltInParameter))
                                                    If Not IsNothing(TestparamMod) Then
                                                        TestparamMod.Set(SourceElementTypeValue)
                                                    End If
                                                    ' When the user's Windows domain name matches the
                                                    ' values checked here, the source type value is also
                                                    ' written to a type parameter found by its name. A
                                                    ' parameter that is absent is skipped.
                                                    If (Environment.UserDomainName.ToUpper.Contains("GARNETRA") Or (System.Environment.UserDomainName.ToUpper = "TT")) Then
                                                        Dim MyString As String = "Tag |G|"
                                                        Dim MyParam As Parameter = NewElementType.LookupParameter(MyString)
                                                        If Not IsNothing(MyParam) Then
                                                            MyParam.Set(SourceElementTypeValue)
                                                        End If
                                                    End If
                                                Catch ex As Exception
                                                    Dim MyExabf As String = ""
                                                End Try
                                            End If
                                        Catch ex As Exception
                                            Dim MyExabe As String = ""

                                        End Try
                                    End If

                                End If
                            End If
                        End If
                    Catch ex As Exception
                        Dim MyExabe As String = ""
                    End Try


                    'Family with same name and parameter values. 
                    'if i can't find it, make one.
                    'should have existing family and cycle through parameter values
                    'If a match, assign it

                End If

                ' Local placement is used when the source document name equals
                ' GetDocCentralName(MyDoc), is empty, or ray casting is off. Only a ray-cast
                ' record from another document takes the other branch, which always builds a
                ' temporary host.
                If GetDocCentralName(MyDoc) = CurrentLocationInfo0.SourceElementDocumentName Or CurrentLocationInfo0.SourceElementDocumentName = "" Or Not MyRayCast Then

                    'Create a local family instance at current point
                    Try
                        ' An inactive type cannot be instantiated. Activation plus a regenerate
                        ' makes it usable before NewFamilyInstance is called.
                        If Not MyFamilySymbol.IsActive Then
                            MyFamilySymbol.Activate()
                            MyDoc.Regenerate()
                        End If

                        ' Work-plane families need a face reference and a direction. This block
                        ' supplies whichever of the two the record lacks.
                        If MyFamilySymbol.Family.FamilyPlacementType = FamilyPlacementType.WorkPlaneBased Then
                            'rotation of item is getting reset

                            'use the vectors from above
                            If CurrentLocationInfo0.SourceVectorDirection Is Nothing Then
                                ' Builds a horizontal direction from Rotation in degrees, adding
                                ' 90 except for families whose name contains "Equipment
                                ' Connection". For example, Rotation 0 gives 90 degrees and (0, 1,
                                ' 0), while for those families it gives (1, 0, 0).
                                Dim RotationAngle As Double = CurrentLocationInfo0.Rotation
                                If MyFamilySymbol.Family.Name.Contains("Equipment Connection") Then
                                Else
                                    RotationAngle = RotationAngle + 90
                                End If

                                RotationAngle = RotationAngle * Math.PI / 180

                                Dim VectorDirection As XYZ = New XYZ(Math.Cos(RotationAngle), Math.Sin(RotationAngle), 0)
                                CurrentLocationInfo0.SourceVectorDirection = VectorDirection
                            End If
                            Dim FoundWall As Wall = Nothing
                            Dim FoundFloor As Floor = Nothing
                            Dim VectorDirectiveValue As XYZ = CurrentLocationInfo0.SourceVectorDirection
                            Dim FaceFlipped As Boolean = False

                            If IsFaceBased Then

                                'Horizontal floor based stuff
                                If CurrentLocationInfo0.SourceReference Is Nothing Then
                                    'make a floor with a reference at the current point(current levels)

                                    Dim MyPoint1 As XYZ = CurrentLocationInfo0.StartPoint + New XYZ(1, 1, 0)
                                    Dim MyPoint2 As XYZ = CurrentLocationInfo0.StartPoint + New XYZ(-1, 1, 0)
                                    Dim MyPoint3 As XYZ = CurrentLocationInfo0.StartPoint + New XYZ(-1, -1, 0)
                                    Dim MyPoint4 As XYZ = CurrentLocationInfo0.StartPoint + New XYZ(1, -1, 0)
                                    Dim MyCreateApp As Autodesk.Revit.Creation.Application = MyDoc.Application.Create

                                    ' The corners form a 2 by 2 foot square centred on the start
                                    ' point, joined in order into one closed loop that outlines
                                    ' the temporary floor.
                                    Dim MyLine1 As Line = Line.CreateBound(MyPoint1, MyPoint2)
                                    Dim MyLine2 As Line = Line.CreateBound(MyPoint2, MyPoint3)
                                    Dim MyLine3 As Line = Line.CreateBound(MyPoint3, MyPoint4)
                                    Dim MyLine4 As Line = Line.CreateBound(MyPoint4, MyPoint1)
                                    Dim MyCurve1 As Curve = MyLine1
                                    Dim MyCurve2 As Curve = MyLine2
                                    Dim MyCurve3 As Curve = MyLine3
                                    Dim MyCurve4 As Curve = MyLine4

                                    Dim CurveLoop1 As New CurveLoop
                                    CurveLoop1.Append(MyCurve1)
                                    CurveLoop1.Append(MyCurve2)
                                    CurveLoop1.Append(MyCurve3)
                                    CurveLoop1.Append(MyCurve4)
                                    Dim ListOfCurveLoops As New List(Of CurveLoop)
                                    ListOfCurveLoops.Add(CurveLoop1)

                                    'use floor 
                                    Dim MyFloorType As FloorType = Nothing

                                    ' The first floor type the collector returns is used. With
                                    ' none, MyFloorType stays Nothing and Floor.Create throws,
                                    ' which the surrounding Try catches, so the record gets no
                                    ' instance.
                                    Dim FilterClass2 As FilteredElementCollector = New Autodesk.Revit.DB.FilteredElementCollector(MyDoc).OfClass(GetType(FloorType))
                                    Dim Flist2 As ICollection(Of Autodesk.Revit.DB.Element) = FilterClass2.ToElements
                                    For Each FoundFloorType As FloorType In Flist2

                                        MyFloorType = FoundFloorType
                                        Exit For

                                    Next
                                    ' The floor is placed on the record's level. A Nothing level
                                    ' also throws here and is caught the same way.
                                    FoundFloor = Autodesk.Revit.DB.Floor.Create(MyDoc, ListOfCurveLoops, MyFloorType.Id, CurrentLocationInfo0.CurrentLevel.Id)

                                    ' The floor is shifted half a foot in X. GetClosestFace then
                                    ' picks its face nearest the start point for an upward normal.
                                    ' ComputeReferences must be on, or the face would carry no
                                    ' Reference to host on.
                                    Dim MyBottomOffset As XYZ = New XYZ(0.5, 0, 0)
                                    FoundFloor.Location.Move(MyBottomOffset)
                                    Dim MyOptions As Options = MyApp.Application.Create.NewGeometryOptions
                                    MyOptions.ComputeReferences = True
                                    Dim MyFace2 As Autodesk.Revit.DB.Face = GetClosestFace(FoundFloor, CurrentLocationInfo0.StartPoint, XYZ.BasisZ, MyOptions)
                                    Dim CurentPlane As Autodesk.Revit.DB.PlanarFace = TryCast(MyFace2, Autodesk.Revit.DB.PlanarFace)
                                    ' The face height is read as a PlanarFace origin, and the
                                    ' floor is lifted by the gap so the face passes through the
                                    ' start point; for example, point Z 3.0 and face Z 0.5 give a
                                    ' 2.5 foot move.
                                    Dim Zvalue As Double = CurentPlane.Origin.Z
                                    'This is the best way to set the right position
                                    Dim MyBottomOffset0 As XYZ = New XYZ(0, 0, CurrentLocationInfo0.StartPoint.Z - Zvalue)
                                    FoundFloor.Location.Move(MyBottomOffset0)

                                    ' Storing the reference on the record is what
                                    ' NewFamilyInstance below hosts on.
                                    CurrentLocationInfo0.SourceReference = MyFace2.Reference
                                End If
                            Else

                                'Vertical Wall based stuff
                                If CurrentLocationInfo0.SourceReference Is Nothing Then
                                    'make a wall
                                    Dim myWallStart As XYZ = CurrentLocationInfo0.StartPoint - CurrentLocationInfo0.SourceVectorDirection
                                    Dim myWallEnd As XYZ = CurrentLocationInfo0.StartPoint + CurrentLocationInfo0.SourceVectorDirection

                                    Dim MyCreateApp As Autodesk.Revit.Creation.Application = MyDoc.Application.Create
                                    ' The temporary wall runs from StartPoint minus
                                    ' SourceVectorDirection to StartPoint plus it, so a unit
                                    ' direction gives a 2 foot wall centred on the point. False
                                    ' makes it non-structural.
                                    Dim MyWallCurve As Line = Line.CreateBound(myWallStart, myWallEnd)
                                    Dim newCurve As Curve = MyWallCurve

                                    FoundWall = Wall.Create(MyDoc, newCurve, CurrentLocationInfo0.CurrentLevel.Id, False)
                                    'Just get it on the side of the middle of the wall / so you can get a face on both sides.
                                    'end the moves

                                    If CurrentLocationInfo0.NormalAtUV Is Nothing Then
                                        ' Without a stored normal, one is built from Rotation in
                                        ' degrees; for example, 90 gives (0, 1, 0).
                                        Dim RotationAngle As Double = CurrentLocationInfo0.Rotation
                                        RotationAngle = RotationAngle * Math.PI / 180

                                        Dim VectorDirection As XYZ = New XYZ(Math.Cos(RotationAngle), Math.Sin(RotationAngle), 0)
                                        CurrentLocationInfo0.NormalAtUV = VectorDirection
                                    End If

                                    ' The wall is shifted back along the normal by half its width
                                    ' (a 0.5 foot wall moves 0.25 feet). GetClosestFace then looks
                                    ' for the face nearest the point that has that normal.
                                    Dim MyWallOffset0 As XYZ = -CurrentLocationInfo0.NormalAtUV * FoundWall.Width / 2

                                    FoundWall.Location.Move(MyWallOffset0)

                                    Dim MyOptions As Options = MyApp.Application.Create.NewGeometryOptions
                                    MyOptions.ComputeReferences = True
                                    Dim MyFace As Autodesk.Revit.DB.Face = GetClosestFace(FoundWall, CurrentLocationInfo0.StartPoint, CurrentLocationInfo0.NormalAtUV, MyOptions)
                                    CurrentLocationInfo0.SourceReference = MyFace.Reference
                                    ' The placement direction is the normal turned a quarter turn
                                    ' in plan. Negating (N.Y, -N.X, N.Z) gives (-N.Y, N.X, -N.Z),
                                    ' so N = (0, 1, 0) yields (-1, 0, 0).
                                    VectorDirectiveValue = New XYZ(CurrentLocationInfo0.NormalAtUV.Y, -CurrentLocationInfo0.NormalAtUV.X, CurrentLocationInfo0.NormalAtUV.Z)
                                    VectorDirectiveValue = -VectorDirectiveValue

                                    ' Line records hosted on a temporary wall are marked so their
                                    ' work plane is flipped after placement.
                                    If CurrentLocationInfo0.LocationType.ToUpper = "LINE" Then FaceFlipped = True

                                End If

                            End If


                            Try
                                ' A failed placement is swallowed here, and the flip attempt and
                                ' host deletes below still run.
                                MyFamilyInstance = MyDoc.Create.NewFamilyInstance(CurrentLocationInfo0.SourceReference, CurrentLocationInfo0.StartPoint, VectorDirectiveValue, MyFamilySymbol)
                            Catch ex As Exception
                                Dim MyExac As String = ""
                            End Try


                            Try
                                ' The work plane is flipped for one category, given as a raw
                                ' integer id, or for the marked wall case. With no instance, the
                                ' property access throws and is caught.
                                If MyFamilySymbol.Category.Id.IntegerValue = -2001120 Or FaceFlipped Then MyFamilyInstance.IsWorkPlaneFlipped = True
                            Catch ex As Exception
                                Dim MyExad As String = ""
                            End Try

                            ' The temporary hosts exist only to supply a face reference. They are
                            ' deleted after placement and the flip.
                            If FoundWall IsNot Nothing Then MyDoc.Delete(FoundWall.Id)

                            If FoundFloor IsNot Nothing Then MyDoc.Delete(FoundFloor.Id)
                        ElseIf MyFamilySymbol.Family.FamilyPlacementType = FamilyPlacementType.OneLevelBasedHosted Then
                            'rotation of item is getting reset
                            MyFamilyInstance = MyDoc.Create.NewFamilyInstance(CurrentLocationInfo0.StartPoint, MyFamilySymbol, CurrentLocationInfo0.SourceHostElement, Autodesk.Revit.DB.Structure.StructuralType.NonStructural)
                            ' Hosted one-level families are placed at the start point on the
                            ' record's SourceHostElement. They are rotated only when the
                            ' relative-offset option is on.
                            If MyFamilyInstance Is Nothing Then
                            Else
                                If CreateOnFaces Then
                                    'change the rotation.
                                    'plan is set to a certain level(potentially)
                                    Dim RotationAngle As Double = CurrentLocationInfo0.Rotation * Math.PI / 180
                                    ' Angles within 0.0001 radians of zero are skipped. Otherwise
                                    ' the instance turns about a vertical line through its start
                                    ' point; for example, Rotation 45 gives about 0.785 radians.
                                    If RotationAngle < 0.0001 And RotationAngle > -0.0001 Then
                                    Else
                                        Dim MyPoint As XYZ = CurrentLocationInfo0.StartPoint
                                        ' The axis runs from Z 0 to Z 1 at the point's X and Y, so
                                        ' only its plan position affects the rotation.
                                        Dim MyLine As Line = Line.CreateBound(New XYZ(MyPoint.X, MyPoint.Y, 0), New XYZ(MyPoint.X, MyPoint.Y, 1))

                                        Try
                                            ElementTransformUtils.RotateElement(MyDoc, MyFamilyInstance.Id, MyLine, RotationAngle)
                                        Catch ex As Exception
                                            Dim MyExa As String = ex.Message
                                        End Try
                                    End If
                                End If
                            End If
                        ElseIf MyFamilySymbol.Family.FamilyPlacementType = FamilyPlacementType.ViewBased Then
                            ' View-based families are placed in MyDoc's active view, with the same
                            ' optional rotation as above.
                            MyFamilyInstance = MyDoc.Create.NewFamilyInstance(CurrentLocationInfo0.StartPoint, MyFamilySymbol, MyDoc.ActiveView)
                            If MyFamilyInstance Is Nothing Then
                            Else
                                If CreateOnFaces Then
                                    'change the rotation.
                                    'plan is set to a certain level(potentially)
                                    Dim RotationAngle As Double = CurrentLocationInfo0.Rotation * Math.PI / 180
                                    If RotationAngle < 0.0001 And RotationAngle > -0.0001 Then
                                    Else
                                        Dim MyPoint As XYZ = CurrentLocationInfo0.StartPoint
                                        Dim MyLine As Line = Line.CreateBound(New XYZ(MyPoint.X, MyPoint.Y, 0), New XYZ(MyPoint.X, MyPoint.Y, 1))

                                        Try
                                            ElementTransformUtils.RotateElement(MyDoc, MyFamilyInstance.Id, MyLine, RotationAngle)
                                        Catch ex As Exception
                                            Dim MyExa As String = ex.Message
                                        End Try
                                    End If
                                End If
                            End If

                        Else
                            ' Other families are placed on the level found for the incoming
                            ' record, with Z made relative to it; for example, start Z 12.3 on a
                            ' level at 10 becomes 2.3. Without a level, the absolute point is
                            ' used.
                            Dim MyStructuralType As Autodesk.Revit.DB.Structure.StructuralType = Autodesk.Revit.DB.Structure.StructuralType.NonStructural
                            If CurrentLocationInfo.CurrentLevel IsNot Nothing Then
                                Dim MyLevelPoint As XYZ = New XYZ(CurrentLocationInfo0.StartPoint.X, CurrentLocationInfo0.StartPoint.Y, CurrentLocationInfo0.StartPoint.Z - CurrentLocationInfo.CurrentLevel.ProjectElevation)

                                MyFamilyInstance = MyDoc.Create.NewFamilyInstance(MyLevelPoint, MyFamilySymbol, CurrentLocationInfo.CurrentLevel, MyStructuralType)
                            Else
                                MyFamilyInstance = MyDoc.Create.NewFamilyInstance(CurrentLocationInfo0.StartPoint, MyFamilySymbol, MyStructuralType)
                            End If

                            If MyFamilyInstance Is Nothing Then
                            Else
                                ' The same optional rotation as the other local cases applies.
                                If CreateOnFaces Then
                                    'change the rotation.
                                    'plan is set to a certain level(potentially)
                                    Dim RotationAngle As Double = CurrentLocationInfo0.Rotation * Math.PI / 180
                                    If RotationAngle < 0.0001 And RotationAngle > -0.0001 Then
                                    Else
                                        Dim MyPoint As XYZ = CurrentLocationInfo0.StartPoint
                                        Dim MyLine As Line = Line.CreateBound(New XYZ(MyPoint.X, MyPoint.Y, 0), New XYZ(MyPoint.X, MyPoint.Y, 1))

                                        Try
                                            ElementTransformUtils.RotateElement(MyDoc, MyFamilyInstance.Id, MyLine, RotationAngle)
                                        Catch ex As Exception
                                            Dim MyExa As String = ex.Message
                                        End Try
                                    End If
                                End If
                            End If

                        End If
                    Catch ex As Exception

                    End Try

                    ' MyElementID is reassigned on each pass, so only one Id reaches the caller.
                    If MyFamilyInstance IsNot Nothing Then
                        MyElementID = MyFamilyInstance.Id
                    End If
                Else

                    ' Ray-cast branch: a temporary floor or wall is always built, and its face
                    ' replaces any SourceReference the record held.
                    Dim NewWall As Wall = Nothing
                    Dim NewFloor As Floor = Nothing
                    If IsFaceBased Then

                        Dim MyPoint1 As XYZ = CurrentLocationInfo0.StartPoint + New XYZ(1, 1, 0)
                        Dim MyPoint2 As XYZ = CurrentLocationInfo0.StartPoint + New XYZ(-1, 1, 0)
                        Dim MyPoint3 As XYZ = CurrentLocationInfo0.StartPoint + New XYZ(-1, -1, 0)
                        Dim MyPoint4 As XYZ = CurrentLocationInfo0.StartPoint + New XYZ(1, -1, 0)
                        Dim MyCreateApp As Autodesk.Revit.Creation.Application = MyDoc.Application.Create

                        ' The same 2 by 2 foot square outline as the local floor host is used,
                        ' centred on the start point.
                        Dim MyLine1 As Line = Line.CreateBound(MyPoint1, MyPoint2)
                        Dim MyLine2 As Line = Line.CreateBound(MyPoint2, MyPoint3)
                        Dim MyLine3 As Line = Line.CreateBound(MyPoint3, MyPoint4)
                        Dim MyLine4 As Line = Line.CreateBound(MyPoint4, MyPoint1)
                        Dim MyCurve1 As Curve = MyLine1
                        Dim MyCurve2 As Curve = MyLine2
                        Dim MyCurve3 As Curve = MyLine3
                        Dim MyCurve4 As Curve = MyLine4

                        Dim CurveLoop1 As New CurveLoop
                        CurveLoop1.Append(MyCurve1)
                        CurveLoop1.Append(MyCurve2)
                        CurveLoop1.Append(MyCurve3)
                        CurveLoop1.Append(MyCurve4)
                        Dim ListOfCurveLoops As New List(Of CurveLoop)
                        ListOfCurveLoops.Add(CurveLoop1)

                        'use floor 
                        Dim MyFloorType As FloorType = Nothing

                        ' The first floor type is used again. With none, Floor.Create throws, and
                        ' because this code is outside the inner Try, the outer catch ends the
                        ' loop.
                        Dim FilterClass2 As FilteredElementCollector = New Autodesk.Revit.DB.FilteredElementCollector(MyDoc).OfClass(GetType(FloorType))
                        Dim Flist2 As ICollection(Of Autodesk.Revit.DB.Element) = FilterClass2.ToElements
                        For Each FoundFloorType As FloorType In Flist2

                            MyFloorType = FoundFloorType
                            Exit For

                        Next
                        NewFloor = Autodesk.Revit.DB.Floor.Create(MyDoc, ListOfCurveLoops, MyFloorType.Id, CurrentLocationInfo0.CurrentLevel.Id)

                        Dim MyBottomOffset As XYZ = New XYZ(0.5, 0, 0)
                        NewFloor.Location.Move(MyBottomOffset)
                        Dim MyOptions As Options = MyApp.Application.Create.NewGeometryOptions
                        MyOptions.ComputeReferences = True
                        ' The same half-foot X shift, closest-face search and vertical lift as the
                        ' local floor path put the face through the start point.
                        Dim MyFace2 As Autodesk.Revit.DB.Face = GetClosestFace(NewFloor, CurrentLocationInfo0.StartPoint, XYZ.BasisZ, MyOptions)
                        Dim CurentPlane As Autodesk.Revit.DB.PlanarFace = TryCast(MyFace2, Autodesk.Revit.DB.PlanarFace)
                        Dim Zvalue As Double = CurentPlane.Origin.Z
                        'This is the best way to set the right position
                        Dim MyBottomOffset0 As XYZ = New XYZ(0, 0, CurrentLocationInfo0.StartPoint.Z - Zvalue)
                        NewFloor.Location.Move(MyBottomOffset0)

                        CurrentLocationInfo0.SourceReference = MyFace2.Reference

                    Else
                        'make a wall
                        Dim myWallStart As XYZ = CurrentLocationInfo0.StartPoint - CurrentLocationInfo0.SourceVectorDirection
                        ' The wall direction here is SourceVectorDirection exactly as stored.
                        ' Unlike the local branch, nothing derives it from Rotation first.
                        Dim myWallEnd As XYZ = CurrentLocationInfo0.StartPoint + CurrentLocationInfo0.SourceVectorDirection

                        Dim MyCreateApp As Autodesk.Revit.Creation.Application = MyDoc.Application.Create
                        Dim MyWallCurve As Line = Line.CreateBound(myWallStart, myWallEnd)
                        Dim newCurve As Curve = MyWallCurve

                        NewWall = Wall.Create(MyDoc, newCurve, CurrentLocationInfo0.CurrentLevel.Id, False)
                        'Just get it on the side of the middle of the wall / so you can get a face on both sides.
                        'end the moves

                        If CurrentLocationInfo0.NormalAtUV Is Nothing Then
                            Dim RotationAngle As Double = CurrentLocationInfo0.Rotation
                            RotationAngle = RotationAngle * Math.PI / 180

                            Dim VectorDirection As XYZ = New XYZ(Math.Cos(RotationAngle), Math.Sin(RotationAngle), 0)
                            CurrentLocationInfo0.NormalAtUV = VectorDirection
                        End If

                        ' The same half-width shift along the normal as the local branch is
                        ' applied before the face search.
                        Dim MyWallOffset0 As XYZ = -CurrentLocationInfo0.NormalAtUV * NewWall.Width / 2

                        NewWall.Location.Move(MyWallOffset0)

                        Dim MyOptions As Options = MyApp.Application.Create.NewGeometryOptions
                        MyOptions.ComputeReferences = True
                        Dim MyFace As Autodesk.Revit.DB.Face = GetClosestFace(NewWall, CurrentLocationInfo0.StartPoint, CurrentLocationInfo0.NormalAtUV, MyOptions)
                        ' Unlike the local branch, no quarter-turn direction is computed and line
                        ' records get no flip mark. Placement below uses SourceVectorDirection
                        ' directly.
                        CurrentLocationInfo0.SourceReference = MyFace.Reference

                    End If

                    Try
                        ' The type is activated and the document regenerated before placement, as
                        ' in the local branch.
                        If Not MyFamilySymbol.IsActive Then
                            MyFamilySymbol.Activate()
                            MyDoc.Regenerate()
                        End If
                        If MyFamilySymbol.Family.FamilyPlacementType = FamilyPlacementType.WorkPlaneBased Then
                            ' Work-plane families are placed on the temporary face using the
                            ' stored direction. Only the category check flips the work plane here.
                            MyFamilyInstance = MyDoc.Create.NewFamilyInstance(CurrentLocationInfo0.SourceReference, CurrentLocationInfo0.StartPoint, CurrentLocationInfo0.SourceVectorDirection, MyFamilySymbol)
                            Try
                                If MyFamilySymbol.Category.Id.IntegerValue = -2001120 Then MyFamilyInstance.IsWorkPlaneFlipped = True
                            Catch ex As Exception
                                Dim MyExag As String = ""
                            End Try
                        ElseIf MyFamilySymbol.Family.FamilyPlacementType = FamilyPlacementType.OneLevelBasedHosted Then
                            ' Hosted one-level families are placed on SourceHostElement with no
                            ' rotation step.
                            MyFamilyInstance = MyDoc.Create.NewFamilyInstance(CurrentLocationInfo0.StartPoint, MyFamilySymbol, CurrentLocationInfo0.SourceHostElement, Autodesk.Revit.DB.Structure.StructuralType.NonStructural)
                            If MyFamilyInstance Is Nothing Then
                            Else

                            End If
                        Else
                            Dim MyStructuralType As Autodesk.Revit.DB.Structure.StructuralType = Autodesk.Revit.DB.Structure.StructuralType.NonStructural

                            ' Other families are placed at the absolute point with no level. They
                            ' are rotated whenever Rotation is not exactly zero, regardless of the
                            ' relative-offset option.
                            MyFamilyInstance = MyDoc.Create.NewFamilyInstance(CurrentLocationInfo0.StartPoint, MyFamilySymbol, MyStructuralType)

                            If MyFamilyInstance Is Nothing Then
                            Else

                            End If

                            Try
                                If CurrentLocationInfo0.Rotation <> 0 Then
                                    Dim RotationAngle As Double = CurrentLocationInfo0.Rotation * Math.PI / 180
                                    Dim MyPoint As XYZ = CurrentLocationInfo0.StartPoint
                                    Dim MyLine As Line = Line.CreateBound(New XYZ(MyPoint.X, MyPoint.Y, 0), New XYZ(MyPoint.X, MyPoint.Y, 1))
                                    ElementTransformUtils.RotateElement(MyDoc, MyFamilyInstance.Id, MyLine, RotationAngle)
                                End If
                            Catch ex As Exception
                                Dim MyExah As String = ""
                            End Try
                        End If

                    Catch ex As Exception

                    End Try

                    ' The temporary host is deleted whether or not placement succeeded. These
                    ' deletes are outside the inner Try, so a failure here goes to the outer catch
                    ' and ends the loop.
                    If NewWall IsNot Nothing Then
                        MyDoc.Delete(NewWall.Id)
                    End If

                    If NewFloor IsNot Nothing Then
                        MyDoc.Delete(NewFloor.Id)

                    End If

                    If MyFamilyInstance IsNot Nothing Then
                        MyElementID = MyFamilyInstance.Id
                    End If

                End If

                ' Copies source values onto the new instance. The mark goes to the parameter
                ' labelled for ALL_MODEL_MARK through WriteElementParameters, and for the matching
                ' domain it also goes to a parameter found by name. The source is looked up from
                ' the incoming record, not from the per-point one.
                Try
                    Dim MySourceDoc As Document = GetDocumentFromDocumentName(CurrentLocationInfo.SourceElementDocumentName)
                    If Not IsNothing(MySourceDoc) Then
                        If Not IsNothing(CurrentLocationInfo.SourceElementID) Then
                            If Not IsNothing(CurrentLocationInfo.SourceElementID) Then

                                Dim MySourceElement As Element = MySourceDoc.GetElement(CurrentLocationInfo.SourceElementID)
                                If Not IsNothing(MySourceElement) Then
                                    If Not IsNothing(MyFamilyInstance) Then
                                        If SourceElementTagValue <> "" Then
                                            WriteElementParameters(MyFamilyInstance, "Both", True, LabelUtils.GetLabelFor(BuiltInParameter.ALL_MODEL_MARK),
                                               SourceElementTagValue, Nothing, MyDoc, -1)
                                            If (Environment.UserDomainName.ToUpper.Contains("GARNETRA") Or (System.Environment.UserDomainName.ToUpper = "TT")) Then
                                                Dim MyString As String = "Tag Number |G|"
                                                Dim MyParam As Parameter = MyFamilyInstance.LookupParameter(MyString)
                                                If Not IsNothing(MyParam) Then
                                                    MyParam.Set(SourceElementTagValue)
                                                End If
                                            End If
                                        End If

                                        ' On the options tab, when both combo boxes name a
                                        ' parameter, the value read from the chosen source
                                        ' parameter is written to the chosen parameter on the
                                        ' instance.
                                        If Me.TabControl1.SelectedIndex = 3 Then
                                            If ComboBoxTransfer2Parameter.Text <> "" And ComboBoxTransferFromParameter.Text <> "" Then
                                                Dim MyValue As String = GetParameterOrPropertyValue(MySourceElement, ComboBoxTransferFromParameter.Text, MySourceDoc, "Either", False)
                                                WriteElementParameters(MyFamilyInstance, "Both", True, ComboBoxTransfer2Parameter.Text,
                                                   MyValue, Nothing, MyDoc, -1)
                                            End If
                                        End If
                                    End If
                                End If
                            End If

                        End If
                    End If

                Catch ex As Exception
                    Dim MyExab As String = ""
                End Try

            Next

        Catch ex As Exception

        End Try
        ' Nothing is returned when no pass produced an instance or when an exception escaped to
        ' the outer catch.
        Return MyElementID
    End Function

End Class
