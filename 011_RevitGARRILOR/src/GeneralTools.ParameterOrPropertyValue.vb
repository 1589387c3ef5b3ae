' Resolves a requested parameter or pseudo-property name for a Revit element to a string value.
' GetParameterOrPropertyValue lower-cases the name and compares it with fixed keys and with
' localized built-in parameter labels. Matching keys are answered from the Revit API, from helper
' methods elsewhere in GeneralTools, or by calling itself again on a related room or space; any
' name that matches no key goes to GetParameterValuebyName. Most length and coordinate branches
' convert from internal feet through ConvertFeetToProjectUnits, using UnitsDoc when it is given
' and MyDoc otherwise. Branches that find nothing fall through to an empty string, while missing
' location points yield Nothing, and most Revit exceptions are caught and end in those same empty
' results.
Imports System.Collections
Imports System.DirectoryServices.AccountManagement
Imports System.Security.Principal
Imports System.Windows.Forms
Imports System.Security.Cryptography
Imports System.Drawing
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.ExternalService
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Mechanical
Imports System.DirectoryServices.ActiveDirectory
Imports Autodesk.Revit.DB.Events
Imports Autodesk.Revit.DB.Plumbing
Imports System.Runtime.CompilerServices ' General Tools
Partial Public Class GeneralTools

#Region "Shared Library"
    ' the following functions were moved here from the modFamFunctionsShared to eliminate AutoDesk Support Issue
    ' General Functions
    Public Function GetParameterOrPropertyValue(ByVal currentElement As Element, ByVal ParameterName As String, ByVal MyDoc As Document, ByVal InstanceTypeEither As String, ByVal UnitsDoc As Document) As String
        ' Both operands are evaluated because VB Or does not short-circuit, which is harmless here
        ' since Is Nothing cannot throw; either null input ends the lookup with an empty string
        ' before any Revit call is made.
        If currentElement Is Nothing Or ParameterName Is Nothing Then
            Return ""
        End If

        ' These labels are the built-in parameter names in the current Revit UI language, so
        ' callers may ask for Family, Type, Family and Type or Category either by the fixed
        ' English keys below or by the label a user sees on screen.
        Dim FamilyText As String = LabelUtils.GetLabelFor(BuiltInParameter.ELEM_FAMILY_PARAM)
        Dim TypeText As String = LabelUtils.GetLabelFor(BuiltInParameter.ELEM_TYPE_PARAM)
        Dim FamTypeText As String = LabelUtils.GetLabelFor(BuiltInParameter.ELEM_FAMILY_AND_TYPE_PARAM)
        Dim CategoryText As String = LabelUtils.GetLabelFor(BuiltInParameter.ELEM_CATEGORY_PARAM)
        ' Curve state is gathered up front for every CurveElement, whatever name was requested, so
        ' the centerpoint, radius and arclength branches can all read from one prebuilt string
        ' instead of querying the curve again.
        Dim bIsCurve As Boolean = False
        Dim strReturnCurveDetail As String = ""
        Dim crv As Curve = Nothing

        If TypeOf (currentElement) Is CurveElement Then
            Dim myCrv As CurveElement = TryCast(currentElement, CurveElement)
            If Not (myCrv Is Nothing) Then
                crv = myCrv.GeometryCurve
                ' GetCurveString is given literal placeholder tokens and False; its tab-delimited
                ' result is later read by field position, so its field order must stay in step
                ' with the indices 10 to 14 used in the curve branches below.
                strReturnCurveDetail = GetCurveString(crv, "[ID]", "[Family]", "[Type]", False, MyDoc)
            End If
            bIsCurve = True
        End If

        ' Comparisons are case-insensitive through ToLower, so "TYPE", "Element.Type" and the
        ' localized Type label all reach the same helper.
        If ParameterName.ToLower = "element.type" Or ParameterName.ToLower = "type" Or ParameterName.ToLower = TypeText.ToLower Then
            Return GetTypeStringFromElement(currentElement, MyDoc)
        ElseIf ParameterName.ToLower = "[category]->family-type" Then
            Return GetFamilyNameAndTypeString(currentElement, MyDoc)

        ElseIf bIsCurve = True And ParameterName.ToLower = "centerpoint.x" Then
            Dim s As String = ""
            ' Field 10 of the tab-delimited curve detail is what centerpoint.x returns; the next
            ' four branches take fields 11 to 14 in order. These keys only match for
            ' CurveElements, so for other elements they fall past here and end in
            ' GetParameterValuebyName.
            s = GetSpecificValueFromString(strReturnCurveDetail, 10, vbTab)
            Return s
        ElseIf bIsCurve = True And ParameterName.ToLower = "centerpoint.y" Then
            Dim s As String = ""
            s = GetSpecificValueFromString(strReturnCurveDetail, 11, vbTab)
            Return s
        ElseIf bIsCurve = True And ParameterName.ToLower = "centerpoint.z" Then
            Dim s As String = ""
            s = GetSpecificValueFromString(strReturnCurveDetail, 12, vbTab)
            Return s
        ElseIf bIsCurve = True And ParameterName.ToLower = "radius" Then
            Dim s As String = ""
            s = GetSpecificValueFromString(strReturnCurveDetail, 13, vbTab)
            Return s
        ElseIf bIsCurve = True And ParameterName.ToLower = "arclength" Then
            Dim s As String = ""
            s = GetSpecificValueFromString(strReturnCurveDetail, 14, vbTab)
            Return s

        ElseIf ParameterName.ToLower = "hostorientation" Then
            ' Starts as Horizontal, so any element that is not a FamilyInstance always reports
            ' Horizontal.
            Dim s As String = "Horizontal"
            Dim fi As FamilyInstance = TryCast(currentElement, FamilyInstance)
            If Not (fi Is Nothing) Then
                Dim v As XYZ = fi.FacingOrientation
                ' A facing vector whose X and Y are both below 0.0001 points along Z; for example
                ' facing (0,0,1) gives Vertical while (1,0,0) keeps Horizontal.
                If Math.Abs(v.X) < 0.0001 And Math.Abs(v.Y) < 0.0001 Then
                    s = "Vertical"
                End If
            End If
            Return s
        ElseIf ParameterName.ToLower = "locationtype" Then
            ' Classification tries a location point first, then a location curve, then
            ' class-specific fallbacks; the starting value POINT also survives when a
            ' LocationCurve holds a curve type not listed below.
            Dim s As String = "POINT"
            Dim locPoint As LocationPoint = TryCast(currentElement.Location, LocationPoint)
            If locPoint Is Nothing Then
                Dim locCurve As LocationCurve = TryCast(currentElement.Location, LocationCurve)
                If locCurve Is Nothing Then
                    'element is not a location point and not a location curve - try alternative
                    Dim fp As FabricationPart = TryCast(currentElement, FabricationPart)
                    If Not (fp Is Nothing) Then
                        s = "POINT"
                    Else
                        Dim SSI As Electrical.PanelScheduleSheetInstance = TryCast(currentElement, Electrical.PanelScheduleSheetInstance)
                        Dim SISI As ScheduleSheetInstance = TryCast(currentElement, ScheduleSheetInstance)
                        If Not (SSI Is Nothing) Then
                            s = "POINT"
                        ElseIf Not (SISI Is Nothing) Then
                            s = "POINT"
                        Else
                            Dim reg As FilledRegion = TryCast(currentElement, FilledRegion)
                            Dim flr As Floor = TryCast(currentElement, Floor)
                            Dim cei As Ceiling = TryCast(currentElement, Ceiling)
                            Dim rc As RevisionCloud = TryCast(currentElement, RevisionCloud)
                            If Not (reg Is Nothing) Then
                                s = "CURVELOOP"
                            ElseIf Not (rc Is Nothing) Then
                                s = "CURVELIST"
                            ElseIf Not (flr Is Nothing) Then
                                s = "CURVELIST"
                            ElseIf Not (cei Is Nothing) Then
                                s = "CEILING_EDITOR"
                            Else
                                s = "UNKNOWN"
                            End If
                        End If
                    End If
                    ' The ImportInstance check runs after the class chain, so it can turn UNKNOWN
                    ' into POINT when a total transform is available; an exception here leaves the
                    ' earlier result in place.
                    Try
                        Dim iii As ImportInstance = TryCast(currentElement, ImportInstance)
                        If Not (iii Is Nothing) Then
                            Dim t As Transform = iii.GetTotalTransform
                            If Not (t Is Nothing) Then
                                s = "POINT"
                            End If
                        End If
                    Catch ex As Exception
                        Dim t As String = ""
                    End Try
                Else
                    Dim tt As Curve = locCurve.Curve
                    If TypeOf (tt) Is Line Then
                        s = "LINE"
                    ElseIf TypeOf (tt) Is Arc Then
                        Dim arcCrv As Arc = TryCast(tt, Arc)
                        ' An unbound Arc is a full circle, so IsBound separates ARC from CIRCLE;
                        ' the ellipse branch below splits the same way into ELLIPTICAL ARC and
                        ' ELLIPSE.
                        If arcCrv.IsBound = True Then
                            s = "ARC"
                        Else
                            s = "CIRCLE"
                        End If
                    ElseIf TypeOf (tt) Is Ellipse Then
                        Dim ellCrv As Ellipse = TryCast(tt, Ellipse)
                        If ellCrv.IsBound = True Then
                            s = "ELLIPTICAL ARC"
                        Else
                            s = "ELLIPSE"
                        End If
                    ElseIf TypeOf (tt) Is NurbSpline Then
                        s = "NURB SPLINE"
                    ElseIf TypeOf (tt) Is HermiteSpline Then
                        s = "HERMITE SPLINE"
                    Else
                        'unbound curve alternative

                    End If
                End If
            Else
                s = "POINT"
            End If

            ' The checks from here on run after all the location logic and override it: a Viewport
            ' with a box center, a tag with a head position, a text note with a coordinate, or any
            ' Panel is reported as POINT whatever was found above.
            Dim vpView As Viewport = TryCast(currentElement, Viewport)
            If Not (vpView Is Nothing) Then
                If vpView.GetBoxCenter Is Nothing Then
                Else
                    s = "POINT"
                End If
            End If

            Dim myITag As IndependentTag = TryCast(currentElement, IndependentTag)
            If Not (myITag Is Nothing) Then
                If myITag.TagHeadPosition Is Nothing Then
                Else
                    s = "POINT"
                End If
            End If

            Dim myTxt As TextNote = TryCast(currentElement, TextNote)
            If Not (myTxt Is Nothing) Then
                If myTxt.Coord Is Nothing Then
                Else
                    s = "POINT"
                End If
            End If

            Dim EAPanel As Autodesk.Revit.DB.Panel = TryCast(currentElement, Autodesk.Revit.DB.Panel)
            If Not (EAPanel Is Nothing) Then
                s = "POINT"
            End If

            Return s


        ElseIf ParameterName.ToLower = "ownerview" Then
            Try
                ' The owner view is only reported for elements whose category name is exactly
                ' "View Reference"; a null category throws inside the inner Try and leaves the
                ' flag False, and every other element drops to the empty string at the end of the
                ' function.
                Dim CheckedOutAsView As Boolean = False
                Try
                    If currentElement.Category.Name.ToString = "View Reference" Then CheckedOutAsView = True
                Catch ex As Exception

                End Try
                If CheckedOutAsView = True Then
                    ' OwnerViewId is resolved in MyDoc, so the element has to belong to that
                    ' document for its owner view to be found; a missing view gives an empty
                    ' string.
                    Dim myView As Element = MyDoc.GetElement(currentElement.OwnerViewId)
                    If myView Is Nothing Then
                        Return ""
                    Else
                        Return myView.Name
                    End If
                End If
            Catch ex As Exception

            End Try

        ElseIf ParameterName.ToLower = "family" Or ParameterName.ToLower = FamilyText.ToLower Then
            Return GetFamilyStringFromElement(currentElement, MyDoc)
        ElseIf ParameterName.ToLower = "family and type" Or ParameterName.ToLower = FamTypeText.ToLower Then
            ' Joins the two helper results as "Family: Type"; for example family "Desk" and type
            ' "1525 x 762mm" give "Desk: 1525 x 762mm".
            Dim typ As String = GetTypeStringFromElement(currentElement, MyDoc)
            Dim fam As String = GetFamilyStringFromElement(currentElement, MyDoc)
            Return fam & ": " & typ
        ElseIf ParameterName.ToLower = "category" Or ParameterName.ToLower = CategoryText.ToLower() Then
            Return GetCategoryString(currentElement, MyDoc)
        ElseIf ParameterName.ToLower = "wall.width" Then
            ' Elements that are not walls return an empty string. Width is read in internal feet
            ' and converted with UnitsDoc when given, otherwise with MyDoc; if conversion throws,
            ' the unconverted feet value is returned as text instead.
            Dim s As String = ""
            Dim wallElem As Wall = TryCast(currentElement, Wall)
            If wallElem Is Nothing Then
            Else
                Dim dbl As Double = wallElem.Width
                Try
                    If Not (UnitsDoc Is Nothing) Then
                        dbl = ConvertFeetToProjectUnits(dbl, UnitsDoc)
                    Else
                        dbl = ConvertFeetToProjectUnits(dbl, MyDoc)
                    End If
                    ' The Double is turned into a String implicitly, so its formatting follows the
                    ' current culture's number rules.
                    s = dbl
                Catch ex As Exception
                    s = wallElem.Width.ToString
                End Try
            End If
            Return s

        ElseIf ParameterName.ToLower = "property.host" Then
            ' The host text differs by element kind: family instances return "HostClass: Name
            ' [Id]" at once, tags give the first tagged local element id in brackets, wall sweeps
            ' give a comma-separated list of host ids, and openings give the bare host id.
            Dim s As String = ""
            Dim fi As FamilyInstance = TryCast(currentElement, FamilyInstance)
            If Not (fi Is Nothing) Then
                If Not (fi.Host Is Nothing) Then
                    ' The namespace prefix is stripped from the runtime class name, so a Wall host
                    ' named "Generic" with id 123456 becomes "Wall: Generic [123456]".
                    Dim typ As String = fi.Host.GetType().ToString()
                    typ = typ.Replace("Autodesk.Revit.DB.", "")
                    s = typ & ": " & fi.Host.Name.ToString & " [" & fi.Host.Id.ToString & "]"
                Else
                    s = ""
                End If
                Return s
            End If

            Dim cIndependentTag As IndependentTag = TryCast(currentElement, IndependentTag)
            If Not (cIndependentTag Is Nothing) Then
                ' A HashSet has no index, so the ids are copied into a list to take the first one;
                ' with several tagged elements only one is reported, and which one depends on the
                ' set's enumeration order.
                Dim hs As HashSet(Of ElementId) = cIndependentTag.GetTaggedLocalElementIds()

                ' The tag branch does not return; it continues through the sweep and opening
                ' casts, which fail for a tag, so its value reaches the final Return unchanged.
                If hs.Count > 0 Then
                    Dim idList As List(Of ElementId) = New List(Of ElementId)
                    idList.AddRange(hs)

                    s = "[" + idList(0).ToString & "]"
                Else : s = ""
                End If

            End If

            Dim sweepElem As WallSweep = TryCast(currentElement, WallSweep)
            If Not (sweepElem Is Nothing) Then
                If Not (sweepElem.GetHostIds Is Nothing) Then
                    Dim i As Integer = 0
                    ' The counter separates the first id from the rest so the separator only goes
                    ' between items; host ids 101 and 205 give "101, 205".
                    For Each hostId As ElementId In sweepElem.GetHostIds
                        If i = 0 Then
                            s = hostId.ToString
                        Else
                            s = s & ", " & hostId.ToString
                        End If
                        i = i + 1
                    Next
                Else
                    s = ""
                End If
                Return s
            End If

            Dim openingElem As Opening = TryCast(currentElement, Opening)
            If Not (openingElem Is Nothing) Then
                If Not (openingElem.Host Is Nothing) Then
                    ' The opening branch returns only the host's id number, without the class name
                    ' and brackets used for family instances.
                    s = openingElem.Host.Id.ToString
                Else
                    s = ""
                End If
            End If
            Return s


        ElseIf ParameterName.ToLower() = "space.boundary" Then
            Dim s As String = ""

            ' Only Space elements are handled; other elements get the empty string from the end of
            ' the function. Default boundary options are used.
            Dim spaceElement As Space = TryCast(currentElement, Space)

            If Not (spaceElement Is Nothing) Then
                Dim boundaryOptions As SpatialElementBoundaryOptions = New SpatialElementBoundaryOptions()

                Dim swba As IList(Of IList(Of BoundarySegment)) = spaceElement.GetBoundarySegments(boundaryOptions)

                Dim count As Integer = 0

                ' The Return sits inside the outer loop, so only the first boundary loop is
                ' written out; a space with no loops falls through to the empty string at the end.
                For Each wla As IList(Of BoundarySegment) In swba
                    For Each bs As BoundarySegment In wla
                        Dim startPoint As New XYZ(bs.GetCurve.GetEndPoint(0).X, bs.GetCurve.GetEndPoint(0).Y, bs.GetCurve.GetEndPoint(0).Z)
                        Dim EndPoint As New XYZ(bs.GetCurve.GetEndPoint(1).X, bs.GetCurve.GetEndPoint(1).Y, bs.GetCurve.GetEndPoint(1).Z)

                        ' Segments in a loop run end to start, so the first segment writes both
                        ' its points and each later one appends only its end point; a square with
                        ' corners A, B, C, D yields "A;B;C;D;A", each point as "x,y,z" in
                        ' unconverted internal feet.
                        If count = 0 Then
                            s = startPoint.X.ToString & "," & startPoint.Y.ToString & "," & startPoint.Z.ToString & ";" & EndPoint.X.ToString & "," & EndPoint.Y.ToString & "," & EndPoint.Z.ToString
                        Else
                            s = s & ";" & EndPoint.X.ToString & "," & EndPoint.Y.ToString & "," & EndPoint.Z.ToString
                        End If

                        count = count + 1
                    Next
                    Return s
                Next


            End If


        ElseIf ParameterName.ToLower() = "property.text" Then
            Dim tx As TextNote = TryCast(currentElement, TextNote)

            If Not tx Is Nothing Then

                Dim s As String = tx.Text
                ' The two replacements first collapse CRLF to CR and then expand every CR to CRLF,
                ' so CR and CRLF breaks both end up as CRLF while lone LF characters stay as they
                ' are.
                s = s.Replace(vbCrLf, vbCr)
                s = s.Replace(vbCr, vbCrLf)
                ' Only one trailing LF is removed, and only when the text is longer than one
                ' character; for example "Line1\rLine2\r" becomes "Line1\r\nLine2\r\n" and then
                ' "Line1\r\nLine2\r".
                If Len(s) > 1 Then
                    If Microsoft.VisualBasic.Right(s, 1) = vbLf Then
                        s = Microsoft.VisualBasic.Left(s, Microsoft.VisualBasic.Len(s) - 1)
                    End If
                End If

                Return s
            Else
                Return ""
            End If

        ElseIf ParameterName.ToLower() = "location.endpointx" Then
            ' The element's own Document is passed for geometry while UnitsDoc goes in as the
            ' first argument; the "BottomLeft" anchor is passed the same way as in the location.x
            ' branches.
            Dim info As LocationInformation = GetLocationInfoFromElement(UnitsDoc, currentElement, currentElement.Document, Nothing, "BottomLeft")
            Dim myPt As XYZ = info.EndPoint

            ' Returning Nothing from a String function gives a null reference rather than "", so a
            ' missing end point can be told apart from an empty value.
            If myPt Is Nothing Then
                Return Nothing
            Else
                If Not UnitsDoc Is Nothing Then
                    ' The converted Double becomes a String implicitly on return, formatted by the
                    ' current culture.
                    Return ConvertFeetToProjectUnits(myPt.X, UnitsDoc)
                Else
                    Return ConvertFeetToProjectUnits(myPt.X, MyDoc)
                End If
            End If

        ElseIf ParameterName.ToLower() = "location.endpointy" Then
            ' Same steps as endpointx, reading the Y of the end point.
            Dim info As LocationInformation = GetLocationInfoFromElement(UnitsDoc, currentElement, currentElement.Document, Nothing, "BottomLeft")
            Dim myPt As XYZ = info.EndPoint

            If myPt Is Nothing Then
                Return Nothing
            Else
                If Not UnitsDoc Is Nothing Then
                    Return ConvertFeetToProjectUnits(myPt.Y, UnitsDoc)
                Else
                    Return ConvertFeetToProjectUnits(myPt.Y, MyDoc)
                End If
            End If
        ElseIf ParameterName.ToLower() = "location.endpointz" Then
            ' Same steps again for Z; all three end point keys call GetLocationInfoFromElement
            ' separately.
            Dim info As LocationInformation = GetLocationInfoFromElement(UnitsDoc, currentElement, currentElement.Document, Nothing, "BottomLeft")
            Dim myPt As XYZ = info.EndPoint

            If myPt Is Nothing Then
                Return Nothing
            Else
                If Not UnitsDoc Is Nothing Then
                    Return ConvertFeetToProjectUnits(myPt.Z, UnitsDoc)
                Else
                    Return ConvertFeetToProjectUnits(myPt.Z, MyDoc)
                End If
            End If


        ElseIf ParameterName.ToLower.StartsWith("room: ") Then
            'we are calling a Room property (either by Id or by Location
            Dim RmValueFoundUsingID As Boolean = False
            ' The room is found in two stages: first the element's own Room property, then, only
            ' if that gave nothing, a search by location across the host and its linked documents.
            Dim EleRoom As Architecture.Room = Nothing
            Dim myLocXYZ As XYZ = Nothing

            ' Only FamilyInstance and Space elements try the direct Room property;
            ' RmValueFoundUsingID is set only when that read succeeds, and every other element
            ' leaves EleRoom Nothing so the branch ends with an empty string.
            Dim fi As FamilyInstance = TryCast(currentElement, FamilyInstance)
            If Not (fi Is Nothing) Then
                Try
                    EleRoom = fi.Room
                    RmValueFoundUsingID = True
                Catch ex As Exception
                    Dim a As String = ""
                End Try
            Else
                '20210209
                'added support for getting property from Room by Space ID or Space Location
                Dim sp As Mechanical.Space = TryCast(currentElement, Mechanical.Space)
                If Not (sp Is Nothing) Then
                    Try
                        EleRoom = sp.Room
                        RmValueFoundUsingID = True
                    Catch ex As Exception
                        Dim a As String = ""
                    End Try

                End If
            End If

            ' The location search runs only when the direct read worked but returned no room; if
            ' the read threw, the flag stays False and no search is made.
            If EleRoom Is Nothing And RmValueFoundUsingID = True Then
                'use room id to find parameter as it exists on a parent or cloned family instance
                'if the Space/Room is no longer there then we have to check the location instead
                Dim locPoint As LocationPoint = TryCast(currentElement.Location, LocationPoint)
                If locPoint Is Nothing Then
                    Dim locCurve As LocationCurve = TryCast(currentElement.Location, LocationCurve)
                    If locCurve Is Nothing Then

                    Else
                        ' For curve-located elements the curve's start point is the probe point;
                        ' elements with neither location kind leave myLocXYZ Nothing and skip the
                        ' search.
                        myLocXYZ = New XYZ(locCurve.Curve.GetEndPoint(0).X, locCurve.Curve.GetEndPoint(0).Y, locCurve.Curve.GetEndPoint(0).Z)
                    End If
                Else
                    myLocXYZ = New XYZ(locPoint.Point.X, locPoint.Point.Y, locPoint.Point.Z)
                End If


                If Not (myLocXYZ Is Nothing) Then
                    '20210219
                    'this section finds the room based off of location
                    'should handle nested families and cloned families
                    Dim setDocs As DocumentSet = New DocumentSet()
                    ' The empty DocumentSet created above is replaced by the linked documents of
                    ' MyDoc, which are looped over twice below.
                    setDocs = GetLinkedDocuments(MyDoc)

                    Dim listDocs As List(Of DocumentWithRooomSpaceLists) = New List(Of DocumentWithRooomSpaceLists)
                    listDocs.Clear()

                    ' The host document goes first in listDocs with a zero offset; each linked
                    ' document follows with its rooms, spaces and phases, so GetRoomFromXYZ
                    ' receives every model in one list.
                    Dim clsMainData As GARRILOR.GeneralTools.DocumentWithRooomSpaceLists = New GARRILOR.GeneralTools.DocumentWithRooomSpaceLists()
                    clsMainData.DocumentElement = MyDoc
                    clsMainData.DocumentCentralPath = GetDocCentralName(MyDoc)
                    clsMainData.DocumentTransform = XYZ.Zero
                    clsMainData.ListOfRooms = ReturnElementCollectionFromCategory(BuiltInCategory.OST_Rooms, MyDoc)
                    clsMainData.ListOfSpaces = ReturnElementCollectionFromCategory(BuiltInCategory.OST_MEPSpaces, MyDoc)
                    Dim cPhase As FilteredElementCollector = New Autodesk.Revit.DB.FilteredElementCollector(MyDoc)
                    clsMainData.ListOfPhases = cPhase.OfClass(GetType(Phase)).ToElements()
                    listDocs.Add(clsMainData)

                    For Each d As Document In setDocs

                        Dim clsData As GARRILOR.GeneralTools.DocumentWithRooomSpaceLists = New GARRILOR.GeneralTools.DocumentWithRooomSpaceLists()

                        clsData.DocumentElement = d
                        clsData.DocumentCentralPath = GetDocCentralName(d)
                        clsData.ListOfRooms = ReturnElementCollectionFromCategory(BuiltInCategory.OST_Rooms, d)
                        clsData.ListOfSpaces = ReturnElementCollectionFromCategory(BuiltInCategory.OST_MEPSpaces, d)
                        'collect phase
                        Dim cPhase2 As FilteredElementCollector = New Autodesk.Revit.DB.FilteredElementCollector(d)
                        clsData.ListOfPhases = cPhase2.OfClass(GetType(Phase)).ToElements()
                        'find rvt link

                        Dim cRvt As FilteredElementCollector = New Autodesk.Revit.DB.FilteredElementCollector(MyDoc)
                        ' For each linked document every RevitLinkInstance in MyDoc is scanned,
                        ' and the first whose link document equals d supplies the transform; with
                        ' several placements of the same link only the first found is used.
                        Dim clsRvtLinks As IList(Of Element) = cRvt.OfCategory(BuiltInCategory.OST_RvtLinks).OfClass(GetType(RevitLinkInstance)).ToElements()
                        Dim myTransform As Autodesk.Revit.DB.Transform = Nothing


                        For Each RvtElem As Element In clsRvtLinks
                            Try
                                Dim RvtInstance As Autodesk.Revit.DB.RevitLinkInstance = TryCast(RvtElem, RevitLinkInstance)
                                If Not RvtInstance Is Nothing Then
                                    If d.Equals(RvtInstance.GetLinkDocument()) Then
                                        myTransform = RvtInstance.GetTotalTransform()
                                        Exit For
                                    End If
                                End If
                            Catch ex As Exception

                            End Try
                        Next

                        If Not myTransform Is Nothing Then
                            ' Only the origin of the link transform is stored as an XYZ offset, so
                            ' any rotation of the link is not carried in DocumentTransform; a link
                            ' with no matching instance gets a zero offset.
                            clsData.DocumentTransform = New XYZ(myTransform.Origin.X, myTransform.Origin.Y, myTransform.Origin.Z)
                        Else
                            clsData.DocumentTransform = XYZ.Zero
                        End If

                        listDocs.Add(clsData)
                    Next
                    ' The probe point, the document list and the element itself are passed to
                    ' GetRoomFromXYZ; a Nothing result starts the space-only fallback below.
                    EleRoom = GetRoomFromXYZ(myLocXYZ, listDocs, currentElement)

                    ' This fallback applies only to spaces. The element point is mapped into each
                    ' link's coordinates through the inverse of the link transform. A room is then
                    ' matched when it contains that point. There is no early exit, so the last
                    ' matching room wins.
                    If EleRoom Is Nothing Then
                        '20210412
                        'family is in linked models and we are dealing with a Space
                        '(we are not checking to see if it is a model family that is loaded in the linked model and we are looking at its flattened instances in the project)
                        Dim spA As Mechanical.Space = TryCast(currentElement, Mechanical.Space)
                        If Not (spA Is Nothing) Then
                            For Each d As Document In setDocs
                                Dim cRvtA As FilteredElementCollector = New Autodesk.Revit.DB.FilteredElementCollector(MyDoc)
                                Dim clsRvtLinksA As IList(Of Element) = cRvtA.OfCategory(BuiltInCategory.OST_RvtLinks).OfClass(GetType(RevitLinkInstance)).ToElements()
                                Dim myTransformA As Autodesk.Revit.DB.Transform = Nothing

                                For Each RvtElem As Element In clsRvtLinksA
                                    Try
                                        Dim RvtInstance As Autodesk.Revit.DB.RevitLinkInstance = TryCast(RvtElem, RevitLinkInstance)
                                        If Not RvtInstance Is Nothing Then
                                            If d.Equals(RvtInstance.GetLinkDocument()) Then
                                                myTransformA = RvtInstance.GetTotalTransform()
                                                Exit For
                                            End If
                                        End If
                                    Catch ex As Exception

                                    End Try
                                Next

                                Dim myLocXYZA As XYZ = Nothing
                                If Not myTransformA Is Nothing And Not myLocXYZ Is Nothing Then
                                    ' For a link placed with a pure shift of (100,0,0), host point
                                    ' (110,5,0) becomes (10,5,0) in the link's own coordinates.
                                    myLocXYZA = myTransformA.Inverse.OfPoint(myLocXYZ)
                                End If

                                If Not (myLocXYZA Is Nothing) Then
                                    'use myLocXYZA to find room in project... NOT LINKED MODEL

                                    Dim clrms As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_Rooms, d)
                                    ' These are the rooms of the linked document d; a failure on
                                    ' any one room, such as a missing location point or a non-Room
                                    ' element, is swallowed and that room is skipped.
                                    For Each clrm As Element In clrms

                                        Try
                                            Dim rmA As Architecture.Room = TryCast(clrm, Architecture.Room)

                                            Dim ptA As LocationPoint = TryCast(clrm.Location, LocationPoint)
                                            Dim myLocXYZB As XYZ = New XYZ(ptA.Point.X, ptA.Point.Y, ptA.Point.Z)
                                            If rmA.IsPointInRoom(myLocXYZA) Then
                                                EleRoom = rmA
                                            End If
                                        Catch ex As Exception

                                        End Try

                                    Next
                                End If
                            Next
                        End If
                    End If
                End If
            End If

            If Not (EleRoom Is Nothing) Then
                ' The prefix is cut by length from the original name, so the rest keeps its
                ' casing: "Room: Number" asks the room for "Number". The call runs against the
                ' room's own document, which may be a link, while UnitsDoc passes through
                ' unchanged.
                Dim PropToMine As String = ParameterName.Substring("Room: ".Length)
                Return GetParameterOrPropertyValue(EleRoom, PropToMine, EleRoom.Document, InstanceTypeEither, UnitsDoc)
            End If

        ElseIf ParameterName.ToLower.StartsWith("space: ") Then
            'we are calling a mechanical Space property (by Id)
            Dim fi As FamilyInstance = TryCast(currentElement, FamilyInstance)
            If Not (fi Is Nothing) Then
                Try
                    ' Only family instances are handled; an element with no space, or a failing
                    ' read, ends with the empty string.
                    Dim eleSpace As Mechanical.Space = fi.Space
                    If Not (eleSpace Is Nothing) Then
                        ' Unlike the room branch, the remaining name is lower-cased and every
                        ' "space: " occurrence is removed, and the space is fetched again from
                        ' MyDoc by its Id before the recursive call.
                        Dim propToMine As String = ParameterName.ToLower().Replace("space: ", "")

                        Return GetParameterOrPropertyValue(MyDoc.GetElement(eleSpace.Id), propToMine, MyDoc, InstanceTypeEither, UnitsDoc)
                    Else

                        'we do not have a way thru Space ID to find the Space value at this time as  the code is structured so we will not find the value.
                        'if the Space no longer exists then we will not find the parameter with this code.
                        'we will have to use the room relative to the placed model relative to the global Origin

                    End If
                Catch ex As Exception

                End Try

            End If
        ElseIf ParameterName.ToLower() = "element.pinned" Then
            ' Pinned is returned as "1" or "0"; if reading it throws, the empty string is
            ' returned.
            Dim s As String = ""
            Try
                If currentElement.Pinned = True Then
                    s = "1"
                Else
                    s = "0"
                End If
            Catch ex As Exception

            End Try

            Return s
        ElseIf ParameterName.ToLower() = "location.x" Or ParameterName.ToLower() = "sharedcoordinates.x" Then
            ' These keys use the start point of the location info, while the endpoint keys above
            ' use its end point.
            Dim myInfo As LocationInformation = GetLocationInfoFromElement(UnitsDoc, currentElement, currentElement.Document, Nothing, "BottomLeft")
            Dim myPt As XYZ = myInfo.StartPoint
            If myPt Is Nothing Then
                Return Nothing
            Else
                ' For shared coordinates the point is mapped through the inverse of the active
                ' ProjectLocation's total transform before unit conversion; plain location keys
                ' skip this and stay in internal project coordinates.
                If ParameterName.ToLower.Contains("sharedcoordinates") Then
                    Dim projLoc As ProjectLocation = MyDoc.ActiveProjectLocation
                    Dim ProjLocTrans As Transform = projLoc.GetTotalTransform.Inverse
                    myPt = ProjLocTrans.OfPoint(myPt)
                End If

                If Not UnitsDoc Is Nothing Then
                    Return ConvertFeetToProjectUnits(myPt.X, UnitsDoc)
                Else
                    Return ConvertFeetToProjectUnits(myPt.X, MyDoc)
                End If
            End If

        ElseIf ParameterName.ToLower() = "location.y" Or ParameterName.ToLower() = "sharedcoordinates.y" Then
            Dim myInfo As LocationInformation = GetLocationInfoFromElement(UnitsDoc, currentElement, currentElement.Document, Nothing, "BottomLeft")
            Dim myPt As XYZ = myInfo.StartPoint
            If myPt Is Nothing Then
                Return Nothing
            Else
                If ParameterName.ToLower.Contains("sharedcoordinates") Then
                    Dim projLoc As ProjectLocation = MyDoc.ActiveProjectLocation
                    Dim ProjLocTrans As Transform = projLoc.GetTotalTransform.Inverse
                    myPt = ProjLocTrans.OfPoint(myPt)
                End If

                If Not UnitsDoc Is Nothing Then
                    Return ConvertFeetToProjectUnits(myPt.Y, UnitsDoc)
                Else
                    Return ConvertFeetToProjectUnits(myPt.Y, MyDoc)
                End If
            End If
        ElseIf ParameterName.ToLower() = "location.z" Or ParameterName.ToLower() = "sharedcoordinates.z" Then
            Dim myInfo As LocationInformation = GetLocationInfoFromElement(UnitsDoc, currentElement, currentElement.Document, Nothing, "BottomLeft")
            Dim myPt As XYZ = myInfo.StartPoint
            If myPt Is Nothing Then
                Return Nothing
            Else
                If ParameterName.ToLower.Contains("sharedcoordinates") Then
                    Dim projLoc As ProjectLocation = MyDoc.ActiveProjectLocation
                    Dim ProjLocTrans As Transform = projLoc.GetTotalTransform.Inverse
                    myPt = ProjLocTrans.OfPoint(myPt)
                End If

                If Not UnitsDoc Is Nothing Then
                    Return ConvertFeetToProjectUnits(myPt.Z, UnitsDoc)
                Else
                    Return ConvertFeetToProjectUnits(myPt.Z, MyDoc)
                End If
            End If
        ElseIf ParameterName.ToLower = "geometry.center.x" Then
            Dim ptCenter As XYZ = New XYZ()
            ' The geometric center comes from GetCenterOfObjectGeometry using MyDoc, then one axis
            ' is converted; the other two geometry.center keys repeat this with Y and Z.
            ptCenter = GetCenterOfObjectGeometry(currentElement, MyDoc)
            If Not (UnitsDoc Is Nothing) Then
                Return ConvertFeetToProjectUnits(ptCenter.X, UnitsDoc)
            Else
                Return ConvertFeetToProjectUnits(ptCenter.X, MyDoc)
            End If
        ElseIf ParameterName.ToLower = "geometry.center.y" Then
            Dim ptCenter As XYZ = New XYZ()
            ptCenter = GetCenterOfObjectGeometry(currentElement, MyDoc)
            If Not (UnitsDoc Is Nothing) Then
                Return ConvertFeetToProjectUnits(ptCenter.Y, UnitsDoc)
            Else
                Return ConvertFeetToProjectUnits(ptCenter.Y, MyDoc)
            End If
        ElseIf ParameterName.ToLower = "geometry.center.z" Then
            Dim ptCenter As XYZ = New XYZ()
            ptCenter = GetCenterOfObjectGeometry(currentElement, MyDoc)
            If Not (UnitsDoc Is Nothing) Then
                Return ConvertFeetToProjectUnits(ptCenter.Z, UnitsDoc)
            Else
                Return ConvertFeetToProjectUnits(ptCenter.Z, MyDoc)
            End If
        ElseIf ParameterName.ToLower() = "project.filepath" Then
            Dim sFile As String = ""
            ' A workshared document with a central model reports the user-visible central path;
            ' any other document reports its own file path.
            If currentElement.Document.IsWorkshared = True Then
                If Not currentElement.Document.GetWorksharingCentralModelPath Is Nothing Then
                    sFile = ModelPathUtils.ConvertModelPathToUserVisiblePath(currentElement.Document.GetWorksharingCentralModelPath())
                End If
            End If
            ' VB compares a String equal to Nothing when it is empty, so an empty central path
            ' also falls back to PathName, which is itself empty for a document never saved.
            If sFile = Nothing Then
                sFile = currentElement.Document.PathName
            End If
            Return sFile
            '***********************************************
        ElseIf ParameterName.ToLower() = "property.isworkplaneflipped" Then
            Dim fi As FamilyInstance = TryCast(currentElement, FamilyInstance)
            If Not (fi Is Nothing) Then
                ' Returns "" when the work plane cannot be flipped, so "0" always means a
                ' flippable instance that is not flipped; non-instances fall to the final empty
                ' string.
                If fi.CanFlipWorkPlane Then
                    If fi.IsWorkPlaneFlipped Then
                        Return "1"
                    Else
                        Return "0"
                    End If
                Else
                    Return ""
                End If
            End If

        ElseIf ParameterName.ToLower() = "property.mirrored" Then
            Dim fi As FamilyInstance = TryCast(currentElement, FamilyInstance)
            If Not (fi Is Nothing) Then
                ' Mirrored gives "1" or "0"; other elements fall through to the empty string.
                If fi.Mirrored Then
                    Return "1"
                Else
                    Return "0"
                End If
            End If
            '***********************************************
        ElseIf ParameterName.ToLower() = "view.visualstyle" Then
            ' ViewPlan, View3D, ViewSection and then any View are tried in turn with the same
            ' mapping: HLR becomes Hidden Line, RealisticWithEdges Realistic, ShadingWithEdges
            ' Shaded, FlatColors Consistent Colors, and other styles such as Wireframe return the
            ' enum name; non-views give "".
            Dim vp As ViewPlan = TryCast(currentElement, ViewPlan)
            Dim s As String = ""
            If Not (vp Is Nothing) Then
                If vp.DisplayStyle.ToString = "HLR" Then
                    s = "Hidden Line"
                ElseIf vp.DisplayStyle.ToString = "RealisticWithEdges" Then
                    s = "Realistic"
                ElseIf vp.DisplayStyle.ToString = "ShadingWithEdges" Then
                    s = "Shaded"
                ElseIf vp.DisplayStyle.ToString = "FlatColors" Then
                    s = "Consistent Colors"
                Else
                    s = vp.DisplayStyle.ToString
                End If
            Else
                Dim v3 As View3D = TryCast(currentElement, View3D)
                If Not (v3 Is Nothing) Then
                    If v3.DisplayStyle.ToString = "HLR" Then
                        s = "Hidden Line"
                    ElseIf v3.DisplayStyle.ToString = "RealisticWithEdges" Then
                        s = "Realistic"
                    ElseIf v3.DisplayStyle.ToString = "ShadingWithEdges" Then
                        s = "Shaded"
                    ElseIf v3.DisplayStyle.ToString = "FlatColors" Then
                        s = "Consistent Colors"
                    Else
                        s = v3.DisplayStyle.ToString
                    End If
                Else
                    Dim vs As ViewSection = TryCast(currentElement, ViewSection)
                    If Not (vs Is Nothing) Then
                        If vs.DisplayStyle.ToString = "HLR" Then
                            s = "Hidden Line"
                        ElseIf vs.DisplayStyle.ToString = "RealisticWithEdges" Then
                            s = "Realistic"
                        ElseIf vs.DisplayStyle.ToString = "ShadingWithEdges" Then
                            s = "Shaded"
                        ElseIf vs.DisplayStyle.ToString = "FlatColors" Then
                            s = "Consistent Colors"
                        Else
                            s = vs.DisplayStyle.ToString
                        End If
                    Else
                        Dim vi As Autodesk.Revit.DB.View = TryCast(currentElement, Autodesk.Revit.DB.View)
                        If Not (vi Is Nothing) Then
                            If vi.DisplayStyle.ToString = "HLR" Then
                                s = "Hidden Line"
                            ElseIf vi.DisplayStyle.ToString = "RealisticWithEdges" Then
                                s = "Realistic"
                            ElseIf vi.DisplayStyle.ToString = "ShadingWithEdges" Then
                                s = "Shaded"
                            ElseIf vi.DisplayStyle.ToString = "FlatColors" Then
                                s = "Consistent Colors"
                            Else
                                s = vi.DisplayStyle.ToString
                            End If
                        Else

                        End If
                    End If
                End If
            End If
            Try

            Catch ex As Exception
                Dim t As String = ""
            End Try

            Return s
            '***********************************************
        ElseIf ParameterName.ToLower() = "worksharing.createdby" Then
            Try
                ' Each worksharing key reads one field of the tooltip info for this element in
                ' MyDoc; if the call throws, the branch falls through to the empty string.
                Dim wtip As WorksharingTooltipInfo = WorksharingUtils.GetWorksharingTooltipInfo(MyDoc, currentElement.Id)
                Return wtip.Creator
            Catch ex As Exception

            End Try
        ElseIf ParameterName.ToLower() = "worksharing.currentowner" Then
            Try
                Dim wtip As WorksharingTooltipInfo = WorksharingUtils.GetWorksharingTooltipInfo(MyDoc, currentElement.Id)
                Return wtip.Owner
            Catch ex As Exception

            End Try
        ElseIf ParameterName.ToLower() = "worksharing.lastupdateincentralby" Then
            Try
                Dim wtip As WorksharingTooltipInfo = WorksharingUtils.GetWorksharingTooltipInfo(MyDoc, currentElement.Id)
                Return wtip.LastChangedBy
            Catch ex As Exception

            End Try
            '***********************************************
        ElseIf ParameterName = "Electrical Connector Circuits" Then
            'if Electrical Connector
            Dim sPanelList As String = ""
            ' This key and the two circuit keys below are compared with exact case, unlike the
            ' lower-cased keys above.
            Try
                Dim fi As FamilyInstance = TryCast(currentElement, FamilyInstance)
                If Not fi Is Nothing Then
                    Dim fiMEP = fi.MEPModel
                    If Not fiMEP Is Nothing Then
                        Dim EleType As ElementType = MyDoc.GetElement(fi.GetTypeId)
                        Dim EleTypeParams As ParameterSet = EleType.Parameters
                        Dim clsPanels As HashSet(Of ElectricalSystem) = fiMEP.GetElectricalSystems()
                        Dim ElecSys As ElectricalSystem
                        Dim CircuitPanelList As List(Of String) = New List(Of String)

                        ' An empty result is returned when the instance reports no electrical
                        ' system set.
                        If clsPanels Is Nothing Then
                            Return ""
                        End If
                        For Each ElecSys In clsPanels
                            ' Systems whose PanelName equals this element's own Name are skipped;
                            ' every other system becomes a "Panel-Circuit" entry.
                            If ElecSys.PanelName <> currentElement.Name Then
                                CircuitPanelList.Add(ElecSys.PanelName & "-" & ElecSys.CircuitNumber)
                            End If

                        Next
                        ' A single entry is returned bare, while several are bracketed and joined
                        ' by spaces: one circuit gives "LP1-3", two give "[LP1-3] [LP2-5]".
                        For Each cpl As String In CircuitPanelList
                            If sPanelList = "" Then
                                If CircuitPanelList.Count > 1 Then
                                    sPanelList = "[" & cpl & "]"
                                Else
                                    sPanelList = cpl
                                End If

                            Else
                                sPanelList = sPanelList & " [" & cpl & "]"
                            End If
                        Next
                    End If
                    ' Reached for any family instance, so one without an MEP model returns the
                    ' empty string.
                    Return sPanelList
                End If
            Catch ex As Exception

            End Try
        ElseIf ParameterName = "Circuit." & LabelUtils.GetLabelFor(BuiltInParameter.RBS_ELEC_CIRCUIT_PATH_OFFSET_PARAM) Then
            ' The key is "Circuit." followed by the localized path offset label. The offset is
            ' always converted with MyDoc here, ignoring UnitsDoc, and assigned to a String
            ' implicitly.
            Dim critFeetFormat As String = ""
            Try
                Dim eleSys = TryCast(currentElement, Electrical.ElectricalSystem)
                If Not (eleSys Is Nothing) Then
                    Dim v As Double = eleSys.PathOffset
                    v = ConvertFeetToProjectUnits(eleSys.PathOffset, MyDoc)
                    critFeetFormat = v
                    Return critFeetFormat
                End If
            Catch ex As Exception
                Dim a As String = ""
            End Try
        ElseIf ParameterName = "Circuit." & LabelUtils.GetLabelFor(BuiltInParameter.RBS_ELEC_CIRCUIT_PATH_MODE_PARAM) Then
            Dim strPathType As String = ""
            Try
                Dim eleSys = TryCast(currentElement, Electrical.ElectricalSystem)
                If Not eleSys Is Nothing Then
                    ' The path mode is returned as its enum name; non-systems fall through to the
                    ' empty string.
                    strPathType = eleSys.CircuitPathMode.ToString
                    Return strPathType
                End If
            Catch ex As Exception
                Dim a As String = ""
            End Try
        ElseIf ParameterName.ToLower() = "guid" Then
            Try
                ' The unique id text is returned; if reading it throws, the branch falls through
                ' to the empty string.
                Return currentElement.UniqueId.ToString
            Catch ex As Exception
                'For some weird reason we get a Null Exception when trying to get value
                'for a parameter that does not have a value
            End Try

        ElseIf ParameterName.ToLower() = "elementid" Then
            ' The numeric element id is returned as plain integer text.
            Return currentElement.Id.IntegerValue.ToString
        ElseIf ParameterName.ToLower() = "rotation.degrees" Then

            Dim famInst As FamilyInstance = TryCast(currentElement, FamilyInstance)
            If Not (famInst Is Nothing) Then
                Dim ptFacing As New XYZ
                ptFacing = famInst.FacingOrientation
                Dim ptHand As New XYZ
                ptHand = famInst.HandOrientation

                ' When facing points along Z, the hand vector is turned by -90 degrees about Z,
                ' (x,y) to (y,-x), so hand (1,0,0) becomes (0,-1,0); it is then negated once if
                ' the work plane is flipped and again if facing is flipped, so both flips together
                ' cancel.
                If Math.Abs(ptFacing.X) < 0.0001 And Math.Abs(ptFacing.Y) < 0.0001 Then
                    '*************************************
                    ptHand = New XYZ(ptHand.Y, -ptHand.X, ptHand.Z)
                    ptFacing = New XYZ(ptHand.Y, -ptHand.X, ptHand.Z)
                    If famInst.CanFlipWorkPlane Then
                        If famInst.IsWorkPlaneFlipped Then
                            ptHand = New XYZ(-ptHand.X, -ptHand.Y, ptHand.Z)
                            ptFacing = New XYZ(-ptHand.X, -ptHand.Y, ptHand.Z)
                        End If
                    End If
                    Try
                        If famInst.FacingFlipped Then
                            ptHand = New XYZ(-ptHand.X, -ptHand.Y, ptHand.Z)
                            ptFacing = New XYZ(-ptHand.X, -ptHand.Y, ptHand.Z)
                        End If
                    Catch ex As Exception
                        Dim a As String = ""
                    End Try
                    '************************************************
                End If

                ' Atan2 of the hand vector gives the angle from +X, from -180 to 180 degrees; hand
                ' (0,1,0) gives 90 and (-1,0,0) gives 180, rounded to three decimals and returned
                ' as implicit text.
                Dim theta As Double = Math.Atan2(ptHand.Y, ptHand.X)
                Return Math.Round(theta * 180 / Math.PI, 3)
            Else 'need to get rotation based on curve based location
                ' Other elements use the direction from the start to the end of a bound location
                ' curve, so (0,0,0) to (3,3,0) gives 45; unbound curves and elements without a
                ' location curve return the empty string.
                Dim LCurve As LocationCurve = TryCast(currentElement.Location, LocationCurve)
                If Not LCurve Is Nothing Then
                    Dim crveCrv As Curve = LCurve.Curve
                    If (crveCrv.IsBound = True) Then
                        Dim v As XYZ = LCurve.Curve.GetEndPoint(1)
                        If Not v Is Nothing Then
                            Dim theta As Double = Math.Atan2(LCurve.Curve.GetEndPoint(1).Y - LCurve.Curve.GetEndPoint(0).Y, LCurve.Curve.GetEndPoint(1).X - LCurve.Curve.GetEndPoint(0).X)
                            Return Math.Round(theta * 180 / Math.PI, 3)
                        End If
                    Else
                        Dim t As New XYZ
                    End If
                End If
            End If

        Else
            ' Any name not matched above goes to GetParameterValuebyName; apart from the recursive
            ' calls this is the only place InstanceTypeEither is used.
            Return GetParameterValuebyName(currentElement, ParameterName, MyDoc, InstanceTypeEither)
        End If
        ' Shared fallthrough for every branch above that found no value without returning.
        Return ""
    End Function

#End Region
End Class
