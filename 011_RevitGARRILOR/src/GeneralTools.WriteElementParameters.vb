' Applies one named value to a single Revit element and returns a text of problems, or an empty
' string when nothing went wrong. Every branch changes the model directly, so the call has to run
' inside a transaction that is already open on MyDoc. A chain of name tests sends special
' pseudo-names to their own code: type, family, text, endpoints, locations, pinning, flips, view
' style and rotation. Any other name falls through to a search of the element's type parameters,
' then its instance parameters, plus a few electrical-circuit properties. Setting the sheet number
' of a view places that view as a new viewport on the matching sheet. The list of sheets used for
' that is kept in GlobalSheetElementResult and reused by later calls.
Imports System.Data
Imports System.DirectoryServices
Imports System.IO
Imports System.Collections.Generic
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System.Linq

Partial Public Class GeneralTools

#Region "Getters/Setters - Any element - may be for selection"

    ''' <summary>
    ''' TypeInstanceOrBoth is compared case-sensitively with "Type", "Instance" and "Both", so any
    ''' other spelling skips both parameter searches and ends in the not-found message.
    ''' ExactNameMatch picks between a whole-name match and a substring match. AlignmentSelection is
    ''' passed through to the location and viewport helpers for the location branches. The special
    ''' pseudo-names are compared in lower case, so "Location.X" and "location.x" reach the same
    ''' branch.
    ''' </summary>
    Function WriteElementParameters(ByVal currentElement As Element, ByVal TypeInstanceOrBoth As String, ByVal ExactNameMatch As Boolean, ByVal ParamNameToSet As String, ByVal ParamValueToSet As String,
         ByVal MyTransaction As Transaction, ByVal MyDoc As Document, Optional ByVal AlignmentSelection As String = "BottomLeft") As String

        'Sets a parameter or a built-in property of an element.
        'Parameters in the field "parameters" dropdown are plain parameter names; built-in, non-parameter
        '    objects begin with "element.", "location.", "property." etc.  see the strings below
        'The return string names the parameters that could not be modified, or reports that no parameter
        'matching the name was found on the element.  An empty string means no error.

        Dim ActionErrorString As String = ""
        Dim result As String = ""   'string used for partial creation of the final return string ActionErrorString
        Dim resultEl As String = ""   'string used for partial creation of the final return string ActionErrorString
        Dim resultType As String = ""   'string used for partial creation of the final return string ActionErrorString


        ' This check runs before the document is touched, so a caller looping over a selection
        ' that holds a deleted or missing element gets a message back rather than a null-reference
        ' exception.
        If currentElement Is Nothing Then
            Return "At least one element does not exist and cannot be modified."
        End If

        'Checks if the element is in the current model and is avaialble to modify.  Added 5/24/2023
        If MyDoc.IsWorkshared = True Then
            ' The checkout check only runs in workshared documents. Only OwnedByOtherUser stops
            ' the call. Elements that are not owned, or that are owned by the current user,
            ' continue to the setters.
            Dim checkStatus As CheckoutStatus = WorksharingUtils.GetCheckoutStatus(MyDoc, currentElement.Id)
            If checkStatus = CheckoutStatus.OwnedByOtherUser Then
                ' The worksharing tooltip info supplies the owner's user name, which goes into the
                ' message so the user knows whom to ask to release the element. The message also
                ' carries the element id.
                Dim wsti As WorksharingTooltipInfo = WorksharingUtils.GetWorksharingTooltipInfo(MyDoc, currentElement.Id)
                Dim ownedBy As String = wsti.Owner
                Dim errorString As String = "Element " + currentElement.Id.ToString + " is owned by another user and cannot be updated. " _
                        & "Current owner is " + ownedBy
                Return errorString
            End If
        End If

        'BuiltIn Parameter name strings (since BuiltIn.parameter names cannot be defined by .ToString Function only)
        Dim ParTypeName As String = LabelUtils.GetLabelFor(CType(-1002050, BuiltInParameter))
        ' LabelUtils returns display labels in the session's language. Each branch below therefore
        ' accepts both an English literal and the localized label of the same built-in parameter.
        Dim ParFamTypeName As String = LabelUtils.GetLabelFor(CType(-1002052, BuiltInParameter))
        Dim ParFamilyName As String = LabelUtils.GetLabelFor(CType(-1001336, BuiltInParameter))
        Dim ParCategoryName As String = LabelUtils.GetLabelFor(CType(-1140362, BuiltInParameter))
        ' This label is used only at the end, to spot a request to set a view's sheet number.
        ' Matching that name places the view on a sheet instead of writing a string.
        Dim ParSheetNumberName As String = LabelUtils.GetLabelFor(CType(-1006601, BuiltInParameter))
        'more below for electrical system

        'Sets the element's TYPE between an element selected and type selected
        If ParamNameToSet.ToLower = "element.type" Or ParamNameToSet.ToLower = "type" Or ParamNameToSet.ToLower = ParTypeName.ToLower Then
            'if it is the element's type...

            'see if current type is different than the type you want the element to be
            'if so, change it.
            Dim ExistingTypeString As String = GetTypeStringFromElement(currentElement, MyDoc)

            'they are the same; exit this case
            If ExistingTypeString = ParamValueToSet Then
                ' When the current type string already equals the requested value, the call
                ' returns at once with no error and no model change. The comparison is
                ' case-sensitive.
                Return ""
            End If

            ' GetValidTypes lists the types this element may be switched to. Each branch below
            ' searches only this list, so a type name that exists in the model but is not valid
            ' for the element is never chosen.
            Dim ElTypeIDsList As ICollection(Of ElementId) = currentElement.GetValidTypes()

            ' The family string decides which branch switches the type. Walls and floors need
            ' their own typed property, and all other elements use ChangeTypeId.
            Dim ExistingFamilyString As String = GetFamilyStringFromElement(currentElement, MyDoc)

            ' Any exception in this block is caught and discarded. A failed switch or rename
            ' therefore still ends with an empty result and no message for the user.
            Try

                'cast is necessary for the Change Family method to work.  It can be a wall or floor...
                If ExistingFamilyString.ToLower = "wall" Then
                    ' A wall's type is changed through its WallType property, so the element is
                    ' cast first. If the cast fails, the branch does nothing.
                    Dim currentWall As Wall = TryCast(currentElement, Wall)
                    If currentWall Is Nothing = False Then
                        Dim wallType As WallType = Nothing

                        ' The loop skips candidate ids that are not WallType elements and stops at
                        ' the first whose Name equals the requested value exactly, case included.
                        For Each wt As ElementId In ElTypeIDsList
                            Dim WT2 As WallType = TryCast(MyDoc.GetElement(wt), WallType)
                            If WT2 Is Nothing Then
                                Continue For
                            End If
                            If WT2.Name = ParamValueToSet Then
                                wallType = WT2
                                Exit For
                            End If
                        Next
                        ' When no valid type carries the requested name, the wall's current type
                        ' is renamed instead. Types are shared, so every wall of that type shows
                        ' the new name.
                        If wallType Is Nothing = False Then
                            currentWall.WallType = wallType
                        Else
                            'no valid type by that name; rename the current type
                            currentWall.WallType.Name = ParamValueToSet
                        End If
                    End If
                ElseIf ExistingFamilyString.ToLower = "floor" Then
                    ' Floors follow the same pattern as walls, through FloorType. A failed cast
                    ' leaves the floor untouched.
                    Dim currentfloor As Floor = TryCast(currentElement, Floor)
                    If currentfloor Is Nothing = False Then
                        Dim floorType As FloorType = Nothing

                        For Each wt As ElementId In ElTypeIDsList
                            Dim WT2 As FloorType = TryCast(MyDoc.GetElement(wt), FloorType)
                            If WT2 Is Nothing Then
                                Continue For
                            End If
                            If WT2.Name = ParamValueToSet Then
                                floorType = WT2
                                Exit For
                            End If
                        Next
                        If floorType Is Nothing = False Then
                            ' A floor type found by exact name is assigned. When none is found,
                            ' the floor's current type is renamed, which affects every floor
                            ' sharing it.
                            currentfloor.FloorType = floorType
                        Else
                            'no valid type by that name; rename the current type
                            currentfloor.FloorType.Name = ParamValueToSet
                        End If
                    End If
                Else
                    'This works for generic element families; walls and floors are handled above.
                    Dim ExistingElType As FamilySymbol = Nothing
                    ' Two holders are kept. ExistingElType takes a FamilySymbol match and
                    ' ExistingElTypeBase takes any other ElementType match, and the FamilySymbol
                    ' is preferred when the change is applied.
                    Dim ExistingElTypeBase As ElementType = Nothing
                    For Each wt As ElementId In ElTypeIDsList
                        ' A candidate is skipped only when its family string differs from the
                        ' element's own and is not "annotationsymboltype". So a candidate of the
                        ' same family, or any annotation symbol type, goes on to the name test.
                        Dim WT3 As String = GetFamilyStringFromElement(MyDoc.GetElement(wt), MyDoc)
                        If ExistingFamilyString <> WT3 And WT3.ToLower <> "annotationsymboltype" Then
                            Continue For
                        End If


                        ' The first remaining candidate whose Name equals the value exactly ends
                        ' the loop, whether or not it cast to either holder.
                        If MyDoc.GetElement(wt).Name = ParamValueToSet Then
                            Dim WTel As Element = MyDoc.GetElement(wt)
                            Dim WT2a As FamilySymbol = TryCast(WTel, FamilySymbol)
                            If WT2a Is Nothing = False Then
                                ExistingElType = WT2a
                            Else
                                Dim WT2 As ElementType = TryCast(WTel, ElementType)
                                If WT2 Is Nothing = False Then
                                    ExistingElTypeBase = WT2
                                End If
                            End If
                            Exit For
                        End If
                    Next

                    ' ChangeTypeId swaps the type of this instance only. The rename fallback
                    ' further down instead changes the current type for every element that uses
                    ' it.
                    If ExistingElType Is Nothing = False Then
                        currentElement.ChangeTypeId(ExistingElType.Id)
                    ElseIf ExistingElTypeBase Is Nothing = False Then
                        currentElement.ChangeTypeId(ExistingElTypeBase.Id)
                    Else
                        'no valid type by that name; rename the element's current type
                        MyDoc.GetElement(currentElement.GetTypeId()).Name = ParamValueToSet
                    End If

                End If

            Catch ex As Exception
                Dim gg As String = ""
            End Try

            resultEl = ""

        ElseIf ParamNameToSet.ToLower = "family" Or ParamNameToSet.ToLower = ParFamilyName.ToLower Then
            'if it is the element's family
            Dim checkFI As FamilyInstance = TryCast(currentElement, FamilyInstance)
            ' Renaming a family applies only to FamilyInstance elements, and a Nothing or empty
            ' value leaves the family as it is.
            If checkFI Is Nothing = False Then
                If ParamValueToSet Is Nothing = False Then
                    If ParamValueToSet <> "" Then
                        'rename family of currentElement to paramvalueToSet
                        Try
                            ' The new name goes on the Family object, so every instance of the
                            ' family shows it. A rename that Revit refuses, for example a
                            ' duplicate name, is caught and ignored without a message.
                            checkFI.Symbol.Family.Name = ParamValueToSet
                        Catch ex As Exception
                            Dim gg As String = ""
                        End Try
                    End If
                End If
            End If
            ' No change is made for these pseudo-names, and since ActionErrorString stays empty
            ' the call reports success.
            result = ""
            resultEl = ""
            resultType = ""

        ElseIf ParamNameToSet.ToLower = "family and type" Or ParamNameToSet.ToLower = ParFamTypeName.ToLower Then
            'do nothing;  family and type are not changed together

            result = ""
            resultEl = ""
            resultType = ""

        ElseIf ParamNameToSet.ToLower = "category" Or ParamNameToSet.ToLower = ParCategoryName.ToLower Then
            ' A category cannot be changed, so this branch sets nothing and returns the empty
            ' string at the end.
            resultEl = ""

        ElseIf ParamNameToSet.ToLower = "space.boundary" _
                Or ParamNameToSet.ToLower = "worksharing.createdby" Or ParamNameToSet.ToLower = "worksharing.currentowner" _
                Or ParamNameToSet.ToLower = "worksharing.lastupdateincentralby" Or ParamNameToSet.ToLower = "guid" _
                Or ParamNameToSet.ToLower.StartsWith("space: ") Or ParamNameToSet.ToLower.StartsWith("room: ") _
                Or ParamNameToSet.ToLower = "property.host" Then

            'read-only values; nothing to set

        ElseIf ParamNameToSet.ToLower = "property.text" Then
            ' Only TextNote elements take the text. Other elements matched by this name are left
            ' as they are and still return no error.
            Dim ExistingTextNote As TextNote = TryCast(currentElement, TextNote)
            If ExistingTextNote Is Nothing = False Then
                ExistingTextNote.Text = ParamValueToSet
            End If
        ElseIf ParamNameToSet.ToLower = "property.tagtext" Then
            'tag text is not set here

        ElseIf ParamNameToSet.ToLower = "location.endpointx" Then
            '10/19/2023 add new code for wall move where the other endpoint is anchored...
            If ParamValueToSet = "" Then Return ""
            ' A LocationCurve is needed to move an endpoint. Point-based elements return at once
            ' with an empty result.
            Dim lcurve As LocationCurve = TryCast(currentElement.Location, LocationCurve)
            If lcurve Is Nothing = True Then Return ""
            ' Curve end point 1 is copied here and is the end that moves, while end point 0 stays
            ' anchored when the curve is rebuilt below.
            Dim startPoint0 As XYZ = New XYZ(lcurve.Curve.GetEndPoint(1).X, lcurve.Curve.GetEndPoint(1).Y, lcurve.Curve.GetEndPoint(1).Z)

            ' The requested value is in project display units, and the conversion turns it into
            ' feet, Revit's internal length unit, before it is compared with curve coordinates.
            ParamValueToSet = ConvertProjectUnitsToFeet(ParamValueToSet, MyDoc)

            ' Both sides are rounded to nine decimals, so floating noise does not trigger a
            ' rebuild. For example, a current X of 10.0000000001 and a requested 10 both round to
            ' 10, and the curve is left as it is.
            If Math.Round(startPoint0.X, 9) <> Math.Round(CDbl(ParamValueToSet), 9) Then
                Dim endPoint0 As XYZ = New XYZ(ParamValueToSet, startPoint0.Y, startPoint0.Z)
                ' The replacement is always a straight Line from the anchored end 0 to the new
                ' end. A curved location would therefore become straight.
                Dim newWallCurve As Line = Line.CreateBound(lcurve.Curve.GetEndPoint(0), endPoint0)
                lcurve.Curve = newWallCurve
            End If
        ElseIf ParamNameToSet.ToLower = "location.endpointy" Then
            '10/19/2023 add new code for wall move where the other endpoint is anchored...
            If ParamValueToSet = "" Then Return ""
            ' The Y endpoint branch works like the X one. It keeps end 0 fixed and rebuilds the
            ' line to a new end 1 whose Y alone changes.
            Dim lcurve As LocationCurve = TryCast(currentElement.Location, LocationCurve)
            If lcurve Is Nothing = True Then Return ""
            Dim startPoint0 As XYZ = New XYZ(lcurve.Curve.GetEndPoint(1).X, lcurve.Curve.GetEndPoint(1).Y, lcurve.Curve.GetEndPoint(1).Z)

            ParamValueToSet = ConvertProjectUnitsToFeet(ParamValueToSet, MyDoc)

            ' Only the Y coordinate of end 1 is compared and replaced, and X and Z are carried
            ' over from the existing end point.
            If Math.Round(startPoint0.Y, 9) <> Math.Round(CDbl(ParamValueToSet), 9) Then
                Dim endPoint0 As XYZ = New XYZ(startPoint0.X, ParamValueToSet, startPoint0.Z)
                Dim newWallCurve As Line = Line.CreateBound(lcurve.Curve.GetEndPoint(0), endPoint0)
                lcurve.Curve = newWallCurve
            End If
        ElseIf ParamNameToSet.ToLower = "location.endpointz" Then
            '10/19/2023 add new code for wall move where the other endpoint is anchored...
            If ParamValueToSet = "" Then Return ""
            ' The Z endpoint branch follows the same steps, which allows the far end of a
            ' line-based element to be raised or lowered while end 0 stays put.
            Dim lcurve As LocationCurve = TryCast(currentElement.Location, LocationCurve)
            If lcurve Is Nothing = True Then Return ""
            Dim startPoint0 As XYZ = New XYZ(lcurve.Curve.GetEndPoint(1).X, lcurve.Curve.GetEndPoint(1).Y, lcurve.Curve.GetEndPoint(1).Z)

            ParamValueToSet = ConvertProjectUnitsToFeet(ParamValueToSet, MyDoc)

            If Math.Round(startPoint0.Z, 9) <> Math.Round(CDbl(ParamValueToSet), 9) Then
                Dim endPoint0 As XYZ = New XYZ(startPoint0.X, startPoint0.Y, ParamValueToSet)
                Dim newWallCurve As Line = Line.CreateBound(lcurve.Curve.GetEndPoint(0), endPoint0)
                lcurve.Curve = newWallCurve
            End If
        ElseIf ParamNameToSet.ToLower = "wall.width" Then
            'wall width is not set here

        ElseIf ParamNameToSet.ToLower = "element.pinned" Then
            Try
                ' The text is converted implicitly to Boolean, so "True" and "False" work. Text
                ' that cannot convert, or a pin change that Revit refuses, is caught and ignored.
                currentElement.Pinned = ParamValueToSet
            Catch ex As Exception

            End Try
        ElseIf ParamNameToSet.ToLower = "location.x" Or ParamNameToSet.ToLower = "location.x_vp" _
                Or ParamNameToSet.ToLower = "sharedcoordinates.x" Then

            ' An empty value means there is nothing to move. The call returns before any location
            ' lookup is made.
            If ParamValueToSet = "" Then
                Return ""
            End If
            ' GetLocationInfoFromElement supplies the reference point that the move is measured
            ' from. The AlignmentSelection argument is passed in so the same corner or anchor is
            ' used consistently.
            Dim originXYZ As LocationInformation = GetLocationInfoFromElement(MyDoc, currentElement, currentElement.Document, Nothing, AlignmentSelection)
            Dim StartPoint As XYZ = originXYZ.StartPoint
            Dim SharedCoordPoint As New XYZ()

            ' Elements without a usable start point cannot be moved, so the call ends quietly with
            ' no error.
            If StartPoint Is Nothing Then
                Return ""
            End If

            'calculate the point in project shared coordinates from model coordinates
            If ParamNameToSet.ToLower.Contains("sharedcoordinates") Then
                ' The inverse of the project location's total transform turns the model point into
                ' shared coordinates. That way the unchanged Y and Z can be kept in shared terms
                ' when only X is replaced.
                Dim projLoc As ProjectLocation = MyDoc.ActiveProjectLocation  'assume again...
                Dim prjTransform As Transform = projLoc.GetTotalTransform().Inverse
                SharedCoordPoint = prjTransform.OfPoint(StartPoint)
            End If

            '6/17/2023 added viewport option for 'location.x_vp' below.  vp uses the box
            '    outline.min for the origin (bottom left of view at sheet coordinates) instead of the
            '    view position on the sheet from its crop

            'test if element is a viewport...
            Dim vp As Viewport = TryCast(currentElement, Viewport)
            ' Viewports are handled apart from other elements because their position is on the
            ' sheet rather than in the model. A viewport that is not on a sheet keeps the start
            ' point found above.
            If vp Is Nothing Then
            Else
                'if it is a viewport, first find the sheet and then find the location of the view on the viewport
                Dim vpSheet As ViewSheet = GetViewSheetFromViewport(vp, MyDoc)
                If vpSheet Is Nothing Then
                    'not on a sheet
                Else
                    'get the actual point origin within the current sheet
                    If ParamNameToSet.ToLower = "location.x_vp" Then
                        ' For the _vp names, the corner of the viewport's box outline with the
                        ' smallest coordinates is used as the origin, that is, the bottom-left of
                        ' the viewport in sheet coordinates.
                        StartPoint = vp.GetBoxOutline.MinimumPoint
                    Else
                        ' For plain location.x on a viewport, the helper works out the view's
                        ' position on the sheet from its crop, using the same AlignmentSelection.
                        StartPoint = GetViewPositionOnSheetFromCrop(vp.Document.GetElement(vp.ViewId), vp, vpSheet,
                                                AlignmentSelection, True, MyDoc)
                    End If

                End If
            End If

            ' The value becomes feet here, after the start point has been settled, so both are in
            ' internal units when the intended point is built.
            ParamValueToSet = ConvertProjectUnitsToFeet(ParamValueToSet, MyDoc)

            ' Only X takes the requested value, and Y and Z are copied from the start point, so
            ' the move is purely along X.
            Dim IntendedXYZPoint As New XYZ(ParamValueToSet, StartPoint.Y, StartPoint.Z)

            If ParamNameToSet.ToLower.Contains("sharedcoordinates") Then
                'create a transform for a project to model coordinate matrix
                'the result is a new XYZ for the point in model coordinates that correspond with project shared coordinates
                Dim projLoc As ProjectLocation = MyDoc.ActiveProjectLocation  'assume again...
                ' The forward total transform turns a shared-coordinate point back into model
                ' coordinates. For example, with a pure shift of (5,0,0), a model X of 20 reads as
                ' shared X 15 above, and a requested shared X of 30 maps back to model X 35.
                Dim prjTransform As Transform = projLoc.GetTotalTransform()
                Dim prjPoint As XYZ = New XYZ(ParamValueToSet, SharedCoordPoint.Y, SharedCoordPoint.Z)
                IntendedXYZPoint = prjTransform.OfPoint(prjPoint)
            End If

            '10/19/2023 add new code for wall move where the other endpoint is anchored...
            Dim bIsLocationLine As Boolean = False   'this should work for mirrored walls too!

            ' Only elements whose location is a straight Line are treated as line-based here. Arcs
            ' and point-based elements take the move path further down.
            Dim lcurve As LocationCurve = TryCast(currentElement.Location, LocationCurve)
            If lcurve Is Nothing = False Then
                If TypeOf lcurve.Curve Is Line Then
                    bIsLocationLine = True
                End If
            End If

            ' For line-based elements, end 0 is moved to the intended point and end 1 stays
            ' anchored, so the element is stretched or turned about its far end instead of being
            ' translated whole.
            If bIsLocationLine Then
                ' The rebuild is skipped when the rounded X of the start point already equals the
                ' requested value, which avoids a needless geometry change.
                If Math.Round(StartPoint.X, 9) <> Math.Round(CDbl(ParamValueToSet), 9) Then
                    Dim newWallCurve As Line = Line.CreateBound(IntendedXYZPoint, lcurve.Curve.GetEndPoint(1))
                    lcurve.Curve = newWallCurve
                End If
            Else  'anything else, not a wall
                '7/16/2023 tags move their tag head position instead of being moved from A to B

                Dim checkTag As Autodesk.Revit.DB.IndependentTag = TryCast(currentElement, Autodesk.Revit.DB.IndependentTag)
                ' Tags are repositioned by setting TagHeadPosition directly. Every other element
                ' is handed to MoveAtoB with the start point and the intended point.
                If checkTag Is Nothing Then
                    MoveAtoB(MyDoc, currentElement, StartPoint, IntendedXYZPoint)
                Else
                    checkTag.TagHeadPosition = IntendedXYZPoint
                End If

            End If
            resultEl = ""
        ElseIf ParamNameToSet.ToLower = "location.y" Or ParamNameToSet.ToLower = "location.y_vp" _
                Or ParamNameToSet.ToLower = "sharedcoordinates.y" Then

            If ParamValueToSet = "" Then
                Return ""
            End If

            ' The Y branch repeats the X logic. It finds the reference point, converts shared
            ' coordinates where asked, settles viewport origins, and then stretches line-based
            ' elements or moves the others.
            Dim originXYZ As LocationInformation = GetLocationInfoFromElement(MyDoc, currentElement, currentElement.Document, Nothing, AlignmentSelection)
            Dim StartPoint As XYZ = originXYZ.StartPoint
            Dim SharedCoordPoint As New XYZ()

            If StartPoint Is Nothing Then
                Return ""
            End If

            ' The shared-coordinate conversion keeps the element's current X and Z in shared
            ' terms, so that only Y is replaced before the point is turned back into model
            ' coordinates.
            If ParamNameToSet.ToLower.Contains("sharedcoordinates") Then
                Dim projLoc As ProjectLocation = MyDoc.ActiveProjectLocation  'assume again...
                Dim prjTransform As Transform = projLoc.GetTotalTransform().Inverse
                SharedCoordPoint = prjTransform.OfPoint(StartPoint)
            End If

            'test if element is a viewport...
            Dim vp As Viewport = TryCast(currentElement, Viewport)
            If vp Is Nothing Then
            Else
                'if it is a viewport, first find the sheet and then find the location of the view on the viewport
                Dim vpSheet As ViewSheet = GetViewSheetFromViewport(vp, MyDoc)
                If vpSheet Is Nothing Then
                    'not on a sheet
                Else
                    'get the actual point origin within the current sheet
                    If ParamNameToSet.ToLower = "location.y_vp" Then
                        StartPoint = vp.GetBoxOutline.MinimumPoint
                    Else
                        StartPoint = GetViewPositionOnSheetFromCrop(vp.Document.GetElement(vp.ViewId), vp, vpSheet,
                                                AlignmentSelection, True, MyDoc)
                    End If

                End If
            End If

            ParamValueToSet = ConvertProjectUnitsToFeet(ParamValueToSet, MyDoc)

            ' Only Y takes the requested value here, and X and Z come from the start point.
            Dim IntendedXYZPoint As New XYZ(StartPoint.X, ParamValueToSet, StartPoint.Z)

            If ParamNameToSet.ToLower.Contains("sharedcoordinates") Then

                'create a transform for a project to model coordinate matrix
                'the result is a new XYZ for the point in model coordinates that correspond with project shared coordinates
                Dim projLoc As ProjectLocation = MyDoc.ActiveProjectLocation  'assume again...
                Dim prjTransform As Transform = projLoc.GetTotalTransform()
                ' The shared-coordinate point combines the shared X and Z from above with the
                ' requested Y, and then the forward transform returns it to model space.
                Dim prjPoint As XYZ = New XYZ(SharedCoordPoint.X, ParamValueToSet, SharedCoordPoint.Z)
                IntendedXYZPoint = prjTransform.OfPoint(prjPoint)

            End If

            '10/19/2023 add new code for wall move where the other endpoint is anchored...
            Dim bIsLocationLine As Boolean = False   'this should work for mirrored walls too!

            Dim lcurve As LocationCurve = TryCast(currentElement.Location, LocationCurve)
            If lcurve Is Nothing = False Then
                If TypeOf lcurve.Curve Is Line Then
                    bIsLocationLine = True
                End If
            End If

            ' As with X, a straight location line has end 0 moved to the intended point while end
            ' 1 stays fixed.
            If bIsLocationLine Then
                If Math.Round(StartPoint.Y, 9) <> Math.Round(CDbl(ParamValueToSet), 9) Then
                    Dim newWallCurve As Line = Line.CreateBound(IntendedXYZPoint, lcurve.Curve.GetEndPoint(1))
                    lcurve.Curve = newWallCurve
                End If
            Else  'anything else, not a wall
                '7/16/2023 tags move their tag head position instead of being moved from A to B

                Dim checkTag As Autodesk.Revit.DB.IndependentTag = TryCast(currentElement, Autodesk.Revit.DB.IndependentTag)
                ' Tags again move only their head. Any other element is translated by MoveAtoB.
                If checkTag Is Nothing Then
                    MoveAtoB(MyDoc, currentElement, StartPoint, IntendedXYZPoint)
                Else
                    checkTag.TagHeadPosition = IntendedXYZPoint
                End If

            End If

            resultEl = ""
        ElseIf ParamNameToSet.ToLower = "location.z" Or ParamNameToSet.ToLower = "location.z_vp" Or ParamNameToSet.ToLower = "sharedcoordinates.z" Then
            If ParamValueToSet = "" Then
                Return ""
            End If

            ' The Z branch follows the same sequence as X and Y, but it replaces the elevation.
            Dim originXYZ As LocationInformation = GetLocationInfoFromElement(MyDoc, currentElement, currentElement.Document, Nothing, AlignmentSelection)
            Dim StartPoint As XYZ = originXYZ.StartPoint
            Dim SharedCoordPoint As New XYZ()

            If StartPoint Is Nothing Then
                Return ""
            End If

            If ParamNameToSet.ToLower.Contains("sharedcoordinates") Then
                Dim projLoc As ProjectLocation = MyDoc.ActiveProjectLocation  'assume again...
                Dim prjTransform As Transform = projLoc.GetTotalTransform().Inverse
                SharedCoordPoint = prjTransform.OfPoint(StartPoint)
            End If

            Dim checkTag As Autodesk.Revit.DB.IndependentTag = TryCast(currentElement, Autodesk.Revit.DB.IndependentTag)

            'test if element is a viewport...
            Dim vp As Viewport = TryCast(currentElement, Viewport)
            If vp Is Nothing Then
            Else
                'if it is a viewport, first find the sheet and then find the location of the view on the viewport
                Dim vpSheet As ViewSheet = GetViewSheetFromViewport(vp, MyDoc)
                If vpSheet Is Nothing Then
                    'not on a sheet
                Else
                    'get the actual point origin within the current sheet
                    If ParamNameToSet.ToLower = "location.z_vp" Then
                        StartPoint = vp.GetBoxOutline.MinimumPoint
                    Else
                        StartPoint = GetViewPositionOnSheetFromCrop(vp.Document.GetElement(vp.ViewId), vp, vpSheet,
                                                AlignmentSelection, True, MyDoc)
                    End If

                End If
            End If

            ParamValueToSet = ConvertProjectUnitsToFeet(ParamValueToSet, MyDoc)

            ' Only Z takes the requested value, so the element keeps its plan position.
            Dim IntendedXYZPoint As New XYZ(StartPoint.X, StartPoint.Y, ParamValueToSet)

            If ParamNameToSet.ToLower.Contains("sharedcoordinates") Then

                'create a transform for a project to model coordinate matrix
                'the result is a new XYZ for the point in model coordinates that correspond with project shared coordinates
                Dim projLoc As ProjectLocation = MyDoc.ActiveProjectLocation  'assume again...
                Dim prjTransform As Transform = projLoc.GetTotalTransform()
                ' The requested elevation is combined with the shared X and Y and then brought
                ' back to model coordinates through the total transform.
                Dim prjPoint As XYZ = New XYZ(SharedCoordPoint.X, SharedCoordPoint.Y, ParamValueToSet)
                IntendedXYZPoint = prjTransform.OfPoint(prjPoint)

            End If

            '10/19/2023 add new code for wall move where the other endpoint is anchored...
            Dim bIsLocationLine As Boolean = False   'this should work for mirrored walls too!

            Dim lcurve As LocationCurve = TryCast(currentElement.Location, LocationCurve)
            If lcurve Is Nothing = False Then
                If TypeOf lcurve.Curve Is Line Then
                    bIsLocationLine = True
                End If
            End If

            ' A straight location line has end 0 raised or lowered to the intended point while end
            ' 1 stays anchored.
            If bIsLocationLine Then
                If Math.Round(StartPoint.Z, 9) <> Math.Round(CDbl(ParamValueToSet), 9) Then
                    Dim newWallCurve As Line = Line.CreateBound(IntendedXYZPoint, lcurve.Curve.GetEndPoint(1))
                    lcurve.Curve = newWallCurve
                End If
            Else  'anything else, not a wall
                ' Unlike the X and Y branches, this path has no tag case. Every element that is
                ' not line-based is moved with MoveAtoB.
                MoveAtoB(MyDoc, currentElement, StartPoint, IntendedXYZPoint)
            End If

            resultEl = ""
        ElseIf ParamNameToSet.ToLower = "geometry.edges" _
                Or ParamNameToSet.ToLower = "geometry.center.x" Or ParamNameToSet.ToLower = "geometry.center.y" _
                Or ParamNameToSet.ToLower = "geometry.center.z" _
                Or ParamNameToSet.ToLower = "project.filepath" Then
            'geometry and project path values are read only; nothing to set

        ElseIf ParamNameToSet.ToLower = "property.isworkplaneflipped" Then
            ' Only family instances take a work-plane flip. The text is converted implicitly to
            ' Boolean, and refusals from Revit are caught without a message.
            Dim FamInstanceToSet As FamilyInstance = TryCast(currentElement, FamilyInstance)
            Try
                If FamInstanceToSet Is Nothing = False Then
                    FamInstanceToSet.IsWorkPlaneFlipped = ParamValueToSet
                End If
            Catch ex As Exception
            End Try

        ElseIf ParamNameToSet.ToLower = "view.visualstyle" Then
            'VIEW as current element, modify display style
            Try
                ' Hidden line is the starting value, so text that matches none of the five names
                ' below is applied as hidden line instead of being rejected.
                Dim DispStyle As DisplayStyle = DisplayStyle.HLR
                If ParamValueToSet.ToLower = "hidden line" Then
                    DispStyle = DisplayStyle.HLR
                ElseIf ParamValueToSet.ToLower = "wireframe" Then
                    DispStyle = DisplayStyle.Wireframe
                ElseIf ParamValueToSet.ToLower = "shaded" Then
                    ' "shaded" maps to shading with edges, and "realistic" maps to the realistic
                    ' style with edges. The comparison is done in lower case, so "Shaded" also
                    ' works.
                    DispStyle = DisplayStyle.ShadingWithEdges
                ElseIf ParamValueToSet.ToLower = "consistent colors" Then
                    DispStyle = DisplayStyle.FlatColors
                ElseIf ParamValueToSet.ToLower = "realistic" Then
                    DispStyle = DisplayStyle.RealisticWithEdges
                End If

                ' Plan, 3D and section views are tried in turn, and the last test uses the base
                ' View class, which covers any view. Non-view elements are left alone, and styles
                ' a view does not allow are caught and ignored.
                Dim PlanView As ViewPlan = TryCast(currentElement, ViewPlan)
                If PlanView Is Nothing = False Then
                    PlanView.DisplayStyle = DispStyle
                Else
                    Dim ThreeDView As View3D = TryCast(currentElement, View3D)
                    If ThreeDView Is Nothing = False Then
                        ThreeDView.DisplayStyle = DispStyle
                    Else
                        Dim SectionView As ViewSection = TryCast(currentElement, ViewSection)
                        If SectionView Is Nothing = False Then
                            SectionView.DisplayStyle = DispStyle
                        Else
                            Dim View4 As View = TryCast(currentElement, View)
                            If View4 Is Nothing = False Then
                                View4.DisplayStyle = DispStyle
                            Else
                                'some other view-class element
                            End If
                        End If

                    End If
                End If

            Catch ex As Exception

            End Try

        ElseIf ParamNameToSet.ToLower = "elementid" Then
            'do nothing; cant change element ID

        ElseIf ParamNameToSet.ToLower = "rotation.degrees" Then
            ' An empty value means no rotation, and the call returns before any geometry is read.
            If ParamValueToSet = "" Then
                Return ""
            End If

            Dim currentInstance As FamilyInstance = TryCast(currentElement, FamilyInstance)
            If currentInstance Is Nothing = False Then
                'first, see if facing and handed vectors are not zero values...then they can be undone
                Dim Facing As New XYZ()
                ' For a family instance, the current angle comes from its hand orientation, with
                ' the facing orientation used to spot an instance standing on a vertical plane.
                Facing = currentInstance.FacingOrientation
                Dim Handed As New XYZ()
                Handed = currentInstance.HandOrientation


                'this may also nix any handed or workplane flips as necessary
                If Math.Abs(Facing.X) < 0.0001 And Math.Abs(Facing.Y) < 0.0001 Then
                    'it has probably been rotated to a vertical zero-angle plane, so rotate it flat again
                    Handed = New XYZ(Handed.Y, -Handed.X, Handed.Z)
                    ' When Facing has no horizontal part, Handed is turned a quarter turn in plan:
                    ' (x, y, z) becomes (y, -x, z), so (1,0,0) becomes (0,-1,0). Facing is then
                    ' built from the already turned Handed.
                    Facing = New XYZ(Handed.Y, -Handed.X, Handed.Z)

                    ' A flipped work plane, and below a flipped facing, each negate the plan
                    ' components of Handed. The angle read afterwards then describes the instance
                    ' as if it were unflipped.
                    If currentInstance.CanFlipWorkPlane = True Then
                        If currentInstance.IsWorkPlaneFlipped = True Then
                            Handed = New XYZ(-Handed.X, -Handed.Y, Handed.Z)
                            Facing = New XYZ(-Handed.X, -Handed.Y, Handed.Z)
                        End If
                    End If
                    If currentInstance.CanFlipFacing = True Then
                        If currentInstance.FacingFlipped = True Then
                            Handed = New XYZ(-Handed.X, -Handed.Y, Handed.Z)
                            Facing = New XYZ(-Handed.X, -Handed.Y, Handed.Z)
                        End If
                    End If
                End If

                'angle of the handed vector from the x axis
                Dim CurrentAngle As Double = System.Math.Atan2(Handed.Y, Handed.X)
                ' The needed turn is the requested angle in radians minus the current one. For
                ' example, with Handed (1,0,0) the current angle is 0, so a request of 90 gives a
                ' turn of π/2.
                Dim NewAngle As Double = ParamValueToSet * Math.PI / 180 - CurrentAngle
                ' Turns smaller than 0.0001 radian in either direction are skipped, so a request
                ' that matches the current angle makes no change.
                If NewAngle < 0.0001 And NewAngle > -0.0001 Then
                Else

                    Dim IntendedLine As Line
                    Dim LocationPt As XYZ
                    ' The pivot is the instance's location point, or the model origin when the
                    ' element has no LocationPoint.
                    Dim LocPoint As LocationPoint = TryCast(currentElement.Location, LocationPoint)
                    If LocPoint Is Nothing Then
                        LocationPt = New XYZ(0.0, 0.0, 0.0)
                    Else
                        LocationPt = New XYZ(LocPoint.Point.X, LocPoint.Point.Y, LocPoint.Point.Z)
                    End If
                    ' The rotation axis is a vertical unit line through the pivot's plan position.
                    ' The rotation therefore always turns about Z, whatever the element's
                    ' elevation.
                    IntendedLine = Line.CreateBound(New XYZ(LocationPt.X, LocationPt.Y, 0), New XYZ(LocationPt.X, LocationPt.Y, 1))
                    ' The whole element is rotated by the difference angle, so hosted and
                    ' dependent behaviour follows Revit's normal rotate rules.
                    ElementTransformUtils.RotateElement(MyDoc, currentElement.Id, IntendedLine, NewAngle)

                End If

            Else
                ' Elements that are not family instances are rotated only when they have a
                ' LocationCurve. Other elements are left unchanged with no error.
                Dim LCurve As LocationCurve = TryCast(currentElement.Location, LocationCurve)
                If LCurve Is Nothing = False Then

                    'must be bound (can be unbound with infinite length)
                    Dim CurveX As Curve = LCurve.Curve
                    ' Only bound curves have end points, so unbound curves are skipped before
                    ' GetEndPoint is called.
                    If CurveX.IsBound = True Then
                        If LCurve.Curve.GetEndPoint(1) Is Nothing = False Then
                            'angle between the end points of the curve
                            Dim CurrentAngle As Double = System.Math.Atan2(LCurve.Curve.GetEndPoint(1).Y - LCurve.Curve.GetEndPoint(0).Y,
                                                            LCurve.Curve.GetEndPoint(1).X - LCurve.Curve.GetEndPoint(0).X)
                            ' The current angle runs from end 0 to end 1. For example, a wall from
                            ' (0,0) to (0,10) sits at π/2, so a request of 0 gives a turn of -π/2.
                            Dim NewAngle As Double = ParamValueToSet * Math.PI / 180 - CurrentAngle
                            If NewAngle < 0.0001 And NewAngle > -0.0001 Then
                            Else
                                Dim IntendedLine As Line
                                Dim LocationPt As XYZ
                                If LCurve Is Nothing Then
                                    LocationPt = New XYZ(0.0, 0.0, 0.0)
                                Else
                                    ' The pivot is end 0 of the curve, so the element swings about
                                    ' its start point.
                                    LocationPt = New XYZ(LCurve.Curve.GetEndPoint(0).X, LCurve.Curve.GetEndPoint(0).Y, LCurve.Curve.GetEndPoint(0).Z)
                                End If
                                IntendedLine = Line.CreateBound(New XYZ(LocationPt.X, LocationPt.Y, 0), New XYZ(LocationPt.X, LocationPt.Y, 1))
                                ' The element is rotated about a vertical axis through end 0 by
                                ' the computed difference.
                                ElementTransformUtils.RotateElement(MyDoc, currentElement.Id, IntendedLine, NewAngle)

                            End If
                        Else
                            'curve has no end point

                        End If

                    Else
                        'curve not bound by length

                    End If

                End If

            End If

            resultEl = ""
        Else

            ' FamilyTypeSet records whether any parameter or circuit property matched the name.
            ' When it stays False to the end, the not-found message is returned.
            Dim FamilyTypeSet As Boolean = False

                If TypeInstanceOrBoth = "Type" Or TypeInstanceOrBoth = "Both" Then

                    ' The type parameters come from a helper. When it gives Nothing, for example
                    ' for an element without a type, the type search is skipped.
                    Dim CurrentEltype As ParameterSetIterator = GetTypeParameterSetIterator(currentElement, MyDoc)

                    If CurrentEltype Is Nothing = False Then
                    While CurrentEltype.MoveNext

                        Dim typeParam As Parameter = CurrentEltype.Current

                        ' And binds tighter than Or, so a name matches either exactly, ignoring
                        ' case, when ExactNameMatch is set, or as a substring otherwise. For
                        ' example, a non-exact "mark" matches both "Mark" and "Type Mark", and
                        ' each matching parameter is written.
                        If ExactNameMatch And UCase(typeParam.Definition.Name) = UCase(ParamNameToSet) _
                                Or Not ExactNameMatch And InStr(UCase(typeParam.Definition.Name), UCase(ParamNameToSet)) Then

                            ' The flag is set before the workset test and before any write, so a
                            ' match counts as found even when the write then fails.
                            FamilyTypeSet = True

                            'the workset is not a type parameter to set

                            If typeParam.Definition.Name.ToLower <> "workset" Then

                                ' The storage type decides how the text is converted. Each case
                                ' writes only when the new value differs from the stored one.
                                Select Case typeParam.StorageType
                                    Case StorageType.Double
                                        Try
                                            ' An empty value for a parameter that has never held a
                                            ' value is left alone rather than written as zero.
                                            If ParamValueToSet = "" And typeParam.HasValue = False Then
                                            Else
                                                ' The text is parsed as a number using regional
                                                ' settings and then converted from the parameter's
                                                ' unit into internal units. For example, "300" for a
                                                ' millimetre length becomes 300/304.8 ≈ 0.984 feet.
                                                Dim ValDbl As Double = RegionalConvertToDBLFromText(ParamValueToSet)
                                                Dim vi2 As Double = UnitUtils.ConvertToInternalUnits(ValDbl, typeParam.GetUnitTypeId())
                                                If typeParam.AsDouble <> vi2 Then
                                                    typeParam.Set(vi2)
                                                End If

                                            End If
                                        Catch ex As Exception
                                            ' A failed type parameter replaces ActionErrorString
                                            ' with its own message, and Exit Select then moves on
                                            ' to the next matching parameter.
                                            ActionErrorString = "Type parameter '" & typeParam.Definition.Name _
                                                        & "' could not be modified for one or more elements.  It may be protected (grayed out) or of a different input type." _
                                                        & vbNewLine & "    Expected input type is Double."
                                            Exit Select
                                        End Try


                                    Case StorageType.ElementId
                                        'Labels of built-in parameters whose values are set by the name of a
                                        'level, phase, scope box, view, material, load classification or distribution system
                                        Try
                                            ' These labels are fetched in the session's language,
                                            ' so the name tests below also recognise localized
                                            ' names of level, phase, scope box, view, material,
                                            ' load-classification and distribution-system
                                            ' parameters.
                                            Dim ParLevelTypeName1 As String = LabelUtils.GetLabelFor(CType(-1001952, BuiltInParameter))
                                            Dim ParLevelTypeName2 As String = LabelUtils.GetLabelFor(CType(-1001383, BuiltInParameter))
                                            Dim ParLevelTypeName3 As String = LabelUtils.GetLabelFor(CType(-1006922, BuiltInParameter))
                                            Dim ParLevelTypeName4 As String = LabelUtils.GetLabelFor(CType(-1001350, BuiltInParameter))
                                            Dim ParLevelTypeName5 As String = LabelUtils.GetLabelFor(CType(-1001107, BuiltInParameter))
                                            Dim ParLevelTypeName6 As String = LabelUtils.GetLabelFor(CType(-1001103, BuiltInParameter))
                                            Dim ParLevelTypeName7 As String = LabelUtils.GetLabelFor(CType(-1001365, BuiltInParameter))
                                            Dim ParPhaseName As String = LabelUtils.GetLabelFor(CType(-1012101, BuiltInParameter))
                                            Dim ParScopeBoxTypeName As String = LabelUtils.GetLabelFor(CType(-1012202, BuiltInParameter))
                                            Dim ParViewTemplTypeName As String = LabelUtils.GetLabelFor(CType(-1140755, BuiltInParameter))
                                            Dim ParTargetViewTypeName As String = LabelUtils.GetLabelFor(CType(-1005176, BuiltInParameter))
                                            Dim ParUnderlayTypeName As String = "Underlay"
                                            Try
                                                ' The underlay label is looked up inside its own
                                                ' Try. If the lookup throws, the English literal
                                                ' "Underlay" is kept.
                                                ParUnderlayTypeName = LabelUtils.GetLabelFor(CType(-1005153, BuiltInParameter))
                                            Catch ex As Exception

                                            End Try
                                            Dim ParDistSystemTypeName As String = LabelUtils.GetLabelFor(CType(-1140064, BuiltInParameter))
                                            Dim ParDistSystemSecName As String = LabelUtils.GetLabelFor(CType(-1140088, BuiltInParameter))
                                            Dim ParLoadClassTypeName As String = LabelUtils.GetLabelFor(CType(-1140120, BuiltInParameter))
                                            Dim ParPhaseDemTypeName As String = LabelUtils.GetLabelFor(CType(-1012113, BuiltInParameter))
                                            Dim ParMaterialTypeName As String = LabelUtils.GetLabelFor(CType(-1002107, BuiltInParameter))

                                            ' "none", in any case, is turned into "-1", which
                                            ' builds the invalid element id and clears the
                                            ' reference.
                                            If ParamValueToSet.ToLower = "none" Then
                                                ParamValueToSet = "-1"
                                            End If

                                            Dim PropValueID As ElementId
                                            ' Parameters named in this list take an element name,
                                            ' which is looked up by category. Any other ElementId
                                            ' parameter expects a numeric id.
                                            If ParamValueToSet = "-1" Then
                                                'reset value to -1 if None is selected
                                                PropValueID = New ElementId(CInt(ParamValueToSet))
                                            ElseIf typeParam.Definition.Name.ToLower = "distribution system" Or typeParam.Definition.Name.ToLower = "secondary distribution system" _
                                                Or typeParam.Definition.Name.ToLower = ParDistSystemTypeName.ToLower Or typeParam.Definition.Name.ToLower = ParDistSystemSecName.ToLower _
                                                Or typeParam.Definition.Name.ToLower = "level" _
                                                Or typeParam.Definition.Name.ToLower = "reference level" Or typeParam.Definition.Name.ToLower = "upper limit" _
                                                Or typeParam.Definition.Name.ToLower = "base level" Or typeParam.Definition.Name.ToLower = "base constraint" Or typeParam.Definition.Name.ToLower = "top constraint" _
                                                Or typeParam.Definition.Name.ToLower = "schedule level" _
                                                Or typeParam.Definition.Name.ToLower.Contains("load classification") _
                                                Or typeParam.Definition.Name.ToLower.Contains("phase") Or typeParam.Definition.Name.ToLower = "phase demolished" _
                                                Or typeParam.Definition.Name.ToLower = "scope box" Or typeParam.Definition.Name.ToLower = "target view" _
                                                Or typeParam.Definition.Name.ToLower = "view template" Or typeParam.Definition.Name.ToLower = "underlay" _
                                                Or typeParam.Definition.Name.ToLower.Contains("material") _
                                                Or typeParam.Definition.Name.ToLower = ParDistSystemTypeName.ToLower Or typeParam.Definition.Name.ToLower = ParDistSystemSecName.ToLower _
                                                Or typeParam.Definition.Name.ToLower = ParLevelTypeName1.ToLower Or typeParam.Definition.Name.ToLower = ParLevelTypeName2.ToLower _
                                                Or typeParam.Definition.Name.ToLower = ParLevelTypeName3.ToLower Or typeParam.Definition.Name.ToLower = ParLevelTypeName4.ToLower _
                                                Or typeParam.Definition.Name.ToLower = ParLevelTypeName5.ToLower Or typeParam.Definition.Name.ToLower = ParLevelTypeName6.ToLower _
                                                Or typeParam.Definition.Name.ToLower = ParLevelTypeName7.ToLower _
                                                Or typeParam.Definition.Name.ToLower.Contains(ParLoadClassTypeName.ToLower) _
                                                Or typeParam.Definition.Name.ToLower.Contains(ParPhaseDemTypeName.ToLower) _
                                                Or typeParam.Definition.Name.ToLower = ParPhaseName.ToLower Or typeParam.Definition.Name.ToLower = ParScopeBoxTypeName.ToLower _
                                                Or typeParam.Definition.Name.ToLower = ParViewTemplTypeName.ToLower Or typeParam.Definition.Name.ToLower = ParTargetViewTypeName.ToLower _
                                                Or typeParam.Definition.Name.ToLower = ParUnderlayTypeName.ToLower _
                                                Or typeParam.Definition.Name.ToLower.Contains(ParMaterialTypeName.ToLower) Then

                                                'find the element by name in the matching category
                                                Dim collector As New FilteredElementCollector(MyDoc)
                                                Dim collection As ICollection(Of Element)

                                                Dim ColFilter As ElementCategoryFilter
                                                ' The first matching test picks the category, so the
                                                ' order matters. Level-type names come first, then
                                                ' material, load classification, phase, scope box,
                                                ' views and distribution systems. Any other name
                                                ' falls back to levels.
                                                If typeParam.Definition.Name.ToLower = "level" Or typeParam.Definition.Name.ToLower = "reference level" _
                                                        Or typeParam.Definition.Name.ToLower = "upper limit" Or typeParam.Definition.Name.ToLower = "base level" _
                                                        Or typeParam.Definition.Name.ToLower = "base constraint" Or typeParam.Definition.Name.ToLower = "top constraint" _
                                                        Or typeParam.Definition.Name.ToLower = "schedule level" Or typeParam.Definition.Name.ToLower = "underlay" _
                                                        Or typeParam.Definition.Name.ToLower = ParLevelTypeName1.ToLower Or typeParam.Definition.Name.ToLower = ParLevelTypeName2.ToLower _
                                                        Or typeParam.Definition.Name.ToLower = ParLevelTypeName3.ToLower Or typeParam.Definition.Name.ToLower = ParLevelTypeName4.ToLower _
                                                        Or typeParam.Definition.Name.ToLower = ParLevelTypeName5.ToLower Or typeParam.Definition.Name.ToLower = ParLevelTypeName6.ToLower _
                                                        Or typeParam.Definition.Name.ToLower = ParLevelTypeName7.ToLower _
                                                        Or typeParam.Definition.Name.ToLower = ParUnderlayTypeName.ToLower Then
                                                    'these are all levels
                                                    ColFilter = New ElementCategoryFilter(BuiltInCategory.OST_Levels)
                                                ElseIf typeParam.Definition.Name.ToLower.Contains("material") Or typeParam.Definition.Name.ToLower.Contains(ParMaterialTypeName.ToLower) Then
                                                    ColFilter = New ElementCategoryFilter(BuiltInCategory.OST_Materials)
                                                ElseIf typeParam.Definition.Name.ToLower.Contains("load classification") Or typeParam.Definition.Name.ToLower.Contains(ParLoadClassTypeName.ToLower) Then
                                                    ' Load-classification names search a category given
                                                    ' by its numeric value, and phase names below also
                                                    ' use a numeric category.
                                                    ColFilter = New ElementCategoryFilter(CType(-2008143, BuiltInCategory))
                                                ElseIf typeParam.Definition.Name.ToLower.Contains("phase") Or typeParam.Definition.Name.ToLower.Contains(ParPhaseDemTypeName.ToLower) Then
                                                    ColFilter = New ElementCategoryFilter(CType(-2000112, BuiltInCategory))
                                                ElseIf typeParam.Definition.Name.ToLower = "scope box" Or typeParam.Definition.Name.ToLower = ParScopeBoxTypeName.ToLower Then
                                                    ColFilter = New ElementCategoryFilter(BuiltInCategory.OST_VolumeOfInterest)
                                                ElseIf typeParam.Definition.Name.ToLower = "view template" Or typeParam.Definition.Name.ToLower = "target view" _
                                                    Or typeParam.Definition.Name.ToLower = ParTargetViewTypeName.ToLower Or typeParam.Definition.Name.ToLower = ParViewTemplTypeName.ToLower Then
                                                    ColFilter = New ElementCategoryFilter(BuiltInCategory.OST_Views)
                                                ElseIf typeParam.Definition.Name.ToLower = "distribution system" Or typeParam.Definition.Name.ToLower = "secondary distribution system" _
                                                    Or typeParam.Definition.Name.ToLower = ParDistSystemTypeName.ToLower Or typeParam.Definition.Name.ToLower = ParDistSystemSecName.ToLower Then
                                                    'in electrical system...
                                                    ColFilter = New ElementCategoryFilter(CType(-2008041, BuiltInCategory))
                                                Else
                                                    'default to levels
                                                    ColFilter = New ElementCategoryFilter(BuiltInCategory.OST_Levels)
                                                End If

                                                ' The first element in the chosen category whose
                                                ' Name equals the value, ignoring case, supplies the
                                                ' id.
                                                collection = collector.WherePasses(ColFilter).ToElements()
                                                For Each v As Element In collection
                                                    If v.Name.ToLower = ParamValueToSet.ToLower Then
                                                        PropValueID = v.Id
                                                        Exit For
                                                    End If
                                                Next

                                            Else
                                                'remove the ID text from beginning and end of the return result
                                                If ParamValueToSet.Contains("ID:[") Then
                                                    ' An "ID:[...]" wrapper is stripped. For example,
                                                    ' "ID:[12345]" has "]" at index 9, so Substring(4,
                                                    ' 5) leaves "12345". This assumes the wrapper starts
                                                    ' at index 0.
                                                    Dim l1 As Integer = 4
                                                    Dim l2 As Integer = ParamValueToSet.IndexOf("]")
                                                    ParamValueToSet = ParamValueToSet.Substring(l1, l2 - 4)
                                                End If
                                                ' The remaining text must be a whole number. CInt
                                                ' throws on other text, and the catch below turns
                                                ' that into the ElementId message.
                                                PropValueID = New ElementId(CInt(ParamValueToSet))
                                            End If
                                            typeParam.Set(PropValueID)
                                        Catch ex As Exception
                                            ActionErrorString = "Type parameter '" & typeParam.Definition.Name _
                                                        & "' could not be modified for one or more elements.  It may be protected (grayed out) or of a different input type." _
                                                        & vbNewLine & "    Expected input type is ElementId."
                                            Exit Select
                                        End Try


                                    Case StorageType.Integer
                                        Try
                                            ' CInt rounds decimal text, so "3.6" is written as 4.
                                            ' Non-numeric text throws and produces the Integer
                                            ' message.
                                            If typeParam.AsInteger <> CInt(ParamValueToSet) Then
                                                typeParam.Set(CInt(ParamValueToSet))
                                            End If
                                        Catch ex As Exception
                                            ActionErrorString = "Type parameter '" & typeParam.Definition.Name _
                                                        & "' could not be modified for one or more elements.  It may be protected (grayed out) or of a different input type." _
                                                        & vbNewLine & "    Expected input type is Integer."
                                            Exit Select
                                        End Try


                                    Case StorageType.None
                                        Try
                                            ' Parameters with no storage type are written as text.
                                            ' When the set call is refused, the failure is
                                            ' recorded with the None message.
                                            If typeParam.AsString <> ParamValueToSet Then
                                                typeParam.Set(ParamValueToSet)
                                            End If
                                        Catch ex As Exception
                                            ActionErrorString = "Type parameter '" & typeParam.Definition.Name _
                                                        & "' could not be modified for one or more elements.  It may be protected (grayed out) or of a different input type." _
                                                        & vbNewLine & "    Expected input type is None."
                                            Exit Select
                                        End Try


                                    Case StorageType.String
                                        Try
                                            ' String parameters are compared with the stored text
                                            ' and written only when they differ. A protected
                                            ' parameter ends in the String message.
                                            If typeParam.AsString <> ParamValueToSet Then
                                                typeParam.Set(ParamValueToSet)
                                            End If
                                        Catch ex As Exception
                                            ActionErrorString = "Type parameter '" & typeParam.Definition.Name _
                                                        & "' could not be modified for one or more elements.  It may be protected (grayed out) or of a different input type." _
                                                        & vbNewLine & "    Expected input type is String."
                                            Exit Select
                                        End Try

                                End Select

                            End If

                        End If
                    End While
                    End If
                End If

                ' The instance search runs for "Instance" or "Both", so with "Both" a name found
                ' on both the type and the instance is written twice, once on each.
                If TypeInstanceOrBoth = "Instance" Or TypeInstanceOrBoth = "Both" Then

                    ' A ViewSheet is also a View, so a sheet sets both flags. Only the sheet flag
                    ' separates a sheet from an ordinary view in the sheet-number tests.
                    Dim ThisIsTheView As Boolean
                    Dim TheCurrentView As View = TryCast(currentElement, View)
                    If TheCurrentView Is Nothing = False Then
                        ThisIsTheView = True
                    End If
                    Dim ThisIsTheSheet As Boolean
                    Dim theCurrentSheet As ViewSheet = TryCast(currentElement, ViewSheet)
                    If theCurrentSheet Is Nothing = False Then
                        ThisIsTheSheet = True
                    End If

                    ' Circuit properties are asked for by the name "circuit." followed by the
                    ' localized label of a circuit parameter. They are written through
                    ' ElectricalSystem properties rather than through parameters.
                    Dim ParCkt1NumberName As String = LabelUtils.GetLabelFor(CType(-1140089, BuiltInParameter))
                    If ParamNameToSet.ToLower = "circuit." + ParCkt1NumberName.ToLower Then
                        'For each electrical system in the connector set, set the load name.
                        Dim ElecSys As ElectricalSystem = TryCast(currentElement, ElectricalSystem)
                        If ElecSys Is Nothing = False Then
                            ' On a spare or space circuit the load name is set, and the call
                            ' returns an empty string at once, which skips the rest of the
                            ' parameter search.
                            If ElecSys.CircuitType = CircuitType.Spare Or ElecSys.CircuitType = CircuitType.Space Then

                                Try
                                    ElecSys.LoadName = ParamValueToSet
                                    FamilyTypeSet = True
                                Catch ex As Exception

                                End Try
                                Return ""

                            End If
                        Else
                            Dim CurFamilyInstance As FamilyInstance = TryCast(currentElement, FamilyInstance)
                            If CurFamilyInstance Is Nothing = False Then
                                ' MEPModel is held as Object and getElectricalSystems is called
                                ' late bound, so this line only compiles with late binding
                                ' allowed. The result is walked as a set of ElectricalSystem
                                ' items.
                                Dim MEPModel As Object = CurFamilyInstance.MEPModel
                                If MEPModel Is Nothing = False Then
                                    Dim ElectricalSystemSet As Object
                                    'late bound so that the add-in does not depend on the API version of this method
                                    ElectricalSystemSet = MEPModel.getElectricalSystems()
                                    If ElectricalSystemSet Is Nothing = False Then
                                        ' The first system whose base equipment is another
                                        ' element, that is, the circuit feeding this instance,
                                        ' gets the load name, and the loop stops there. A system
                                        ' whose base equipment is this instance is skipped but
                                        ' still marks the name as found.
                                        For Each CurrentSystem As ElectricalSystem In ElectricalSystemSet
                                            Try

                                                If Not CurrentSystem.BaseEquipment Is Nothing Then
                                                    FamilyTypeSet = True
                                                    If CurrentSystem.BaseEquipment.Id <> CurFamilyInstance.Id Then
                                                        CurrentSystem.LoadName = ParamValueToSet
                                                        Exit For
                                                    End If
                                                End If
                                            Catch ex As Exception

                                            End Try

                                        Next
                                    End If

                                End If
                            End If
                        End If

                    End If

                    ' The rating property follows the same lookup, either through the systems of a
                    ' family instance or directly on an ElectricalSystem element.
                    Dim ParCkt1RatingName As String = LabelUtils.GetLabelFor(CType(-1140038, BuiltInParameter))
                    If ParamNameToSet.ToLower = "circuit." + ParCkt1RatingName.ToLower Then
                        'lighting "rating" parameter applies to point loads in amps

                        Dim CurFamilyInstance As FamilyInstance = TryCast(currentElement, FamilyInstance)
                        If CurFamilyInstance Is Nothing = False Then
                            Dim MEPModel As Object = CurFamilyInstance.MEPModel
                            If MEPModel Is Nothing = False Then
                                Dim ElectricalSystemSet As Object
                                'late bound so that the add-in does not depend on the API version of this method
                                ElectricalSystemSet = MEPModel.getElectricalSystems()
                                If ElectricalSystemSet Is Nothing = False Then
                                    For Each CurrentSystem As ElectricalSystem In ElectricalSystemSet
                                        Try
                                            If Not CurrentSystem.BaseEquipment Is Nothing Then
                                                FamilyTypeSet = True
                                                If CurrentSystem.BaseEquipment.Id <> CurFamilyInstance.Id Then
                                                    ' The text is converted implicitly to the property's
                                                    ' numeric type. Failures are caught per system and
                                                    ' the loop goes on to the next system.
                                                    CurrentSystem.Rating = ParamValueToSet
                                                    Exit For
                                                End If
                                            End If
                                        Catch ex As Exception

                                        End Try
                                    Next
                                End If

                            End If
                        Else
                            ' When the element itself is an electrical system, its rating is set
                            ' directly with no Try, so a refused value propagates to the caller.
                            Dim ElecSys As ElectricalSystem = TryCast(currentElement, ElectricalSystem)
                            If ElecSys Is Nothing = False Then
                                FamilyTypeSet = True
                                ElecSys.Rating = ParamValueToSet
                            End If

                        End If

                    End If

                    ' The frame property uses the same two routes as load name and rating.
                    Dim ParCkt1FrameName As String = LabelUtils.GetLabelFor(CType(-1140154, BuiltInParameter))
                    If ParamNameToSet.ToLower = "circuit." + ParCkt1FrameName.ToLower Then
                        'For each electrical system in the connector set, set the frame value.

                        Dim CurFamilyInstance As FamilyInstance = TryCast(currentElement, FamilyInstance)
                        If CurFamilyInstance Is Nothing = False Then
                            Dim MEPModel As Object = CurFamilyInstance.MEPModel
                            If MEPModel Is Nothing = False Then
                                Dim ElectricalSystemSet As Object
                                'late bound so that the add-in does not depend on the API version of this method
                                ElectricalSystemSet = MEPModel.getElectricalSystems()
                                If ElectricalSystemSet Is Nothing = False Then
                                    For Each CurrentSystem As ElectricalSystem In ElectricalSystemSet
                                        Try
                                            If Not CurrentSystem.BaseEquipment Is Nothing Then
                                                FamilyTypeSet = True
                                                If CurrentSystem.BaseEquipment.Id <> CurFamilyInstance.Id Then
                                                    ' The frame value is written only to the first
                                                    ' circuit that feeds this instance, and the loop
                                                    ' then stops.
                                                    CurrentSystem.Frame = ParamValueToSet
                                                    Exit For
                                                End If
                                            End If
                                        Catch ex As Exception

                                        End Try
                                    Next
                                End If

                            End If
                        Else
                            Dim ElecSys As ElectricalSystem = TryCast(currentElement, ElectricalSystem)
                            If ElecSys Is Nothing = False Then
                                FamilyTypeSet = True
                                ' A direct ElectricalSystem element takes the frame value without
                                ' a Try, so a conversion failure here is not caught locally.
                                ElecSys.Frame = ParamValueToSet
                            End If

                        End If

                    End If

                    ' Every instance parameter is checked against the name. Unlike the type
                    ' search, each failure here is appended to ActionErrorString, so several
                    ' messages can be returned together.
                    Dim vparam As ParameterSetIterator = currentElement.Parameters.GetEnumerator()

                    While vparam.MoveNext
                        ' The excluded id is the same built-in value used for ParSheetNumberName.
                        ' An exact "Sheet Number" request on a view therefore does not count as a
                        ' match, which lets the placement code at the end run.
                        Dim loopParam As Parameter = vparam.Current

                        'the read-only sheet number parameter of a view is skipped for exact matches
                        If loopParam.Id.ToString <> "-1006601" And ExactNameMatch And UCase(loopParam.Definition.Name) = UCase(ParamNameToSet) _
                           Or Not ExactNameMatch And InStr(UCase(loopParam.Definition.Name), UCase(ParamNameToSet)) Then

                            ' The match is recorded before the storage-type switch, so even a
                            ' write that fails counts as found.
                            FamilyTypeSet = True

                            Select Case loopParam.StorageType
                                Case StorageType.Double
                                    Try
                                        ' A Double parameter that holds no value is left alone
                                        ' when the text is empty, just as in the type search.
                                        If ParamValueToSet = "" And loopParam.HasValue = False Then
                                        Else
                                            Dim ValDbl As Double = RegionalConvertToDBLFromText(ParamValueToSet)
                                            ' The parsed number is converted from the parameter's
                                            ' own unit into internal units before it is compared
                                            ' with AsDouble.
                                            Dim vi2 As Double = UnitUtils.ConvertToInternalUnits(Val(ValDbl), loopParam.GetUnitTypeId())
                                            If loopParam.AsDouble <> vi2 Then
                                                loopParam.Set(vi2)
                                            End If
                                        End If
                                    Catch ex As Exception
                                        'go on to try next parameter if possible
                                        If ActionErrorString <> "" Then ActionErrorString = ActionErrorString & vbNewLine
                                        ' The message is appended after a line break when text is
                                        ' already present. For example, two failing parameters
                                        ' produce two message blocks, one under the other.
                                        ActionErrorString = ActionErrorString & "'" & loopParam.Definition.Name _
                                                    & "' could not be modified for one or more elements.  It may be protected (grayed out) or of a different input type." _
                                                    & vbNewLine & "    Expected input type is Double."
                                        Exit Select
                                    End Try


                                Case StorageType.ElementId
                                    'Labels of built-in parameters whose values are set by the name of a
                                    'level, phase, phase filter, scope box, view, material, load classification or distribution system
                                    Try
                                        ' This label list matches the type case and adds the phase
                                        ' filter label, which leads to a search by class instead
                                        ' of by category.
                                        Dim ParLevelTypeName1 As String = LabelUtils.GetLabelFor(CType(-1001952, BuiltInParameter))
                                        Dim ParLevelTypeName2 As String = LabelUtils.GetLabelFor(CType(-1001383, BuiltInParameter))
                                        Dim ParLevelTypeName3 As String = LabelUtils.GetLabelFor(CType(-1006922, BuiltInParameter))
                                        Dim ParLevelTypeName4 As String = LabelUtils.GetLabelFor(CType(-1001350, BuiltInParameter))
                                        Dim ParLevelTypeName5 As String = LabelUtils.GetLabelFor(CType(-1001107, BuiltInParameter))
                                        Dim ParLevelTypeName6 As String = LabelUtils.GetLabelFor(CType(-1001103, BuiltInParameter))
                                        Dim ParLevelTypeName7 As String = LabelUtils.GetLabelFor(CType(-1001365, BuiltInParameter))
                                        Dim ParPhaseName As String = LabelUtils.GetLabelFor(CType(-1012101, BuiltInParameter))
                                        Dim ParScopeBoxTypeName As String = LabelUtils.GetLabelFor(CType(-1012202, BuiltInParameter))
                                        Dim ParViewTemplTypeName As String = LabelUtils.GetLabelFor(CType(-1140755, BuiltInParameter))
                                        Dim ParTargetViewTypeName As String = LabelUtils.GetLabelFor(CType(-1005176, BuiltInParameter))
                                        Dim ParUnderlayTypeName As String = "Underlay"
                                        Try
                                            ParUnderlayTypeName = LabelUtils.GetLabelFor(CType(-1005153, BuiltInParameter))
                                        Catch ex As Exception

                                        End Try
                                        Dim ParDistSystemTypeName As String = LabelUtils.GetLabelFor(CType(-1140064, BuiltInParameter))
                                        Dim ParDistSystemSecName As String = LabelUtils.GetLabelFor(CType(-1140088, BuiltInParameter))
                                        Dim ParPhFilterTypeName As String = LabelUtils.GetLabelFor(CType(-1012103, BuiltInParameter))
                                        Dim ParLoadClassTypeName As String = LabelUtils.GetLabelFor(CType(-1140120, BuiltInParameter))
                                        Dim ParPhaseDemTypeName As String = LabelUtils.GetLabelFor(CType(-1012113, BuiltInParameter))
                                        Dim ParMaterialTypeName As String = LabelUtils.GetLabelFor(CType(-1002107, BuiltInParameter))

                                        If ParamValueToSet.ToLower = "none" Then
                                            ' "none" becomes "-1", so the reference is cleared
                                            ' with the invalid element id.
                                            ParamValueToSet = "-1"
                                        End If

                                        Dim PropValueID As ElementId
                                        If ParamValueToSet = "-1" Then
                                            'reset value to -1 if None is selected
                                            PropValueID = New ElementId(CInt(ParamValueToSet))
                                        ElseIf loopParam.Definition.Name.ToLower = "distribution system" Or loopParam.Definition.Name.ToLower = "secondary distribution system" _
                                                Or loopParam.Definition.Name.ToLower = "level" _
                                                Or loopParam.Definition.Name.ToLower = "reference level" Or loopParam.Definition.Name.ToLower = "upper limit" _
                                                Or loopParam.Definition.Name.ToLower = "base level" Or loopParam.Definition.Name.ToLower = "base constraint" Or loopParam.Definition.Name.ToLower = "top constraint" _
                                                Or loopParam.Definition.Name.ToLower = "schedule level" _
                                                Or loopParam.Definition.Name.ToLower.Contains("load classification") _
                                                Or loopParam.Definition.Name.ToLower.Contains("phase") Or loopParam.Definition.Name.ToLower = "phase demolished" _
                                                Or loopParam.Definition.Name.ToLower = "scope box" Or loopParam.Definition.Name.ToLower = "target view" _
                                                Or loopParam.Definition.Name.ToLower = "view template" Or loopParam.Definition.Name.ToLower = "underlay" _
                                                Or loopParam.Definition.Name.ToLower.Contains("material") _
                                                Or loopParam.Definition.Name.ToLower = ParPhFilterTypeName.ToLower _
                                                Or loopParam.Definition.Name.ToLower = ParDistSystemTypeName.ToLower Or loopParam.Definition.Name.ToLower = ParDistSystemSecName.ToLower _
                                                Or loopParam.Definition.Name.ToLower = ParLevelTypeName1.ToLower Or loopParam.Definition.Name.ToLower = ParLevelTypeName2.ToLower _
                                                Or loopParam.Definition.Name.ToLower = ParLevelTypeName3.ToLower Or loopParam.Definition.Name.ToLower = ParLevelTypeName4.ToLower _
                                                Or loopParam.Definition.Name.ToLower = ParLevelTypeName5.ToLower Or loopParam.Definition.Name.ToLower = ParLevelTypeName6.ToLower _
                                                Or loopParam.Definition.Name.ToLower = ParLevelTypeName7.ToLower _
                                                Or loopParam.Definition.Name.ToLower.Contains(ParLoadClassTypeName.ToLower) _
                                                Or loopParam.Definition.Name.ToLower.Contains(ParPhaseDemTypeName.ToLower) _
                                                Or loopParam.Definition.Name.ToLower = ParPhaseName.ToLower Or loopParam.Definition.Name.ToLower = ParScopeBoxTypeName.ToLower _
                                                Or loopParam.Definition.Name.ToLower = ParViewTemplTypeName.ToLower Or loopParam.Definition.Name.ToLower = ParTargetViewTypeName.ToLower _
                                                Or loopParam.Definition.Name.ToLower = ParUnderlayTypeName.ToLower _
                                                Or loopParam.Definition.Name.ToLower.Contains(ParMaterialTypeName.ToLower) Then

                                            'find the element by name in the matching category or class
                                            Dim collector As New FilteredElementCollector(MyDoc)
                                            Dim collection As ICollection(Of Element)

                                            ' A phase filter has no category of its own to search,
                                            ' so its candidates are gathered by the PhaseFilter
                                            ' class instead.
                                            If loopParam.Definition.Name.ToLower = ParPhFilterTypeName.ToLower Then
                                                'phase filters are found by class
                                                Dim PhFilterClassFilter As New ElementClassFilter(GetType(PhaseFilter), False)
                                                collection = collector.WherePasses(PhFilterClassFilter).ToElements()
                                            Else
                                                Dim ColFilter As ElementCategoryFilter
                                                ' The category order repeats the type case: levels,
                                                ' material, load classification, phase, scope box,
                                                ' views and distribution systems, with levels as the
                                                ' fallback.
                                                If loopParam.Definition.Name.ToLower = "level" Or loopParam.Definition.Name.ToLower = "reference level" _
                                                        Or loopParam.Definition.Name.ToLower = "upper limit" Or loopParam.Definition.Name.ToLower = "base level" _
                                                        Or loopParam.Definition.Name.ToLower = "base constraint" Or loopParam.Definition.Name.ToLower = "top constraint" _
                                                        Or loopParam.Definition.Name.ToLower = "schedule level" Or loopParam.Definition.Name.ToLower = "underlay" _
                                                        Or loopParam.Definition.Name.ToLower = ParLevelTypeName1.ToLower Or loopParam.Definition.Name.ToLower = ParLevelTypeName2.ToLower _
                                                        Or loopParam.Definition.Name.ToLower = ParLevelTypeName3.ToLower Or loopParam.Definition.Name.ToLower = ParLevelTypeName4.ToLower _
                                                        Or loopParam.Definition.Name.ToLower = ParLevelTypeName5.ToLower Or loopParam.Definition.Name.ToLower = ParLevelTypeName6.ToLower _
                                                        Or loopParam.Definition.Name.ToLower = ParLevelTypeName7.ToLower _
                                                        Or loopParam.Definition.Name.ToLower = ParUnderlayTypeName.ToLower Then
                                                    'these are all levels
                                                    ColFilter = New ElementCategoryFilter(BuiltInCategory.OST_Levels)
                                                ElseIf loopParam.Definition.Name.ToLower.Contains("material") Or loopParam.Definition.Name.ToLower.Contains(ParMaterialTypeName.ToLower) Then
                                                    ColFilter = New ElementCategoryFilter(BuiltInCategory.OST_Materials)
                                                ElseIf loopParam.Definition.Name.ToLower.Contains("load classification") Or loopParam.Definition.Name.ToLower.Contains(ParLoadClassTypeName.ToLower) Then
                                                    ColFilter = New ElementCategoryFilter(CType(-2008143, BuiltInCategory))
                                                ElseIf loopParam.Definition.Name.ToLower.Contains("phase") Or loopParam.Definition.Name.ToLower.Contains(ParPhaseDemTypeName.ToLower) Then
                                                    ColFilter = New ElementCategoryFilter(CType(-2000112, BuiltInCategory))
                                                ElseIf loopParam.Definition.Name.ToLower = "scope box" Or loopParam.Definition.Name.ToLower = ParScopeBoxTypeName.ToLower Then
                                                    ColFilter = New ElementCategoryFilter(BuiltInCategory.OST_VolumeOfInterest)
                                                ElseIf loopParam.Definition.Name.ToLower = "view template" Or loopParam.Definition.Name.ToLower = "target view" _
                                                    Or loopParam.Definition.Name.ToLower = ParTargetViewTypeName.ToLower Or loopParam.Definition.Name.ToLower = ParViewTemplTypeName.ToLower Then
                                                    ColFilter = New ElementCategoryFilter(BuiltInCategory.OST_Views)
                                                ElseIf loopParam.Definition.Name.ToLower = "distribution system" Or loopParam.Definition.Name.ToLower = "secondary distribution system" _
                                                    Or loopParam.Definition.Name.ToLower = ParDistSystemTypeName.ToLower Or loopParam.Definition.Name.ToLower = ParDistSystemSecName.ToLower Then
                                                    'in electrical system...
                                                    ColFilter = New ElementCategoryFilter(CType(-2008041, BuiltInCategory))
                                                Else
                                                    'default to levels
                                                    ColFilter = New ElementCategoryFilter(BuiltInCategory.OST_Levels)
                                                End If
                                                ' The candidates from the chosen category are
                                                ' collected once, and the loop below picks the first
                                                ' one whose name matches.
                                                collection = collector.WherePasses(ColFilter).ToElements()
                                            End If

                                            'filter for Levels, Scope Box, or Target View etc.
                                            For Each v As Element In collection
                                                ' The name test ignores case. For example, "LEVEL 1"
                                                ' selects an element named "Level 1".
                                                If v.Name.ToLower = ParamValueToSet.ToLower Then
                                                    PropValueID = v.Id
                                                    Exit For
                                                End If
                                            Next

                                        Else
                                            'remove the ID text from beginning and end of the return result
                                            If ParamValueToSet.Contains("ID:[") Then
                                                Dim l1 As Integer = 4
                                                Dim l2 As Integer = ParamValueToSet.IndexOf("]")
                                                ' The same "ID:[n]" stripping as in the type case:
                                                ' "ID:[42]" has "]" at index 6, so Substring(4, 2)
                                                ' gives "42".
                                                ParamValueToSet = ParamValueToSet.Substring(l1, l2 - 4)
                                            End If
                                            ' Plain numeric text becomes an ElementId. Non-numeric
                                            ' text throws and is reported with the ElementId
                                            ' message.
                                            PropValueID = New ElementId(CInt(ParamValueToSet))
                                        End If
                                        loopParam.Set(PropValueID)
                                    Catch ex As Exception
                                        'go on to try next parameter if possible
                                        If ActionErrorString <> "" Then ActionErrorString = ActionErrorString & vbNewLine
                                        ActionErrorString = ActionErrorString & "'" & loopParam.Definition.Name _
                                                    & "' could not be modified for one or more elements.  It may be protected (grayed out) or of a different input type." _
                                                    & vbNewLine & "    Expected input type is ElementId."
                                        Exit Select
                                    End Try


                                Case StorageType.Integer
                                    Try
                                        'discipline, detail level and underlay orientation may be given as text

                                        If loopParam.Definition.Name.ToLower = "discipline" Then
                                            'change text to integer
                                            If ParamValueToSet.ToLower = "architectural" Then
                                                ' Discipline names are turned into their stored
                                                ' integers: architectural 1, structural 2,
                                                ' mechanical 4, electrical 8, plumbing 16 and
                                                ' coordination 4095. Other text is passed on to CInt
                                                ' as it is.
                                                ParamValueToSet = "1"
                                            ElseIf ParamValueToSet.ToLower = "structural" Then
                                                ParamValueToSet = "2"
                                            ElseIf ParamValueToSet.ToLower = "mechanical" Then
                                                ParamValueToSet = "4"
                                            ElseIf ParamValueToSet.ToLower = "electrical" Then
                                                ParamValueToSet = "8"
                                            ElseIf ParamValueToSet.ToLower = "plumbing" Then
                                                ParamValueToSet = "16"
                                            ElseIf ParamValueToSet.ToLower = "coordination" Then
                                                ParamValueToSet = "4095"
                                            End If

                                        ElseIf loopParam.Definition.Name.ToLower = "detail level" Then
                                            'change text to integer
                                            If ParamValueToSet.ToLower = "coarse" Then
                                                ' Detail level text maps to 1, 2 and 3 for coarse,
                                                ' medium and fine. Numeric text passes through
                                                ' unchanged.
                                                ParamValueToSet = "1"
                                            ElseIf ParamValueToSet.ToLower = "medium" Then
                                                ParamValueToSet = "2"
                                            ElseIf ParamValueToSet.ToLower = "fine" Then
                                                ParamValueToSet = "3"
                                            End If

                                        ElseIf loopParam.Definition.Name.ToLower = "underlay orientation" Then
                                            ' Underlay orientation accepts "plan" for 0 and
                                            ' "reflected ceiling plan" for 1.
                                            If ParamValueToSet.ToLower = "plan" Then
                                                ParamValueToSet = "0"
                                            ElseIf ParamValueToSet.ToLower = "reflected ceiling plan" Then
                                                ParamValueToSet = "1"
                                            End If
                                        End If


                                        ' A workset is written by name. The kinds are searched in
                                        ' order: user, standard, view, other, family. Each later
                                        ' search runs only while nothing has matched, so a user
                                        ' workset wins over another kind with the same name.
                                        If loopParam.Definition.Name.ToLower = "workset" Then
                                            '3/20/2023 code modified to accept any type of workset, not just user-created worksets
                                            Dim WorksetMatch As Boolean = False

                                            Dim filteredWorksetCollector As FilteredWorksetCollector = New FilteredWorksetCollector(MyDoc)
                                            filteredWorksetCollector.OfKind(WorksetKind.UserWorkset)
                                            For Each workS As Workset In filteredWorksetCollector
                                                If workS.Kind = WorksetKind.UserWorkset Then
                                                    If workS.Name.ToLower = ParamValueToSet.ToLower Then
                                                        ' The parameter stores the workset id as an integer,
                                                        ' and it is written only when it differs from the
                                                        ' current one.
                                                        If loopParam.AsInteger <> workS.Id.IntegerValue Then
                                                            loopParam.Set(workS.Id.IntegerValue)
                                                        End If
                                                        WorksetMatch = True
                                                        Exit For
                                                    End If

                                                End If
                                            Next

                                            ' The standard-workset search runs only when no user
                                            ' workset matched the name.
                                            If WorksetMatch = False Then
                                                Dim filteredWorksetCollector2 As FilteredWorksetCollector = New FilteredWorksetCollector(MyDoc)
                                                filteredWorksetCollector2.OfKind(WorksetKind.StandardWorkset)
                                                For Each workS As Workset In filteredWorksetCollector2
                                                    If workS.Kind = WorksetKind.StandardWorkset Then
                                                        If workS.Name.ToLower = ParamValueToSet.ToLower Then
                                                            If loopParam.AsInteger <> workS.Id.IntegerValue Then
                                                                loopParam.Set(workS.Id.IntegerValue)
                                                            End If
                                                            WorksetMatch = True
                                                            Exit For
                                                        End If
                                                    End If
                                                Next
                                            End If

                                            ' View worksets are tried next, once the user and
                                            ' standard searches have found nothing.
                                            If WorksetMatch = False Then
                                                Dim filteredWorksetCollector3 As FilteredWorksetCollector = New FilteredWorksetCollector(MyDoc)
                                                filteredWorksetCollector3.OfKind(WorksetKind.ViewWorkset)
                                                For Each workS As Workset In filteredWorksetCollector3
                                                    If workS.Kind = WorksetKind.ViewWorkset Then
                                                        If workS.Name.ToLower = ParamValueToSet.ToLower Then
                                                            If loopParam.AsInteger <> workS.Id.IntegerValue Then
                                                                loopParam.Set(workS.Id.IntegerValue)
                                                            End If
                                                            WorksetMatch = True
                                                            Exit For
                                                        End If
                                                    End If
                                                Next
                                            End If

                                            ' Other worksets are tried once the earlier kinds have
                                            ' found no match.
                                            If WorksetMatch = False Then
                                                Dim filteredWorksetCollector4 As FilteredWorksetCollector = New FilteredWorksetCollector(MyDoc)
                                                filteredWorksetCollector4.OfKind(WorksetKind.OtherWorkset)
                                                For Each workS As Workset In filteredWorksetCollector4
                                                    If workS.Kind = WorksetKind.OtherWorkset Then
                                                        If workS.Name.ToLower = ParamValueToSet.ToLower Then
                                                            If loopParam.AsInteger <> workS.Id.IntegerValue Then
                                                                loopParam.Set(workS.Id.IntegerValue)
                                                            End If
                                                            WorksetMatch = True
                                                            Exit For
                                                        End If
                                                    End If
                                                Next
                                            End If

                                            ' Family worksets are the last kind searched. If none
                                            ' of the five searches matches, nothing is written and
                                            ' no message is added.
                                            If WorksetMatch = False Then
                                                Dim filteredWorksetCollector5 As FilteredWorksetCollector = New FilteredWorksetCollector(MyDoc)
                                                filteredWorksetCollector5.OfKind(WorksetKind.FamilyWorkset)
                                                For Each workS As Workset In filteredWorksetCollector5
                                                    If workS.Kind = WorksetKind.FamilyWorkset Then
                                                        If workS.Name.ToLower = ParamValueToSet.ToLower Then
                                                            If loopParam.AsInteger <> workS.Id.IntegerValue Then
                                                                loopParam.Set(workS.Id.IntegerValue)
                                                            End If
                                                            WorksetMatch = True
                                                            Exit For
                                                        End If
                                                    End If
                                                Next
                                            End If
                                        Else
                                            ' All remaining integer parameters take the text
                                            ' through CInt, including the discipline, detail-level
                                            ' and orientation codes produced above.
                                            If loopParam.AsInteger <> CInt(ParamValueToSet) Then
                                                loopParam.Set(CInt(ParamValueToSet))
                                            End If
                                        End If
                                    Catch ex As Exception
                                        'go on to try next parameter if possible
                                        If ActionErrorString <> "" Then ActionErrorString = ActionErrorString & vbNewLine
                                        ActionErrorString = ActionErrorString & "'" & loopParam.Definition.Name _
                                                    & "' could not be modified for one or more elements.  It may be protected (grayed out) or of a different input type." _
                                                    & vbNewLine & "    Expected input type is Integer."
                                        Exit Select
                                    End Try

                                Case StorageType.None
                                    Try
                                        ' Parameters with no storage type take the raw text, and a
                                        ' refusal appends the None message.
                                        If loopParam.AsString <> ParamValueToSet Then
                                            loopParam.Set(ParamValueToSet)
                                        End If
                                    Catch ex As Exception
                                        'go on to try next parameter if possible
                                        If ActionErrorString <> "" Then ActionErrorString = ActionErrorString & vbNewLine
                                        ActionErrorString = ActionErrorString & "'" & loopParam.Definition.Name _
                                                    & "' could not be modified for one or more elements.  It may be protected (grayed out) or of a different input type." _
                                                    & vbNewLine & "    Expected input type is None."
                                        Exit Select
                                    End Try

                                ' For a view that is not a sheet, a sheet-number request is
                                ' skipped in this loop, because the placement code below handles
                                ' it. Every other string parameter is written when it differs.
                                Case StorageType.String
                                    Try

                                        'the sheet number of a view is set by placing the view on that sheet below
                                        If (UCase(ParamNameToSet) = "SHEET NUMBER" Or ParamNameToSet = ParSheetNumberName) _
                                            And ThisIsTheView = True And ThisIsTheSheet = False Then


                                        Else
                                            If loopParam.AsString <> ParamValueToSet Then
                                                loopParam.Set(ParamValueToSet)
                                            End If
                                        End If
                                    Catch ex As Exception
                                        'go on to try next parameter if possible

                                        If ActionErrorString <> "" Then ActionErrorString = ActionErrorString & vbNewLine
                                        ActionErrorString = ActionErrorString & "'" & loopParam.Definition.Name _
                                                    & "' could not be modified for one or more elements.  It may be protected (grayed out) or of a different input type." _
                                                    & vbNewLine & "    Expected input type is String."
                                        Exit Select
                                    End Try

                            End Select

                        End If

                    End While


                    'Setting the sheet number of a view places the view on the sheet with that number.
                    If (UCase(ParamNameToSet) = "SHEET NUMBER" Or ParamNameToSet = ParSheetNumberName) _
                        And ThisIsTheView = True And ThisIsTheSheet = False Then
                        'only change sheet number once in doc if multiple objects are selected.
                        If FamilyTypeSet = False And ParamValueToSet <> "" Then
                            ' Placement runs only when no parameter matched in the loop and the
                            ' value is not empty. With an exact match, the view's own sheet-number
                            ' parameter is excluded above, so the flag stays False.
                            Dim NewSheetView As View = TryCast(currentElement, View)
                            If NewSheetView Is Nothing = False Then
                                ' The sheet list is collected only while GlobalSheetElementResult
                                ' is Nothing. As long as it stays filled, later calls reuse the
                                ' same list rather than collecting again.
                                If GlobalSheetElementResult Is Nothing = True Then

                                    Dim sheetCollector As New FilteredElementCollector(MyDoc)

                                    Dim catFilter As New ElementCategoryFilter(BuiltInCategory.OST_Sheets)
                                    ' The inverted ElementClassFilter drops ElementType objects,
                                    ' so the list holds sheet instances rather than sheet-category
                                    ' types.
                                    Dim TitleBlockFilter As New ElementClassFilter(GetType(ElementType), True)
                                    Dim CombinedFilter As New LogicalAndFilter(catFilter, TitleBlockFilter)
                                    GlobalSheetElementResult = sheetCollector.WherePasses(CombinedFilter).ToElements()
                                End If

                                For Each PropertySet As Element In GlobalSheetElementResult
                                    ' Items that do not cast to ViewSheet are skipped, and the
                                    ' first sheet whose number matches, ignoring case, takes the
                                    ' view.
                                    Dim ParamSheetToModify As ViewSheet = TryCast(PropertySet, ViewSheet)
                                    If ParamSheetToModify Is Nothing = True Then
                                        Continue For
                                    Else
                                        If ParamSheetToModify.SheetNumber.ToLower = ParamValueToSet.ToLower Then
                                            Dim vpPoint As New XYZ(0, 0, 0)
                                            'VIEWPORT BBOX
                                            Dim newvp As Viewport = Viewport.Create(MyDoc, ParamSheetToModify.Id,
                                                                                    NewSheetView.Id, vpPoint)
                                            Dim newvpSheetOriginX0 As Double
                                            Dim newvpSheetOriginY0 As Double
                                            ' These starting extents come from the sheet outline
                                            ' with its viewports in place. The subtransaction
                                            ' below replaces them when it starts.
                                            Dim newvpMaxX As Double = ParamSheetToModify.Outline.Max.U
                                            Dim newvpMinY As Double = ParamSheetToModify.Outline.Min.V

                                            'measure the sheet outline without its viewports
                                            Dim subtrans As New SubTransaction(MyDoc)
                                            ' Inside a subtransaction every viewport is deleted,
                                            ' the new one included, so the sheet outline reflects
                                            ' the sheet without its views. The rollback then
                                            ' restores them all, so the model is left unchanged.
                                            If subtrans.Start() = TransactionStatus.Started Then

                                                For Each v As ElementId In ParamSheetToModify.GetAllViewports
                                                    MyDoc.Delete(v)
                                                Next

                                                newvpSheetOriginX0 = ParamSheetToModify.Outline.Min.U
                                                newvpSheetOriginY0 = ParamSheetToModify.Outline.Min.V
                                                newvpMaxX = ParamSheetToModify.Outline.Max.U
                                                newvpMinY = ParamSheetToModify.Outline.Min.V

                                                'rollback so we dont make changes to the sheet
                                                subtrans.RollBack()
                                            End If

                                            'get the box outline of our new view
                                            Dim curBBox As XYZ = (newvp.GetBoxOutline.MaximumPoint + newvp.GetBoxOutline.MinimumPoint) / 2
                                            ' The width and height of the new viewport's box are
                                            ' used to keep its edges inside the sheet after the
                                            ' move.
                                            Dim curvpWidth As Double = newvp.GetBoxOutline.MaximumPoint.X - newvp.GetBoxOutline.MinimumPoint.X
                                            Dim curvpHeight As Double = newvp.GetBoxOutline.MaximumPoint.Y - newvp.GetBoxOutline.MinimumPoint.Y

                                            'inset from the right edge of the sheet
                                            Dim bufferX As Double = 0.6
                                            'inset from the bottom edge of the sheet
                                            Dim bufferY As Double = 0.2

                                            'move the viewport to the bottom right of the sheet
                                            Dim moveX As Double = newvpMaxX - curBBox.X - curvpWidth / 2 - bufferX
                                            ' The move puts the viewport's right edge 0.6 ft
                                            ' inside the sheet's right extent and its bottom edge
                                            ' 0.2 ft above the bottom. For example, with max X
                                            ' 2.75, min Y 0, a box centred at 0, width 1 and
                                            ' height 0.8, the move is (1.65, 0.6).
                                            Dim moveY As Double = newvpMinY - curBBox.Y + curvpHeight / 2 + bufferY
                                            Dim vpmove1 As New XYZ(moveX, moveY, 0)
                                            ' MoveElement shifts the new viewport by that vector.
                                            ' Its box then ends up in the bottom-right area of the
                                            ' sheet.
                                            ElementTransformUtils.MoveElement(MyDoc, newvp.Id, vpmove1)

                                            ' Only the first matching sheet gets the view. A view
                                            ' can be placed on one sheet, so the loop stops there.
                                            Exit For
                                        Else
                                        End If

                                    End If
                                Next

                            End If
                        End If
                    End If


                End If
                ' When no branch of the parameter search marked a match, the not-found message
                ' replaces any text gathered so far.
                If FamilyTypeSet = True Then
                Else
                    ActionErrorString = "Parameter matching criteria could not be found on one or more elements."
                End If
        End If

        ' An empty string means success. Any other value holds one or more messages, separated by
        ' line breaks, for the caller to show.
        Return ActionErrorString
    End Function


#End Region


End Class
