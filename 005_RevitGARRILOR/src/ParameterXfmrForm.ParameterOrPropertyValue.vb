' Turns a requested parameter or pseudo-property name into a text value for one Revit element, as
' part of a Windows Forms form class. The single function first gets the localized labels used for
' the type, family and category names and, for curve elements, a tab-separated curve summary. It
' then dispatches on the name, with separate branches for curve and location values, geometry,
' text, tags, hosts, worksharing, electrical data and revision data. Names starting with "To Room:
' ", "From Room: ", "Room: " or "Space: " find a related room or space and call the function again
' on it with the rest of the name. Several branches read form controls or shared form state such
' as ListofDocumentsWithRooomSpaceLists and GlobalSheetElementResult, some write TypeName,
' FamilyName, ExportGeometryFile or GeometryExportList, and names that no branch claims go to
' GetParameterValuebyName.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit
Partial Public Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the value of one named parameter or pseudo-property of currentElement as text. MyDoc
    ''' is used for lookups by id, form-driven searches and shared coordinates. InstanceTypeEither
    ''' and AddApostropheToNumberStringStartingWithZero are not read here; they are handed unchanged
    ''' to GetParameterValuebyName and to the recursive calls for related rooms and spaces, except
    ''' that the "Room: " branch forces the apostrophe flag to True. Branches that find nothing fall
    ''' through to the final empty string, while some location branches return Nothing instead.
    ''' </summary>
    Public Function GetParameterOrPropertyValue(ByVal currentElement As Element, ByVal ParameterName As String, ByVal MyDoc As Document, ByVal InstanceTypeEither As String, ByVal AddApostropheToNumberStringStartingWithZero As Boolean) As String
        ' These four labels come from LabelUtils in the running Revit language, so the dispatch
        ' below accepts either the English literal or the localized label, and a user whose type
        ' parameter has a translated label still reaches the type branch. level1name is the label
        ' of the built-in parameter obtained by casting the integer, and the family branch accepts
        ' it as an alternative to "family".
        Dim level1name As String = LabelUtils.GetLabelFor(CType(-1001336, BuiltInParameter))
        Dim typelabel As String = LabelUtils.GetLabelFor(BuiltInParameter.ELEM_TYPE_PARAM)
        Dim famandtypelabel As String = LabelUtils.GetLabelFor(BuiltInParameter.ELEM_FAMILY_AND_TYPE_PARAM)
        Dim categorylabel As String = LabelUtils.GetLabelFor(BuiltInParameter.ELEM_CATEGORY_PARAM)
        Dim ifCurveGetCurveData As Boolean = False 'to be used to test whether the element is a curve, in which case the curve data will be derived in order to match 'curve data if the element is in fact a curve
        Dim ElemCurveDataString As String = ""
        Dim elemCurve As Autodesk.Revit.DB.Curve = Nothing
        ' Only CurveElement instances get a curve summary, and the flag set here gates the
        ' centerpoint, radius and arclength branches. For every other element those five names
        ' skip those branches and, unless a later branch matches, reach the generic parameter
        ' lookup at the end.
        If TypeOf currentElement Is CurveElement Then 'get the geometry curve info for comparison by 'curve data later on
            Dim curveELem As Autodesk.Revit.DB.CurveElement = TryCast(currentElement, Autodesk.Revit.DB.CurveElement)
            If curveELem IsNot Nothing Then
                elemCurve = curveELem.GeometryCurve
                ' The curve summary is built from the geometry curve with placeholder text for the
                ' id, family and type fields. The branches below pick fields 10 to 14 out of it by
                ' splitting on tabs, so the field order GetCurveString produces must stay in step
                ' with those indexes.
                ElemCurveDataString = GetCurveString(elemCurve, "[ID]", "[Family]", "[Type]", False)
            End If
            ifCurveGetCurveData = True
        End If
        ' The first Case compares exactly, so "Type" matches but "type" does not. The Case Else
        ' chain compares mostly on the lowercased name and takes the first branch that matches, so
        ' a name claimed by an earlier branch never reaches a later one or the generic lookup.
        Select Case ParameterName
            Case "Type", typelabel
                ' Besides returning the type name, this stores it in the form's TypeName field,
                ' which the family-and-type branch also writes. Code reading TypeName afterwards
                ' sees the value from the most recent call through either branch.
                Dim TypeString As String = GetTypeStringFromElement(currentElement, MyDoc)
                TypeName = TypeString
                Return TypeString
            Case Else
                ' Field 10 of the curve string is returned as it is, with no unit conversion here.
                ' A name such as "CenterPoint.X" matches because the comparison uses the
                ' lowercased name.
                If ifCurveGetCurveData = True And ParameterName.ToLower = "centerpoint.x" Then
                    Dim CenterPointX As String = ""
                    CenterPointX = GetSpecificValueFromString(ElemCurveDataString, 10, vbTab)
                    Return CenterPointX
                ElseIf ifCurveGetCurveData = True And ParameterName.ToLower = "centerpoint.y" Then
                    Dim CenterPointY As String = ""
                    CenterPointY = GetSpecificValueFromString(ElemCurveDataString, 11, vbTab)
                    Return CenterPointY
                ElseIf ifCurveGetCurveData = True And ParameterName.ToLower = "centerpoint.z" Then
                    Dim CenterPointZ As String = ""
                    CenterPointZ = GetSpecificValueFromString(ElemCurveDataString, 12, vbTab)
                    Return CenterPointZ
                ElseIf ifCurveGetCurveData = True And ParameterName.ToLower = "radius" Then
                    ' Radius and arc length come from fields 13 and 14 of the same string, so all
                    ' five curve branches read one summary that was computed once before the
                    ' Select.
                    Dim CircleRadius As String = ""
                    CircleRadius = GetSpecificValueFromString(ElemCurveDataString, 13, vbTab)
                    Return CircleRadius
                ElseIf ifCurveGetCurveData = True And ParameterName.ToLower = "arclength" Then
                    Dim CircleRadius As String = ""
                    CircleRadius = GetSpecificValueFromString(ElemCurveDataString, 14, vbTab)
                    Return CircleRadius
                ElseIf ParameterName.ToLower = "hostorientation" Then 'this is for the "Orientation" of a family instance family style of hosting
                    ' The result starts as Horizontal and becomes Vertical only when the facing
                    ' vector has almost no X or Y component, with both magnitudes under 0.0001.
                    ' Facing (0,0,1) gives Vertical and facing (0,1,0) gives Horizontal, and
                    ' elements that are not family instances always return Horizontal.
                    Dim OrientationString As String = "Horizontal"
                    Dim ElemFamilyInstance As Autodesk.Revit.DB.FamilyInstance = TryCast(currentElement, Autodesk.Revit.DB.FamilyInstance)
                    If ElemFamilyInstance IsNot Nothing Then
                        Dim elemFac As Autodesk.Revit.DB.XYZ = ElemFamilyInstance.FacingOrientation
                        If Math.Abs(elemFac.X) < 0.0001 And Math.Abs(elemFac.Y) < 0.0001 Then
                            OrientationString = "Vertical"
                        End If
                    End If
                    Return OrientationString
                ElseIf ParameterName.ToLower = "locationtype" Then
                    ' The location type is decided in two stages. First comes the Location object:
                    ' a LocationPoint gives POINT, a LocationCurve is classed by its curve kind,
                    ' and an element with neither is classed by its .NET type. Then viewports,
                    ' panels, and tags or text notes that have a position are forced to POINT,
                    ' whatever the first stage said. A LocationCurve whose curve is none of the
                    ' listed kinds keeps the starting value POINT.
                    Dim elemLocationTypeString As String = "POINT"
                    Dim elloc As Autodesk.Revit.DB.LocationPoint = TryCast(currentElement.Location, Autodesk.Revit.DB.LocationPoint)
                    If elloc Is Nothing Then
                        Dim locCurve As Autodesk.Revit.DB.LocationCurve = TryCast(currentElement.Location, Autodesk.Revit.DB.LocationCurve)
                        If locCurve Is Nothing Then
                            ' Fabrication parts, panel schedule instances and schedule instances
                            ' have neither a point nor a curve location here but are still
                            ' reported as POINT. They are checked in that order, before the
                            ' sketch-based types.
                            Dim elDuctFitting As Autodesk.Revit.DB.FabricationPart = TryCast(currentElement, Autodesk.Revit.DB.FabricationPart)
                            If elDuctFitting IsNot Nothing Then
                                elemLocationTypeString = "POINT"
                            Else
                                Dim elPanelScheduleSheetInstance As Autodesk.Revit.DB.Electrical.PanelScheduleSheetInstance = TryCast(currentElement, Autodesk.Revit.DB.Electrical.PanelScheduleSheetInstance)
                                If elPanelScheduleSheetInstance IsNot Nothing Then
                                    elemLocationTypeString = "POINT"
                                Else
                                    Dim elScheduleSheetInstance As Autodesk.Revit.DB.ScheduleSheetInstance = TryCast(currentElement, Autodesk.Revit.DB.ScheduleSheetInstance)
                                    If elScheduleSheetInstance IsNot Nothing Then
                                        elemLocationTypeString = "POINT"
                                    Else
                                        Dim FiledRegionElement As Autodesk.Revit.DB.FilledRegion = TryCast(currentElement, Autodesk.Revit.DB.FilledRegion)
                                        Dim elFloor As Autodesk.Revit.DB.Floor = TryCast(currentElement, Autodesk.Revit.DB.Floor)
                                        Dim elCeiling As Autodesk.Revit.DB.Ceiling = TryCast(currentElement, Autodesk.Revit.DB.Ceiling)
                                        Dim elRevisionCLoud As Autodesk.Revit.DB.RevisionCloud = TryCast(currentElement, Autodesk.Revit.DB.RevisionCloud)
                                        ' Among sketch-based elements the first match wins. Filled
                                        ' regions give CURVELOOP, revision clouds and floors give
                                        ' CURVELIST, ceilings give CEILING_EDITOR, and anything
                                        ' else becomes UNKNOWN, which the import-instance check
                                        ' below may still change.
                                        If FiledRegionElement IsNot Nothing Then
                                            elemLocationTypeString = "CURVELOOP"
                                        ElseIf elRevisionCLoud IsNot Nothing Then
                                            elemLocationTypeString = "CURVELIST"
                                        ElseIf elFloor IsNot Nothing Then
                                            elemLocationTypeString = "CURVELIST"
                                        ElseIf elCeiling IsNot Nothing Then
                                            elemLocationTypeString = "CEILING_EDITOR"
                                        Else
                                            elemLocationTypeString = "UNKNOWN"
                                        End If
                                    End If
                                End If
                            End If

                            'now check to see if import instance
                            Try
                                ' An ImportInstance without a point or curve location is reported
                                ' as POINT when it has a total transform. Any exception here is
                                ' swallowed and leaves the value chosen above.
                                Dim elImportInstance As Autodesk.Revit.DB.ImportInstance = TryCast(currentElement, Autodesk.Revit.DB.ImportInstance)
                                If elImportInstance IsNot Nothing Then
                                    Dim TrueElemTransform As Autodesk.Revit.DB.Transform = elImportInstance.GetTotalTransform
                                    If TrueElemTransform IsNot Nothing Then
                                        elemLocationTypeString = "POINT"
                                    End If
                                End If
                            Catch ex As Exception
                                Dim errorstring As String = ""
                            End Try
                        Else
                            ' Curves are classed by their concrete type. For arcs and ellipses,
                            ' IsBound separates a partial curve from a closed one, so an unbound
                            ' arc reports CIRCLE and an unbound ellipse reports ELLIPSE.
                            Dim LocationCurveGeometry As Autodesk.Revit.DB.Curve = locCurve.Curve
                            If TypeOf LocationCurveGeometry Is Autodesk.Revit.DB.Line Then
                                elemLocationTypeString = "LINE"
                            ElseIf TypeOf LocationCurveGeometry Is Autodesk.Revit.DB.Arc Then
                                Dim LocationArc As Autodesk.Revit.DB.Arc = TryCast(LocationCurveGeometry, Autodesk.Revit.DB.Arc)
                                If LocationArc.IsBound Then
                                    elemLocationTypeString = "ARC"
                                Else
                                    elemLocationTypeString = "CIRCLE"
                                End If
                            ElseIf TypeOf LocationCurveGeometry Is Autodesk.Revit.DB.Ellipse Then
                                Dim LocationEllipse As Autodesk.Revit.DB.Ellipse = TryCast(LocationCurveGeometry, Autodesk.Revit.DB.Ellipse)
                                If LocationEllipse.IsBound Then
                                    elemLocationTypeString = "ELLIPTICAL ARC"
                                Else
                                    elemLocationTypeString = "ELLIPSE"
                                End If
                            ElseIf TypeOf LocationCurveGeometry Is Autodesk.Revit.DB.NurbSpline Then
                                elemLocationTypeString = "NURB SPLINE"
                            ElseIf TypeOf LocationCurveGeometry Is Autodesk.Revit.DB.HermiteSpline Then
                                elemLocationTypeString = "HERMITE SPLINE"
                            End If
                        End If
                    Else
                        elemLocationTypeString = "POINT"
                    End If
                    ' These overrides run after the classification above, whatever its outcome. A
                    ' viewport or panel always ends as POINT, and a tag or text note does so when
                    ' its head position or coordinate is present.
                    Dim elViewport As Autodesk.Revit.DB.Viewport = TryCast(currentElement, Autodesk.Revit.DB.Viewport)
                    If elViewport IsNot Nothing Then
                        elemLocationTypeString = "POINT"
                    End If

                    Dim elTag As Autodesk.Revit.DB.IndependentTag = TryCast(currentElement, Autodesk.Revit.DB.IndependentTag)

                    If elTag IsNot Nothing Then
                        If elTag.TagHeadPosition IsNot Nothing Then
                            elemLocationTypeString = "POINT"
                        End If
                    End If
                    Dim elTextNote As Autodesk.Revit.DB.TextNote = TryCast(currentElement, Autodesk.Revit.DB.TextNote)

                    If elTextNote IsNot Nothing Then
                        If elTextNote.Coord IsNot Nothing Then
                            elemLocationTypeString = "POINT"
                        End If
                    End If
                    Dim elPanel As Autodesk.Revit.DB.Panel = TryCast(currentElement, Autodesk.Revit.DB.Panel)

                    If elPanel IsNot Nothing Then
                        elemLocationTypeString = "POINT"
                    End If
                    Return elemLocationTypeString
                ElseIf ParameterName.ToLower = "closestelementguid" Then 'pull in the closest element's guid that is of the selected category and within a given distance if desired, in the selected model- if multiples of the same distance, use first one found.
                    ' The model to search is chosen in the form's model combo box. The literal
                    ' "<Current Model>" means MyDoc, any other text is resolved by document name,
                    ' and a name that cannot be resolved yields an empty result.
                    Dim ComparedToDoc As Document
                    If ComboBoxMoveClosestModel.Text = "<Current Model>" Then
                        ComparedToDoc = MyDoc
                    Else
                        ComparedToDoc = GetDocumentFromDocumentName(ComboBoxMoveClosestModel.Text)
                    End If
                    If ComparedToDoc Is Nothing Then
                        Return ""
                    End If
                    ' Each document's transform from GetLinkTransform is passed to
                    ' GetLocationInfoFromElement together with that document's elements. The
                    ' current element and the candidates are therefore each located with their own
                    ' document's transform before distances are compared.
                    Dim TransformOfCurrentDoc As Autodesk.Revit.DB.Transform = GetLinkTransform(MyDoc)
                    Dim TransformOfComparedToDoc As Autodesk.Revit.DB.Transform = GetLinkTransform(ComparedToDoc)
                    'get category of which to find closest element in 'ComparedToDoc
                    Dim CatOfWhichToParseFor As Autodesk.Revit.DB.Category = GetCategoryFromString(ComboBoxMoveClosestCategory.Text)
                    Dim ClosestElements As ICollection(Of Element)
                    ' The category comes from the form's category combo box, and an unknown
                    ' category returns an empty string. Otherwise every non-type element of that
                    ' category in the compared model is a candidate, and an empty candidate set
                    ' also returns an empty string.
                    If CatOfWhichToParseFor IsNot Nothing Then
                        Try
                            Dim CatCollector As FilteredElementCollector = New FilteredElementCollector(ComparedToDoc)
                            Dim catfilter As ElementCategoryFilter = New ElementCategoryFilter(CatOfWhichToParseFor.Id)

                            Dim CatElementsInRefDoc As ICollection(Of Element) = CatCollector.WherePasses(catfilter).WhereElementIsNotElementType().ToElements
                            ClosestElements = CatElementsInRefDoc
                        Catch ex As Exception
                            Dim errorstring As String = ""
                        End Try
                    Else
                        Return ""
                    End If

                    If ClosestElements.Count <= 0 Then
                        Return ""
                    End If

                    'get distance to measure to
                    Dim DistanceToMeasureTo As Double = 0
                    ' A blank distance box means no distance limit, and text that does not parse
                    ' as a Double makes the branch return an empty string. Otherwise the number is
                    ' converted to feet using the units chosen in the form, so it can be compared
                    ' with Revit's internal distances.
                    If TextBoxMoveClosestDistance.Text = "" Then
                        DistanceToMeasureTo = 0
                    Else
                        If Not Double.TryParse(TextBoxMoveClosestDistance.Text, DistanceToMeasureTo) Then
                            Return ""
                        End If
                        DistanceToMeasureTo = ConvertOtherUnitsToFeet((DistanceToMeasureTo), ComboBoxMoveClosestUnits.Text)
                    End If

                    'get current location
                    Dim CurrentLocationInfo As LocationInformation = GetLocationInfoFromElement(MyDoc, currentElement, currentElement.Document, TransformOfCurrentDoc, False)
                    ' Distances are measured from the start point reported by
                    ' GetLocationInfoFromElement. An element without a start point cannot be
                    ' compared and yields an empty string.
                    Dim CurrentElemLocationPoint As Autodesk.Revit.DB.XYZ = CurrentLocationInfo.StartPoint
                    If CurrentElemLocationPoint Is Nothing Then
                        Return ""
                    End If
                    ' A ClosestDistance of -1 marks that no candidate has been accepted yet, since
                    ' any real distance is zero or more.
                    Dim ClosestDistance As Double = -1
                    Dim ClosestElement As Autodesk.Revit.DB.Element
                    Dim ClosestElementLocationInEstimation As Autodesk.Revit.DB.XYZ
                    Dim ClosestGuidString As String = ""
                    ' Candidates without a start point are skipped. A candidate replaces the
                    ' current best only when it is strictly nearer, so among equal distances the
                    ' first one enumerated is kept; with a limit, the distance must also be
                    ' strictly below it. For a 10 foot limit and candidates at 12, 4 and 4 feet,
                    ' the 12 is excluded and the first 4 wins. The result is that element's
                    ' UniqueId, or an empty string when nothing qualifies.
                    For Each ElemInRefDoc As Element In ClosestElements
                        Dim LocationInfo As LocationInformation = GetLocationInfoFromElement(MyDoc, ElemInRefDoc, ElemInRefDoc.Document, TransformOfComparedToDoc, False)
                        Dim ElementLocationPoint As Autodesk.Revit.DB.XYZ = LocationInfo.StartPoint
                        If ElementLocationPoint Is Nothing Then
                            'Not a point element; skip. 
                            Continue For
                        End If
                        Dim DistanceToDestinationElement As Double = -1
                        DistanceToDestinationElement = CurrentElemLocationPoint.DistanceTo(ElementLocationPoint)
                        If TextBoxMoveClosestDistance.Text = "" Then
                            If ClosestDistance = -1 Or DistanceToDestinationElement < ClosestDistance Then
                                ClosestDistance = DistanceToDestinationElement
                                ClosestElement = ElemInRefDoc
                                ClosestElementLocationInEstimation = ElementLocationPoint
                                ClosestGuidString = ElemInRefDoc.UniqueId.ToString
                            End If
                        Else
                            If DistanceToDestinationElement < DistanceToMeasureTo Then
                                If ClosestDistance = -1 Or DistanceToDestinationElement < ClosestDistance Then
                                    ClosestDistance = DistanceToDestinationElement
                                    ClosestElement = ElemInRefDoc
                                    ClosestElementLocationInEstimation = ElementLocationPoint
                                    ClosestGuidString = ElemInRefDoc.UniqueId.ToString
                                End If
                            End If
                        End If
                    Next
                    Return ClosestGuidString
                ElseIf ParameterName.ToLower = "ownerview" Then
                    ' Only elements whose category name is the English text "View Reference" get
                    ' their owner view's name. A missing category throws inside the inner Try and
                    ' is ignored, and every other element leaves this branch without returning, so
                    ' the function ends with an empty string.
                    Try
                        Dim fullview As Boolean = False
                        Try
                            If currentElement.Category.Name.ToString = "View Reference" Then
                                fullview = True
                            End If
                        Catch ex As Exception

                        End Try
                        If fullview = True Then
                            ' The owner view id is resolved in MyDoc rather than in the element's
                            ' own document. An id that resolves to nothing gives an empty string.
                            Dim OwnerViewEl As Element = MyDoc.GetElement(currentElement.OwnerViewId)
                            'return name as passed by ownerviewid
                            If OwnerViewEl Is Nothing Then
                                'owners view is not handled- most likely a schedule or other legend. Ignore
                                Return ""
                            Else
                                Return OwnerViewEl.Name
                            End If
                        End If
                    Catch ex As Exception
                    End Try

                ElseIf ParameterName.ToLower = "family" Or ParameterName.ToLower = level1name.ToLower Then
                    ' Family lookups also store the result in the form's FamilyName field as a
                    ' side effect; the family-and-type branch sets the same field.
                    Dim FamilyString As String = GetFamilyStringFromElement(currentElement, MyDoc)
                    FamilyName = FamilyString
                    Return FamilyString
                ElseIf ParameterName.ToLower = "family and type" Or ParameterName.ToLower = famandtypelabel.ToLower Then
                    ' Both names are fetched and stored in TypeName and FamilyName, then joined
                    ' with a colon and a space. A family "Door" with type "900 x 2100" returns
                    ' "Door: 900 x 2100".
                    Dim TypeString As String = GetTypeStringFromElement(currentElement, MyDoc)
                    TypeName = TypeString
                    Dim FamilyString As String = GetFamilyStringFromElement(currentElement, MyDoc)
                    FamilyName = FamilyString
                    Return FamilyString & ": " & TypeString
                ElseIf ParameterName.ToLower = "category" Or ParameterName.ToLower = categorylabel.ToLower Then
                    Return GetCategoryString(currentElement, MyDoc)
                ElseIf ParameterName.ToLower = "wall.width" Then 'get wall thickness
                    Dim WallThicknessString As String = ""
                    ' Only walls give a value. Wall.Width is in Revit's internal feet and is
                    ' converted to project units, and the Double becomes text through VB's
                    ' implicit conversion. If the conversion throws, the raw feet value is
                    ' returned as text instead, so the unit of the result then differs.
                    Dim ElWall As Autodesk.Revit.DB.Wall = TryCast(currentElement, Autodesk.Revit.DB.Wall)
                    If ElWall IsNot Nothing Then
                        Dim width1 As Double = ElWall.Width
                        Try
                            Dim WallThickness As Double = ConvertFeetToProjectUnits(width1)
                            WallThicknessString = WallThickness
                        Catch ex As Exception
                            WallThicknessString = ElWall.Width.ToString
                        End Try
                    End If
                    Return WallThicknessString
                ElseIf ParameterName.ToLower = "property.host" Then 'this gives the "HOST" of a Revit element
                    Dim returnHostValuestring As String = ""
                    ' The host text depends on the element kind. For a family instance it is the
                    ' host's class name without the API namespace, then its name and its id, so a
                    ' wall named "Generic" with id 12345 gives "Wall: Generic [12345]". An
                    ' instance without a host gives an empty string.
                    Dim elFamilyinst As Autodesk.Revit.DB.FamilyInstance = TryCast(currentElement, Autodesk.Revit.DB.FamilyInstance)
                    If elFamilyinst IsNot Nothing Then
                        If elFamilyinst.Host IsNot Nothing Then
                            Dim ClassOfHost As String = elFamilyinst.Host.ToString
                            ClassOfHost = ClassOfHost.Replace("Autodesk.Revit.DB.", "")
                            returnHostValuestring = ClassOfHost & ": " & elFamilyinst.Host.Name.ToString & " [" & elFamilyinst.Host.Id.ToString & "]"
                        Else
                            returnHostValuestring = ""
                        End If
                    Else

                        Dim elTag As Autodesk.Revit.DB.IndependentTag = TryCast(currentElement, Autodesk.Revit.DB.IndependentTag)
                        If elTag IsNot Nothing Then
                            ' For a tag, the tagged local ids are copied into a list, and the
                            ' first in the set's enumeration order is returned in brackets, such
                            ' as "[12345]". A tag with no tagged elements gives an empty string.
                            Dim GetIds As System.Collections.Generic.HashSet(Of Autodesk.Revit.DB.ElementId) = elTag.GetTaggedLocalElementIds
                            If GetIds.Count > 0 Then

                                Dim ObjectCollection As System.Collections.Generic.List(Of Autodesk.Revit.DB.ElementId) = New System.Collections.Generic.List(Of Autodesk.Revit.DB.ElementId)
                                ObjectCollection.AddRange(GetIds)
                                Dim HostID As Autodesk.Revit.DB.ElementId = ObjectCollection.Item(0)
                                returnHostValuestring = "[" & HostID.ToString & "]"
                            Else
                                returnHostValuestring = ""
                            End If
                        Else
                            ' A wall sweep lists all its host ids joined by a comma and a space,
                            ' such as "101, 102". An opening gives its host's id without brackets,
                            ' and every other element type gives an empty string.
                            Dim elWallSweep As Autodesk.Revit.DB.WallSweep = TryCast(currentElement, Autodesk.Revit.DB.WallSweep)
                            If elWallSweep IsNot Nothing Then
                                If elWallSweep.GetHostIds IsNot Nothing Then
                                    Dim HostCount As Integer = 0
                                    For Each hostid As Autodesk.Revit.DB.ElementId In elWallSweep.GetHostIds
                                        If HostCount = 0 Then
                                            returnHostValuestring = hostid.ToString
                                        Else
                                            returnHostValuestring = returnHostValuestring & ", " & hostid.ToString
                                        End If
                                        HostCount = HostCount + 1
                                    Next
                                Else
                                    returnHostValuestring = ""
                                End If
                            Else
                                Dim elOpening As Autodesk.Revit.DB.Opening = TryCast(currentElement, Autodesk.Revit.DB.Opening)
                                If elOpening IsNot Nothing Then
                                    If elOpening.Host IsNot Nothing Then
                                        returnHostValuestring = elOpening.Host.Id.ToString
                                    Else
                                        returnHostValuestring = ""
                                    End If
                                End If
                            End If
                        End If
                    End If
                    Return returnHostValuestring
                ElseIf ParameterName.ToLower = "space.boundary" Then 'get XYZ values of a "Room Bounding" Parameter of a Revit room/space element
                    Dim returnBoundaryValuestring As String = ""
                    ' Only MEP spaces are handled. The text lists points as x,y,z in internal
                    ' feet, separated by semicolons: the start of the first segment, then the end
                    ' of each segment. Segments (0,0,0)-(10,0,0) and (10,0,0)-(10,5,0) give
                    ' "0,0,0;10,0,0;10,5,0". The return sits inside the loop over boundary loops,
                    ' so only the first loop is written; a space with no loops, or a non-space,
                    ' ends with an empty string.
                    Dim elSpace As Autodesk.Revit.DB.Mechanical.Space = TryCast(currentElement, Autodesk.Revit.DB.Mechanical.Space)
                    If elSpace IsNot Nothing Then
                        Dim opt As New Autodesk.Revit.DB.SpatialElementBoundaryOptions()
                        Dim loops As IList(Of IList(Of BoundarySegment)) = elSpace.GetBoundarySegments(opt)
                        Dim PointCounter As Integer = 0
                        For Each lop As IList(Of BoundarySegment) In loops
                            For Each seg As BoundarySegment In lop
                                Dim PointStartXYZ As New XYZ(seg.GetCurve.GetEndPoint(0).X, seg.GetCurve.GetEndPoint(0).Y, seg.GetCurve.GetEndPoint(0).Z)
                                Dim PointEndXYZ As New XYZ(seg.GetCurve.GetEndPoint(1).X, seg.GetCurve.GetEndPoint(1).Y, seg.GetCurve.GetEndPoint(1).Z)
                                If PointCounter = 0 Then
                                    returnBoundaryValuestring = PointStartXYZ.X.ToString & "," & PointStartXYZ.Y.ToString & "," & PointStartXYZ.Z.ToString & ";" & PointEndXYZ.X.ToString & "," & PointEndXYZ.Y.ToString & "," & PointEndXYZ.Z.ToString
                                Else
                                    returnBoundaryValuestring = returnBoundaryValuestring & ";" & PointEndXYZ.X.ToString & "," & PointEndXYZ.Y.ToString & "," & PointEndXYZ.Z.ToString
                                End If
                                PointCounter = PointCounter + 1
                            Next
                            Return returnBoundaryValuestring
                        Next
                    End If
                ElseIf ParameterName.ToLower = "property.text" Then
                    Dim ElTextNote As Autodesk.Revit.DB.TextNote = TryCast(currentElement, Autodesk.Revit.DB.TextNote)
                    If ElTextNote IsNot Nothing Then
                        ' Line breaks are first collapsed to CR and then expanded to CRLF, so CRLF
                        ' pairs and lone CRs all end as CRLF. A final LF is then cut when the text
                        ' is longer than one character. For example, "A", CR, "B", CR becomes "A",
                        ' CRLF, "B", CRLF, and then "A", CRLF, "B", CR.
                        Dim TextValueOfTextNote As String = ElTextNote.Text
                        TextValueOfTextNote = TextValueOfTextNote.Replace(vbCrLf, vbCr)
                        TextValueOfTextNote = TextValueOfTextNote.Replace(vbCr, vbCrLf)
                        If Len(TextValueOfTextNote) > 1 Then
                            If Microsoft.VisualBasic.Right(TextValueOfTextNote, 1) = vbLf Then
                                TextValueOfTextNote = Microsoft.VisualBasic.Left(TextValueOfTextNote, Len(TextValueOfTextNote) - 1)
                            End If
                        End If

                        Return TextValueOfTextNote
                    Else
                        Return ""
                    End If
                ElseIf ParameterName.ToLower = "text.horizontalalignment" Then
                    ' The alignment branches return the enumeration member's name from ToString,
                    ' and text.width returns the note's Width as a number without unit conversion.
                    ' In each of these branches, an element that is not a text note gives an empty
                    ' string.
                    Dim ElTextNote As Autodesk.Revit.DB.TextNote = TryCast(currentElement, Autodesk.Revit.DB.TextNote)
                    If ElTextNote IsNot Nothing Then
                        Return ElTextNote.HorizontalAlignment.ToString
                    Else
                        Return ""
                    End If
                ElseIf ParameterName.ToLower = "text.verticalalignment" Then
                    Dim ElTextNote As Autodesk.Revit.DB.TextNote = TryCast(currentElement, Autodesk.Revit.DB.TextNote)
                    If ElTextNote IsNot Nothing Then
                        Return ElTextNote.VerticalAlignment.ToString
                    Else
                        Return ""
                    End If
                ElseIf ParameterName.ToLower = "text.width" Then
                    Dim ElTextNote As Autodesk.Revit.DB.TextNote = TryCast(currentElement, Autodesk.Revit.DB.TextNote)
                    If ElTextNote IsNot Nothing Then
                        Return ElTextNote.Width.ToString
                    Else
                        Return ""
                    End If
                ElseIf ParameterName.ToLower = "text.wrap" Then
                    Dim ElTextNote As Autodesk.Revit.DB.TextNote = TryCast(currentElement, Autodesk.Revit.DB.TextNote)
                    If ElTextNote IsNot Nothing Then
                        ' Wrapping state is returned as the Boolean's text, "True" or "False",
                        ' unlike the pinned and flipped branches, which use "1" and "0".
                        Return ElTextNote.IsTextWrappingActive.ToString
                    Else
                        Return ""
                    End If
                ElseIf ParameterName.ToLower = "sketchoutline" Then
                    ' The sketch outline is whatever GetLocationInfoFromElement reports for the
                    ' element in its own document, with no transform supplied.
                    Return GetLocationInfoFromElement(MyDoc, currentElement, currentElement.Document, Nothing, False).SketchOutline
                ElseIf ParameterName.ToLower = "property.tagtext" Then
                    Try
                        Dim ReturnTagtext As String
                        ' Tag text is tried on four tag types in order: independent, room, area
                        ' and spatial element tags. The first non-null TagText is returned, and a
                        ' later cast runs only when the earlier ones found nothing. Any exception
                        ' makes the branch return an empty string.
                        Dim elTag As Autodesk.Revit.DB.IndependentTag = TryCast(currentElement, Autodesk.Revit.DB.IndependentTag)
                        If elTag IsNot Nothing Then
                            If elTag.TagText IsNot Nothing Then
                                ReturnTagtext = elTag.TagText 'gets true current value after includes dealt with 
                                Return ReturnTagtext
                            End If
                        End If

                        Dim elRoomTag As Autodesk.Revit.DB.Architecture.RoomTag = TryCast(currentElement, Autodesk.Revit.DB.Architecture.RoomTag)
                        If elRoomTag IsNot Nothing Then
                            If elRoomTag.TagText IsNot Nothing Then
                                ReturnTagtext = elRoomTag.TagText 'gets true current value after includes dealt with 
                                Return ReturnTagtext
                            End If
                        End If

                        Dim elAreaTag As Autodesk.Revit.DB.AreaTag = TryCast(currentElement, Autodesk.Revit.DB.AreaTag)

                        If elAreaTag IsNot Nothing Then
                            If elAreaTag.TagText IsNot Nothing Then
                                ReturnTagtext = elAreaTag.TagText 'gets true current value after includes dealt with 
                                Return ReturnTagtext
                            End If
                        End If

                        Dim elSpaceTag As Autodesk.Revit.DB.SpatialElementTag = TryCast(currentElement, Autodesk.Revit.DB.SpatialElementTag)

                        If elSpaceTag IsNot Nothing Then
                            If elSpaceTag.TagText IsNot Nothing Then
                                ReturnTagtext = elSpaceTag.TagText 'gets true current value after includes dealt with 
                                Return ReturnTagtext
                            End If
                        End If
                        Return ReturnTagtext
                    Catch ex As Exception
                        Return ""
                    End Try
                ElseIf ParameterName.ToLower = "location.endpointx" Then
                    ' End point coordinates come from GetLocationInfoFromElement without a
                    ' transform and are converted from feet to project units. When the element has
                    ' no end point, the branch returns Nothing rather than an empty string; VB
                    ' string comparison treats the two as equal.
                    Dim LocInfo As LocationInformation = GetLocationInfoFromElement(MyDoc, currentElement, currentElement.Document, Nothing, False)
                    Dim LocPoint As Autodesk.Revit.DB.XYZ = LocInfo.EndPoint
                    If LocPoint Is Nothing Then
                        Return Nothing
                    Else
                        Return ConvertFeetToProjectUnits(LocPoint.X)
                    End If
                ElseIf ParameterName.ToLower = "location.endpointy" Then
                    Dim LocInfo As LocationInformation = GetLocationInfoFromElement(MyDoc, currentElement, currentElement.Document, Nothing, False)
                    Dim LocPoint As Autodesk.Revit.DB.XYZ = LocInfo.EndPoint
                    If LocPoint Is Nothing Then
                        Return Nothing
                    Else
                        Return ConvertFeetToProjectUnits(LocPoint.Y)
                    End If
                ElseIf ParameterName.ToLower = "location.endpointz" Then
                    Dim LocInfo As LocationInformation = GetLocationInfoFromElement(MyDoc, currentElement, currentElement.Document, Nothing, False)
                    Dim LocPoint As Autodesk.Revit.DB.XYZ = LocInfo.EndPoint
                    If LocPoint Is Nothing Then
                        Return Nothing
                    Else
                        Return ConvertFeetToProjectUnits(LocPoint.Z)
                    End If
                ElseIf ParameterName.ToLower.StartsWith("to room: ") Then
                    Dim DocOfElement As Document
                    ' Follows a family instance to the room on its to side, so "To Room: Number"
                    ' reads Number on that room. The room is searched through the cached lists in
                    ' ListofDocumentsWithRooomSpaceLists, using the entry whose central path
                    ' equals the central name of the element's document. Non-family elements, and
                    ' documents without a matching entry, leave GoodRoom empty, and the branch
                    ' then ends with an empty string.
                    DocOfElement = MyDoc
                    Dim GoodElement As Element = currentElement
                    Dim elFamilyInst As Autodesk.Revit.DB.FamilyInstance = TryCast(GoodElement, Autodesk.Revit.DB.FamilyInstance)
                    Dim GoodRoom As Autodesk.Revit.DB.Architecture.Room
                    If elFamilyInst IsNot Nothing Then
                        Try
                            For Each docforAllRooms As DocumentWithRooomSpaceLists In ListofDocumentsWithRooomSpaceLists
                                If docforAllRooms.DocumentCentralPath = GetDocCentralName(currentElement.Document) Then
                                    Try
                                        For Each PhaseInDoc As Element In docforAllRooms.ListOfPhases
                                            ' A phase is used only when the instance exists in it
                                            ' as New or Existing; phases with any other status are
                                            ' skipped. The first phase that gives a room wins, and
                                            ' the outer loop then stops too, so later document
                                            ' entries are not searched.
                                            Dim statustocurrentphase As ElementOnPhaseStatus = elFamilyInst.GetPhaseStatus(PhaseInDoc.Id)
                                            If statustocurrentphase = ElementOnPhaseStatus.[New] Or statustocurrentphase = ElementOnPhaseStatus.Existing Then
                                                GoodRoom = elFamilyInst.Room(CType(PhaseInDoc, Autodesk.Revit.DB.Phase))
                                                If GoodRoom IsNot Nothing Then
                                                    Exit For
                                                End If
                                            Else
                                                'not existing in a given phase
                                            End If
                                        Next
                                    Catch ex As Exception

                                    End Try
                                    If GoodRoom IsNot Nothing Then
                                        Exit For
                                    End If
                                End If
                            Next
                        Catch ex As Exception

                        End Try
                    End If
                    Try
                        If GoodRoom IsNot Nothing Then
                            ' The prefix is removed by length, and because it was matched on the
                            ' lowercased name any casing works: "TO ROOM: Name" becomes "Name".
                            ' The recursion passes MyDoc and both flags unchanged, and any
                            ' exception from it is swallowed, so the branch then ends with an
                            ' empty string.
                            Dim ParameterNameOfNewElement As String = ParameterName.Substring("To Room: ".Length)
                            Return GetParameterOrPropertyValue(GoodRoom, ParameterNameOfNewElement, DocOfElement, InstanceTypeEither, AddApostropheToNumberStringStartingWithZero)
                        End If
                    Catch ex As Exception

                    End Try
                ElseIf ParameterName.ToLower.StartsWith("from room: ") Then
                    ' This runs the same search as the to-room branch, but FromRoom is asked for
                    ' each phase, so the result comes from the room on the from side of the
                    ' instance.
                    Dim DocOfElement As Document
                    DocOfElement = MyDoc
                    Dim GoodElement As Element = currentElement
                    Dim elFamilyInst As Autodesk.Revit.DB.FamilyInstance = TryCast(GoodElement, Autodesk.Revit.DB.FamilyInstance)
                    Dim GoodRoom As Autodesk.Revit.DB.Architecture.Room
                    If elFamilyInst IsNot Nothing Then
                        Try
                            For Each docforAllRooms As DocumentWithRooomSpaceLists In ListofDocumentsWithRooomSpaceLists
                                If docforAllRooms.DocumentCentralPath = GetDocCentralName(currentElement.Document) Then
                                    Try
                                        For Each PhaseInDoc As Element In docforAllRooms.ListOfPhases
                                            Dim statustocurrentphase As ElementOnPhaseStatus = elFamilyInst.GetPhaseStatus(PhaseInDoc.Id)
                                            If statustocurrentphase = ElementOnPhaseStatus.[New] Or statustocurrentphase = ElementOnPhaseStatus.Existing Then
                                                GoodRoom = elFamilyInst.FromRoom(CType(PhaseInDoc, Autodesk.Revit.DB.Phase))
                                                If GoodRoom IsNot Nothing Then
                                                    Exit For
                                                End If
                                            Else
                                                'not existing in a given phase
                                            End If
                                        Next
                                    Catch ex As Exception

                                    End Try
                                    If GoodRoom IsNot Nothing Then
                                        Exit For
                                    End If
                                End If

                            Next
                        Catch ex As Exception

                        End Try
                    End If
                    Try
                        If GoodRoom IsNot Nothing Then
                            Dim ParameterNameOfNewElement As String = ParameterName.Substring("From Room: ".Length)
                            Return GetParameterOrPropertyValue(GoodRoom, ParameterNameOfNewElement, DocOfElement, InstanceTypeEither, AddApostropheToNumberStringStartingWithZero)
                        End If
                    Catch ex As Exception

                    End Try
                ElseIf ParameterName.ToLower.StartsWith("room: ") Then
                    ' ViewSpecificElement is set True for family instances that are not
                    ' view-specific and for spaces, and only then may the point-based fallback
                    ' below run. View-specific instances and other element types skip the search
                    ' and end with an empty string.
                    Dim ViewSpecificElement As Boolean = False
                    Dim elFamilyInst As Autodesk.Revit.DB.FamilyInstance = TryCast(currentElement, Autodesk.Revit.DB.FamilyInstance)
                    Dim GoodRoom As Autodesk.Revit.DB.Architecture.Room
                    If elFamilyInst IsNot Nothing Then
                        Try
                            If currentElement.ViewSpecific = False Then
                                Try
                                    For Each docforAllRooms As DocumentWithRooomSpaceLists In ListofDocumentsWithRooomSpaceLists
                                        If docforAllRooms.DocumentCentralPath = GetDocCentralName(currentElement.Document) Then
                                            Try
                                                For Each PhaseInDoc As Element In docforAllRooms.ListOfPhases
                                                    Dim statustocurrentphase As ElementOnPhaseStatus = elFamilyInst.GetPhaseStatus(PhaseInDoc.Id)
                                                    If statustocurrentphase = ElementOnPhaseStatus.[New] Or statustocurrentphase = ElementOnPhaseStatus.Existing Then
                                                        ' For a model family instance, the phase search
                                                        ' matches the to-room branch but calls Room, keeping
                                                        ' the first room found in a phase where the instance
                                                        ' is New or Existing.
                                                        GoodRoom = elFamilyInst.Room(CType(PhaseInDoc, Autodesk.Revit.DB.Phase))
                                                        If GoodRoom IsNot Nothing Then
                                                            Exit For
                                                        End If
                                                    Else
                                                        'not existing in a given phase
                                                    End If
                                                Next
                                            Catch ex As Exception

                                            End Try
                                            If GoodRoom IsNot Nothing Then
                                                Exit For
                                            End If
                                        End If
                                    Next
                                Catch ex As Exception

                                End Try
                                ' The flag is set after the search even when a room was found. It
                                ' only decides whether the fallback may run, and with a room
                                ' already in hand the fallback is skipped.
                                ViewSpecificElement = True
                            End If
                        Catch ex As Exception

                        End Try
                    Else
                        Dim elSpace As Autodesk.Revit.DB.Mechanical.Space = TryCast(currentElement, Autodesk.Revit.DB.Mechanical.Space)
                        If elSpace IsNot Nothing Then
                            Try
                                ' A space reads its own Room property. If that gives no room, the
                                ' flag still lets the linked-room and point-based search below
                                ' run.
                                GoodRoom = elSpace.Room
                                ViewSpecificElement = True
                            Catch ex As Exception

                            End Try
                        End If
                    End If
                    ' The fallback needs a point: the location point, or else the start of the
                    ' location curve. An element with neither leaves the point empty, and no
                    ' further search is made.
                    If GoodRoom Is Nothing And ViewSpecificElement = True Then
                        'possibly the room is a linked Room

                        Dim elLocationPoint As Autodesk.Revit.DB.LocationPoint = TryCast(currentElement.Location, Autodesk.Revit.DB.LocationPoint)
                        Dim ElementLocationPoint As Autodesk.Revit.DB.XYZ
                        If elLocationPoint Is Nothing Then
                            Dim locCurve As Autodesk.Revit.DB.LocationCurve = TryCast(currentElement.Location, Autodesk.Revit.DB.LocationCurve)
                            If locCurve Is Nothing Then

                            Else
                                ElementLocationPoint = New Autodesk.Revit.DB.XYZ(locCurve.Curve.GetEndPoint(0).X, locCurve.Curve.GetEndPoint(0).Y, locCurve.Curve.GetEndPoint(0).Z)
                            End If
                        Else

                            ElementLocationPoint = New Autodesk.Revit.DB.XYZ(elLocationPoint.Point.X, elLocationPoint.Point.Y, elLocationPoint.Point.Z)
                        End If
                        If ElementLocationPoint IsNot Nothing Then
                            'find out if a linked room covers the space
                            Dim elSpace As Autodesk.Revit.DB.Mechanical.Space = TryCast(currentElement, Autodesk.Revit.DB.Mechanical.Space)
                            If elSpace IsNot Nothing Then
                                ' Linked rooms are tried only for spaces. For each linked
                                ' document, the link instance that loads that document supplies
                                ' the transform. Only its origin is subtracted,
                                ' which puts the point in the link's frame.
                                For Each Linkdoc As Autodesk.Revit.DB.Document In ListOfLinkedDocs
                                    ' For each linked document, the link instances in MyDoc are
                                    ' scanned for the one whose loaded document equals it; its
                                    ' total transform is kept and the scan stops. Exceptions on an
                                    ' instance are ignored, and a document with no matching
                                    ' instance gets no relative point and is skipped.
                                    Dim fecol As Autodesk.Revit.DB.FilteredElementCollector = New Autodesk.Revit.DB.FilteredElementCollector(MyDoc)
                                    'go to the linked doc and containing category
                                    Dim AllRelinksFromCat As IList(Of Element) = fecol.OfCategory(BuiltInCategory.OST_RvtLinks).OfClass(GetType(RevitLinkInstance)).ToElements()
                                    Dim TransformForLink As Autodesk.Revit.DB.Transform = Nothing
                                    For Each linkedmodel As Element In AllRelinksFromCat
                                        Try
                                            Dim RvtliksnowLoaded As RevitLinkInstance = TryCast(linkedmodel, RevitLinkInstance)
                                            If RvtliksnowLoaded IsNot Nothing Then
                                                If Linkdoc.Equals(RvtliksnowLoaded.GetLinkDocument()) Then
                                                    TransformForLink = RvtliksnowLoaded.GetTotalTransform
                                                    Exit For
                                                End If
                                            End If
                                        Catch ex As Exception

                                        End Try
                                    Next
                                    Dim RelativePoint As Autodesk.Revit.DB.XYZ = Nothing
                                    If TransformForLink IsNot Nothing And ElementLocationPoint IsNot Nothing Then
                                        ' A space point (100,50,0) with a link origin of (20,10,0)
                                        ' becomes (80,40,0) in the linked model.
                                        RelativePoint = New Autodesk.Revit.DB.XYZ(ElementLocationPoint.X - TransformForLink.Origin.X, ElementLocationPoint.Y - TransformForLink.Origin.Y, ElementLocationPoint.Z - TransformForLink.Origin.Z)
                                    End If

                                    If RelativePoint IsNot Nothing Then
                                        ' A linked room is accepted only when its location point
                                        ' is almost equal to the relative point, not when the
                                        ' point merely lies inside the room. The loop does not
                                        ' stop on a match, so if several rooms match, the last one
                                        ' enumerated is kept.
                                        Dim listofrvtlinkroom As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_Rooms, Linkdoc)
                                        For Each el As Element In listofrvtlinkroom
                                            Try
                                                Dim elRoom As Autodesk.Revit.DB.Architecture.Room = TryCast(el, Autodesk.Revit.DB.Architecture.Room)
                                                Dim RoomLocationPoint As Autodesk.Revit.DB.LocationPoint = TryCast(el.Location, Autodesk.Revit.DB.LocationPoint)
                                                If RoomLocationPoint Is Nothing Then
                                                    Continue For
                                                End If
                                                Dim CheckLocPoint As Autodesk.Revit.DB.XYZ = New Autodesk.Revit.DB.XYZ(RoomLocationPoint.Point.X, RoomLocationPoint.Point.Y, RoomLocationPoint.Point.Z)

                                                If RelativePoint.IsAlmostEqualTo(CheckLocPoint) Then
                                                    GoodRoom = elRoom
                                                End If
                                            Catch ex As Exception

                                            End Try
                                        Next
                                    End If
                                Next


                                If GoodRoom Is Nothing Then
                                    ElementLocationPoint = ElementLocationPoint + New Autodesk.Revit.DB.XYZ(0, 0, 2) 'in case the point is exactly on the boundary of the Room, move the point up 2 feet
                                End If
                            End If
                            ' GetRoomFromXYZ is the final attempt for both family instances and
                            ' spaces. For spaces, the point has already been raised 2 feet when no
                            ' linked room matched.
                            If GoodRoom Is Nothing Then
                                GoodRoom = GetRoomFromXYZ(ElementLocationPoint, currentElement)
                            End If
                        End If
                    End If

                    If GoodRoom IsNot Nothing Then
                        Dim DocOfElement As Document
                        DocOfElement = GoodRoom.Document
                        ' Unlike the to-room and from-room branches, this passes the room's own
                        ' document, which may be a linked model, and forces the apostrophe flag to
                        ' True for the room's value.
                        Dim ParameterNameOfNewElement As String = ParameterName.Substring("Room: ".Length)
                        Return GetParameterOrPropertyValue(GoodRoom, ParameterNameOfNewElement, DocOfElement, InstanceTypeEither, True)
                    End If
                ElseIf ParameterName.ToLower.StartsWith("space: ") Then
                    ' Spaces follow the same pattern for model family instances: the cached phase
                    ' lists are searched with Space(phase). If that finds nothing, the element's
                    ' location point or curve start is tested with GetSpaceAtPoint. Non-family
                    ' elements and view-specific instances end with an empty string.
                    Dim elFamilyInst As Autodesk.Revit.DB.FamilyInstance = TryCast(currentElement, Autodesk.Revit.DB.FamilyInstance)
                    Dim GoodSpace As Autodesk.Revit.DB.Mechanical.Space
                    If elFamilyInst IsNot Nothing Then
                        Try
                            If currentElement.ViewSpecific = False Then
                                Try
                                    For Each docforAllRooms As DocumentWithRooomSpaceLists In ListofDocumentsWithRooomSpaceLists
                                        If docforAllRooms.DocumentCentralPath = GetDocCentralName(currentElement.Document) Then
                                            Try
                                                For Each PhaseInDoc As Element In docforAllRooms.ListOfPhases
                                                    Dim statustocurrentphase As ElementOnPhaseStatus = elFamilyInst.GetPhaseStatus(PhaseInDoc.Id)
                                                    If statustocurrentphase = ElementOnPhaseStatus.[New] Or statustocurrentphase = ElementOnPhaseStatus.Existing Then
                                                        GoodSpace = elFamilyInst.Space(CType(PhaseInDoc, Autodesk.Revit.DB.Phase))
                                                        If GoodSpace IsNot Nothing Then
                                                            Exit For
                                                        End If
                                                    Else
                                                        'not existing in a given phase
                                                    End If
                                                Next
                                            Catch ex As Exception

                                            End Try
                                            If GoodSpace IsNot Nothing Then
                                                Exit For
                                            End If
                                        End If
                                    Next
                                Catch ex As Exception

                                End Try

                                If GoodSpace Is Nothing Then
                                    Dim ElementLocationPoint As Autodesk.Revit.DB.XYZ
                                    Dim elLocationPoint As Autodesk.Revit.DB.LocationPoint = TryCast(currentElement.Location, Autodesk.Revit.DB.LocationPoint)

                                    If elLocationPoint Is Nothing Then
                                        Dim locCurve As Autodesk.Revit.DB.LocationCurve = TryCast(currentElement.Location, Autodesk.Revit.DB.LocationCurve)
                                        If locCurve Is Nothing Then

                                        Else
                                            ElementLocationPoint = New Autodesk.Revit.DB.XYZ(locCurve.Curve.GetEndPoint(0).X, locCurve.Curve.GetEndPoint(0).Y, locCurve.Curve.GetEndPoint(0).Z)
                                        End If
                                    Else
                                        ElementLocationPoint = New Autodesk.Revit.DB.XYZ(elLocationPoint.Point.X, elLocationPoint.Point.Y, elLocationPoint.Point.Z)
                                    End If

                                    If ElementLocationPoint IsNot Nothing Then
                                        ' Phases are taken from MyDoc in collector order, and the
                                        ' first phase in which GetSpaceAtPoint finds a space wins,
                                        ' so the element's phase status plays no part in this
                                        ' fallback.
                                        Dim MyFecol As Autodesk.Revit.DB.FilteredElementCollector = New Autodesk.Revit.DB.FilteredElementCollector(MyDoc)
                                        Dim listofphases As IList(Of Element) = MyFecol.OfClass(GetType(Autodesk.Revit.DB.Phase)).ToElements()
                                        For Each pha As Element In listofphases
                                            Dim LastPhase As Autodesk.Revit.DB.Phase = TryCast(pha, Autodesk.Revit.DB.Phase)
                                            GoodSpace = MyDoc.GetSpaceAtPoint(ElementLocationPoint, LastPhase)
                                            If GoodSpace IsNot Nothing Then
                                                Exit For
                                            End If
                                        Next
                                    End If
                                End If

                                If GoodSpace IsNot Nothing Then
                                    Dim DocOfElement As Document
                                    DocOfElement = MyDoc
                                    Dim ParameterNameOfNewElement As String = ParameterName.Substring("Space: ".Length)
                                    ' The space is fetched again from MyDoc by its id before
                                    ' recursing, and the prefix is removed by length as in the
                                    ' room branches.
                                    Return GetParameterOrPropertyValue(MyDoc.GetElement(GoodSpace.Id), ParameterNameOfNewElement, DocOfElement, InstanceTypeEither, AddApostropheToNumberStringStartingWithZero)
                                End If
                            End If

                        Catch ex As Exception

                        End Try
                    End If
                ElseIf ParameterName.ToLower = "element.pinned" Then
                    ' Pinned state is "1" or "0". If reading it throws, the branch returns an
                    ' empty string.
                    Dim returnvaltoreturn As String = ""
                    Try
                        If currentElement.Pinned = True Then
                            returnvaltoreturn = "1"
                        Else
                            returnvaltoreturn = "0"
                        End If

                    Catch ex As Exception
                        Dim ErrorString As String = ""
                    End Try
                    Return returnvaltoreturn
                ElseIf ParameterName.ToLower = "location.x" Or ParameterName.ToLower = "sharedcoordinates.x" Then
                    ' The X, Y and Z branches share one pattern. They take the start point from
                    ' GetLocationInfoFromElement, map it to shared coordinates when the name
                    ' contains "sharedcoordinates", then convert from feet to project units. The
                    ' mapping uses the inverse of the active project location's total transform,
                    ' and an element with no start point returns Nothing.
                    Dim LocInfo As LocationInformation = GetLocationInfoFromElement(MyDoc, currentElement, currentElement.Document, Nothing, False)
                    Dim LocPoint As Autodesk.Revit.DB.XYZ = LocInfo.StartPoint
                    If LocPoint Is Nothing Then
                        Return Nothing
                    Else
                        If ParameterName.ToLower.Contains("sharedcoordinates") Then
                            Dim ProjLoc As Autodesk.Revit.DB.ProjectLocation = MyDoc.ActiveProjectLocation()
                            Dim TotalTrans As Autodesk.Revit.DB.Transform = ProjLoc.GetTotalTransform() 'GetTotal from Shared to Internal
                            Dim InvTotalTrans As Autodesk.Revit.DB.Transform = TotalTrans.Inverse 'Get Internal coords back to shared from supplied(latest)
                            LocPoint = InvTotalTrans.OfPoint(LocPoint)
                        End If
                        Return ConvertFeetToProjectUnits(LocPoint.X)
                    End If
                ElseIf ParameterName.ToLower = "location.y" Or ParameterName.ToLower = "sharedcoordinates.y" Then
                    Dim LocInfo As LocationInformation = GetLocationInfoFromElement(MyDoc, currentElement, currentElement.Document, Nothing, False)
                    Dim LocPoint As Autodesk.Revit.DB.XYZ = LocInfo.StartPoint
                    If LocPoint Is Nothing Then
                        Return Nothing
                    Else
                        If ParameterName.ToLower.Contains("sharedcoordinates") Then
                            Dim ProjLoc As Autodesk.Revit.DB.ProjectLocation = MyDoc.ActiveProjectLocation()
                            Dim TotalTrans As Autodesk.Revit.DB.Transform = ProjLoc.GetTotalTransform() 'GetTotal from Shared to Internal
                            Dim InvTotalTrans As Autodesk.Revit.DB.Transform = TotalTrans.Inverse 'Get Internal coords back to shared from supplied(latest)
                            LocPoint = InvTotalTrans.OfPoint(LocPoint)
                        End If
                        Return ConvertFeetToProjectUnits(LocPoint.Y)
                    End If
                ElseIf ParameterName.ToLower = "location.z" Or ParameterName.ToLower = "sharedcoordinates.z" Then
                    Dim LocInfo As LocationInformation = GetLocationInfoFromElement(MyDoc, currentElement, currentElement.Document, Nothing, False)
                    Dim LocPoint As Autodesk.Revit.DB.XYZ = LocInfo.StartPoint
                    If LocPoint Is Nothing Then
                        Return Nothing
                    Else
                        If ParameterName.ToLower.Contains("sharedcoordinates") Then
                            Dim ProjLoc As Autodesk.Revit.DB.ProjectLocation = MyDoc.ActiveProjectLocation()
                            Dim TotalTrans As Autodesk.Revit.DB.Transform = ProjLoc.GetTotalTransform() 'GetTotal from Shared to Internal
                            Dim InvTotalTrans As Autodesk.Revit.DB.Transform = TotalTrans.Inverse 'Get Internal coords back to shared from supplied(latest)
                            LocPoint = InvTotalTrans.OfPoint(LocPoint)

                        End If
                        Return ConvertFeetToProjectUnits(LocPoint.Z)
                    End If
                ElseIf ParameterName.ToLower = "geometry.edges" Then
                    'this value actually returns what needs to be stored in an export file, so this needs to tell the importing app that it needs to do something to accomodate for this value
                    ExportGeometryFile = True
                    ' Each call appends this element's edge strings to the form's
                    ' GeometryExportList and sets ExportGeometryFile, so the list grows with every
                    ' element processed here. The cell itself only gets a pointer text naming the
                    ' geometry file.
                    GeometryExportList.AddRange(GetEdgeStringListOfObject(currentElement, MyDoc))
                    Dim GeoFilePath As String
                    If MyFilePath <> "" Then
                        ' MyFilePath's extension is cut before "Geometry.txt" is added, so
                        ' "Export.xlsx" becomes "ExportGeometry.txt". With an empty MyFilePath the
                        ' path stays Nothing, which VB joins as empty text.
                        GeoFilePath = MyFilePath.Substring(0, MyFilePath.Length - IO.Path.GetExtension(MyFilePath).Length) & "Geometry" & ".txt"
                    End If
                    ' The returned text always embeds the derived path. With an empty MyFilePath
                    ' it reads "<See file:  for geometry export.>", with two spaces where the path
                    ' would be.
                    Return "<See file: " & GeoFilePath & " for geometry export.>"
                ElseIf ParameterName.ToLower = "geometry.center.x" Then
                    Dim FullAvgCenterPoint As New XYZ
                    ' Each center branch recomputes the geometry center with
                    ' GetCenterOfObjectGeometry and converts one coordinate from feet to project
                    ' units. The New XYZ assigned first is replaced by that result.
                    FullAvgCenterPoint = GetCenterOfObjectGeometry(currentElement, MyDoc)
                    Return ConvertFeetToProjectUnits(FullAvgCenterPoint.X)
                ElseIf ParameterName.ToLower = "geometry.center.y" Then
                    Dim FullAvgCenterPoint As New XYZ
                    FullAvgCenterPoint = GetCenterOfObjectGeometry(currentElement, MyDoc)
                    Return ConvertFeetToProjectUnits(FullAvgCenterPoint.Y)
                ElseIf ParameterName.ToLower = "geometry.center.z" Then
                    Dim FullAvgCenterPoint As New XYZ
                    FullAvgCenterPoint = GetCenterOfObjectGeometry(currentElement, MyDoc)
                    Return ConvertFeetToProjectUnits(FullAvgCenterPoint.Z)
                ElseIf ParameterName.ToLower = "project.filepath" Then
                    ' A workshared document with a central model path reports that central path in
                    ' user-visible form. Otherwise, or when that path text is empty, the
                    ' document's own PathName is used, because VB treats a String compared with
                    ' Nothing as equal to an empty string.
                    Dim ProjPath As String = ""
                    If (currentElement.Document.IsWorkshared) Then
                        If (currentElement.Document.GetWorksharingCentralModelPath() IsNot Nothing) Then
                            ProjPath = ModelPathUtils.ConvertModelPathToUserVisiblePath(currentElement.Document.GetWorksharingCentralModelPath())
                        End If
                    End If
                    If ProjPath = Nothing Then
                        ProjPath = currentElement.Document.PathName
                    End If
                    Return ProjPath
                ElseIf ParameterName.ToLower = "property.isworkplaneflipped" Then
                    Dim elFamilyInst As Autodesk.Revit.DB.FamilyInstance = TryCast(currentElement, Autodesk.Revit.DB.FamilyInstance)
                    If elFamilyInst IsNot Nothing Then
                        Dim FlippedString As String
                        ' Workplane flip is "1" or "0" for instances that can flip their
                        ' workplane, and an empty string for those that cannot. Non-family
                        ' elements skip the return and also end with an empty string.
                        If elFamilyInst.CanFlipWorkPlane = True Then
                            If elFamilyInst.IsWorkPlaneFlipped = True Then
                                FlippedString = "1"
                            Else
                                FlippedString = "0"
                            End If
                        Else
                            FlippedString = ""
                        End If
                        Return FlippedString
                    End If
                ElseIf ParameterName.ToLower = "property.mirrored" Then
                    Dim elFamilyInst As Autodesk.Revit.DB.FamilyInstance = TryCast(currentElement, Autodesk.Revit.DB.FamilyInstance)
                    If elFamilyInst IsNot Nothing Then
                        Dim MirroredString As String
                        ' Mirrored state of a family instance is "1" or "0"; other elements end
                        ' with an empty string.
                        If elFamilyInst.Mirrored = True Then
                            MirroredString = "1"
                        Else
                            MirroredString = "0"
                        End If
                        Return MirroredString
                    End If
                ElseIf ParameterName.ToLower = "view.visualstyle" Then
                    ' The display style is read through the most specific view class that matches:
                    ' plan, 3D, section, then any View. Each applies the same mapping: HLR to
                    ' Hidden Line, RealisticWithEdges to Realistic, ShadingWithEdges to Shaded and
                    ' FlatColors to Consistent Colors. Any other style returns its enumeration
                    ' name, such as Wireframe, and non-view elements give an empty string.
                    Dim PlanView As Autodesk.Revit.DB.ViewPlan = TryCast(currentElement, Autodesk.Revit.DB.ViewPlan)
                    Dim IndivdualView As String = ""
                    If PlanView IsNot Nothing Then
                        If PlanView.DisplayStyle.ToString = "HLR" Then
                            IndivdualView = "Hidden Line"
                        ElseIf PlanView.DisplayStyle.ToString = "RealisticWithEdges" Then
                            IndivdualView = "Realistic"
                        ElseIf PlanView.DisplayStyle.ToString = "ShadingWithEdges" Then
                            IndivdualView = "Shaded"
                        ElseIf PlanView.DisplayStyle.ToString = "FlatColors" Then
                            IndivdualView = "Consistent Colors"
                        Else
                            IndivdualView = PlanView.DisplayStyle.ToString
                        End If
                    Else
                        Dim ThreeDView As Autodesk.Revit.DB.View3D = TryCast(currentElement, Autodesk.Revit.DB.View3D)
                        If ThreeDView IsNot Nothing Then
                            If ThreeDView.DisplayStyle.ToString = "HLR" Then
                                IndivdualView = "Hidden Line"
                            ElseIf ThreeDView.DisplayStyle.ToString = "RealisticWithEdges" Then
                                IndivdualView = "Realistic"
                            ElseIf ThreeDView.DisplayStyle.ToString = "ShadingWithEdges" Then
                                IndivdualView = "Shaded"
                            ElseIf ThreeDView.DisplayStyle.ToString = "FlatColors" Then
                                IndivdualView = "Consistent Colors"
                            Else
                                IndivdualView = ThreeDView.DisplayStyle.ToString
                            End If
                        Else
                            Dim SectionView As Autodesk.Revit.DB.ViewSection = TryCast(currentElement, Autodesk.Revit.DB.ViewSection)
                            If SectionView IsNot Nothing Then
                                If SectionView.DisplayStyle.ToString = "HLR" Then
                                    IndivdualView = "Hidden Line"
                                ElseIf SectionView.DisplayStyle.ToString = "RealisticWithEdges" Then
                                    IndivdualView = "Realistic"
                                ElseIf SectionView.DisplayStyle.ToString = "ShadingWithEdges" Then
                                    IndivdualView = "Shaded"
                                ElseIf SectionView.DisplayStyle.ToString = "FlatColors" Then
                                    IndivdualView = "Consistent Colors"
                                Else
                                    IndivdualView = SectionView.DisplayStyle.ToString
                                End If
                            Else
                                Dim GeneralView As Autodesk.Revit.DB.View = TryCast(currentElement, Autodesk.Revit.DB.View)
                                If GeneralView IsNot Nothing Then
                                    If GeneralView.DisplayStyle.ToString = "HLR" Then
                                        IndivdualView = "Hidden Line"
                                    ElseIf GeneralView.DisplayStyle.ToString = "RealisticWithEdges" Then
                                        IndivdualView = "Realistic"
                                    ElseIf GeneralView.DisplayStyle.ToString = "ShadingWithEdges" Then
                                        IndivdualView = "Shaded"
                                    ElseIf GeneralView.DisplayStyle.ToString = "FlatColors" Then
                                        IndivdualView = "Consistent Colors"
                                    Else
                                        IndivdualView = GeneralView.DisplayStyle.ToString
                                    End If
                                Else

                                End If
                            End If
                        End If
                    End If
                    Try


                    Catch ex As Exception
                        Dim errorstring As String = ""
                    End Try
                    Return IndivdualView
                ElseIf ParameterName.ToLower = "worksharing.createdby" Then
                    Try
                        ' The three worksharing branches read the creator, the current owner or
                        ' the last changer from the worksharing tooltip info for the element's id
                        ' in MyDoc. If the call throws, the branch ends without returning, and the
                        ' function gives an empty string.
                        Dim TooltipInfo = Autodesk.Revit.DB.WorksharingUtils.GetWorksharingTooltipInfo(MyDoc, currentElement.Id)
                        Return TooltipInfo.Creator
                    Catch ex As Exception
                        Dim errorstring As String = ""
                    End Try
                ElseIf ParameterName.ToLower = "worksharing.currentowner" Then
                    Try
                        Dim TooltipInfo = Autodesk.Revit.DB.WorksharingUtils.GetWorksharingTooltipInfo(MyDoc, currentElement.Id)
                        Return TooltipInfo.Owner
                    Catch ex As Exception
                        Dim errorstring As String = ""
                    End Try
                ElseIf ParameterName.ToLower = "worksharing.lastupdateincentralby" Then
                    Try
                        Dim TooltipInfo = Autodesk.Revit.DB.WorksharingUtils.GetWorksharingTooltipInfo(MyDoc, currentElement.Id)
                        Return TooltipInfo.LastChangedBy
                    Catch ex As Exception
                        Dim errorstring As String = ""
                    End Try
                ElseIf ParameterName = "Family.IsInPlace" Then
                    If currentElement Is Nothing Then
                        Return ""
                    End If
                    Dim BoolValueToIndicate As String = "0"
                    Try

                        Dim FamInstance As Autodesk.Revit.DB.FamilyInstance = TryCast(currentElement, Autodesk.Revit.DB.FamilyInstance)
                        If FamInstance IsNot Nothing Then
                            If FamInstance.Symbol IsNot Nothing Then
                                If FamInstance.Symbol.Family IsNot Nothing Then 'go from family instance, to type, to family
                                    If FamInstance.Symbol.Family.IsInPlace Then
                                        BoolValueToIndicate = "1"
                                    Else
                                        BoolValueToIndicate = "0"
                                    End If
                                End If
                            End If
                        End If
                    Catch ex As Exception
                        Dim ErrorString As String = ""
                    End Try
                    Return BoolValueToIndicate
                ElseIf ParameterName = "Electrical Connector Circuits" Then
                    Dim ConcatenatedSystemData As String = ""
                    Try
                        ' Each electrical system of a family instance's MEP model becomes a
                        ' "Panel-Circuit" entry, skipping systems whose panel name equals this
                        ' element's name. One entry is returned bare, while several are each
                        ' bracketed and separated by spaces: one system gives "LP1-3", two give
                        ' "[LP1-3] [LP1-5]". A family instance without an MEP model gives an empty
                        ' string, and other elements also end with an empty string.
                        Dim FamilyInst As Autodesk.Revit.DB.FamilyInstance = TryCast(currentElement, Autodesk.Revit.DB.FamilyInstance)
                        Dim mepCurrentSystem As Autodesk.Revit.DB.MEPModel
                        If FamilyInst IsNot Nothing Then
                            mepCurrentSystem = FamilyInst.MEPModel
                            If mepCurrentSystem IsNot Nothing Then
                                Dim eSysset As System.Collections.Generic.HashSet(Of Autodesk.Revit.DB.Electrical.ElectricalSystem) = mepCurrentSystem.GetElectricalSystems
                                Dim EleSys As Autodesk.Revit.DB.Electrical.ElectricalSystem
                                Dim ElecSys As New List(Of String)
                                If eSysset Is Nothing Then
                                Else
                                    For Each EleSys In eSysset
                                        If EleSys.PanelName <> currentElement.Name Then

                                            ElecSys.Add(EleSys.PanelName & "-" & EleSys.CircuitNumber)
                                        End If

                                    Next
                                End If

                                For Each SystemName As String In ElecSys
                                    If ConcatenatedSystemData = "" Then
                                        If ElecSys.Count > 1 Then
                                            ConcatenatedSystemData = "[" & SystemName & "]"
                                        Else
                                            ConcatenatedSystemData = SystemName
                                        End If
                                    Else
                                        ConcatenatedSystemData = ConcatenatedSystemData & " [" & SystemName & "]"
                                    End If
                                Next

                            End If
                            Return ConcatenatedSystemData
                        End If
                    Catch ex As Exception
                        Dim ErrorString As String = ""
                    End Try
                ElseIf ParameterName = "Circuit." & LabelUtils.GetLabelFor(CType(-1140175, BuiltInParameter)) Then
                    Dim path As String = ""
                    Try
                        Dim ElecSys As Autodesk.Revit.DB.Electrical.ElectricalSystem = TryCast(currentElement, Autodesk.Revit.DB.Electrical.ElectricalSystem)
                        If ElecSys IsNot Nothing Then
                            Dim distance As Double = ElecSys.PathOffset
                            If distance <> 1 Then
                                distance = ConvertFeetToProjectUnits(ElecSys.PathOffset)
                            End If
                            path = distance
                            Return path
                        End If
                    Catch ex As Exception
                        Dim ErrorString As String = ""
                    End Try
                ElseIf ParameterName = "Circuit." & LabelUtils.GetLabelFor(CType(-1140174, BuiltInParameter)) Then
                    ' The circuit path mode is returned as its enumeration member name, for
                    ' electrical systems only.
                    Dim circuitpathmode As String = ""
                    Try
                        Dim ElecSys As Autodesk.Revit.DB.Electrical.ElectricalSystem = TryCast(currentElement, Autodesk.Revit.DB.Electrical.ElectricalSystem)
                        If ElecSys IsNot Nothing Then
                            circuitpathmode = ElecSys.CircuitPathMode.ToString()
                            Return circuitpathmode
                        End If
                    Catch ex As Exception
                    End Try
                ElseIf ParameterName = "Revision." & LabelUtils.GetLabelFor(CType(-1005203, BuiltInParameter)) Then
                    ' For a revision cloud, the owner view's name is returned, prefixed with the
                    ' sheet number when that view is a sheet, so a sheet numbered A101 named Plan
                    ' gives "Sheet: A101 - Plan". A cloud whose owner view cannot be resolved ends
                    ' with an empty string.
                    Dim elRevisionCloud As RevisionCloud = TryCast(currentElement, RevisionCloud)
                    If elRevisionCloud IsNot Nothing Then
                        Dim elOwnerViewId As Autodesk.Revit.DB.ElementId = elRevisionCloud.OwnerViewId
                        If elOwnerViewId IsNot Nothing Then
                            Dim LastOwnerView As View = CType(MyDoc.GetElement(elOwnerViewId), View)
                            If LastOwnerView IsNot Nothing Then
                                Dim LastOwnerViewName As String = LastOwnerView.Name
                                Dim LastOwnerViewAsSheet As ViewSheet = TryCast(LastOwnerView, ViewSheet)
                                If LastOwnerViewAsSheet IsNot Nothing Then
                                    LastOwnerViewName = "Sheet: " & LastOwnerViewAsSheet.SheetNumber & " - " & LastOwnerViewName
                                End If
                                Return LastOwnerViewName
                            End If
                        End If
                    End If
                ElseIf ParameterName = "Revision." & LabelUtils.GetLabelFor(CType(-1005206, BuiltInParameter)) Then
                    ' The views considered are the cloud's owner view, plus each dependent view
                    ' whose crop box strictly contains, in X and Y, the start point of at least
                    ' one of the cloud's sketch curves. For a crop box from (0,0) to (10,10), a
                    ' curve starting at (5,5) adds the view, while one starting at (5,12) or
                    ' exactly at (10,5) does not.
                    Dim DependendantViews As New List(Of ElementId)
                    Dim elRevisionCloud As RevisionCloud = TryCast(currentElement, RevisionCloud)
                    If elRevisionCloud IsNot Nothing Then
                        Dim elOwnerViewId As Autodesk.Revit.DB.ElementId = elRevisionCloud.OwnerViewId
                        If elOwnerViewId IsNot Nothing Then
                            DependendantViews.Add(elOwnerViewId)
                            Dim LastOwnerView As View = CType(MyDoc.GetElement(elOwnerViewId), View)
                            If LastOwnerView IsNot Nothing Then

                                Dim AllDepView As List(Of ElementId) = LastOwnerView.GetDependentViewIds
                                For Each deviewid As ElementId In AllDepView
                                    Dim EachDepView As View = CType(MyDoc.GetElement(deviewid), View)
                                    If EachDepView IsNot Nothing Then
                                        Dim EVBoundingBoxXYZ As BoundingBoxXYZ = EachDepView.CropBox
                                        Dim RevCloudcurves As List(Of Autodesk.Revit.DB.Curve) = elRevisionCloud.GetSketchCurves
                                        If RevCloudcurves IsNot Nothing Then
                                            For Each revcurve As Autodesk.Revit.DB.Curve In RevCloudcurves
                                                If revcurve.GetEndPoint(0) IsNot Nothing Then
                                                    Dim revclouLoc As Double = revcurve.GetEndPoint(0).X
                                                    Dim revclouLocY As Double = revcurve.GetEndPoint(0).Y
                                                    If EVBoundingBoxXYZ.Min.X < revclouLoc And EVBoundingBoxXYZ.Max.X > revclouLoc Then
                                                        If EVBoundingBoxXYZ.Min.Y < revclouLocY And EVBoundingBoxXYZ.Max.Y > revclouLocY Then
                                                            DependendantViews.Add(deviewid)
                                                            Exit For
                                                        End If
                                                    End If
                                                End If

                                            Next
                                        End If
                                    End If
                                Next
                            End If
                        End If

                        Dim SheetNumberString As String = ""
                        ' If any collected view is a sheet, its number is returned at once.
                        ' Otherwise a parameter, looked up by the label of the built-in parameter
                        ' cast from the integer, is read from each view, and the non-empty values
                        ' are joined with ", ". A value already contained in the joined text is
                        ' not added again, so "A10" followed by "A1" stays "A10".
                        For Each ViewId As ElementId In DependendantViews

                            Dim ViewAsElevDep As View = CType(MyDoc.GetElement(ViewId), View)
                            If ViewAsElevDep IsNot Nothing Then
                                Dim ViewAsSheet As ViewSheet = TryCast(ViewAsElevDep, ViewSheet)

                                If ViewAsSheet IsNot Nothing Then
                                    SheetNumberString = ViewAsSheet.SheetNumber
                                    Return SheetNumberString
                                End If
                                If SheetNumberString = "" Then
                                    SheetNumberString = GetParameterValuebyName(ViewAsElevDep, LabelUtils.GetLabelFor(CType(-1006601, BuiltInParameter)), MyDoc, "Instance", False)
                                Else
                                    Dim NextSheetNumber As String = GetParameterValuebyName(ViewAsElevDep, LabelUtils.GetLabelFor(CType(-1006601, BuiltInParameter)), MyDoc, "Instance", False)
                                    If NextSheetNumber <> "" Then
                                        If Not SheetNumberString.Contains(NextSheetNumber) Then
                                            SheetNumberString = SheetNumberString & ", " & NextSheetNumber
                                        End If
                                    End If
                                End If
                            End If
                        Next
                        Return SheetNumberString
                    End If
                ElseIf ParameterName = "Revision." & LabelUtils.GetLabelFor(CType(-1005201, BuiltInParameter)) Then
                    ' This branch collects the same views as the sheet-number branch, and a sheet
                    ' among them returns "ON SHEET" at once. For any other view, the value of the
                    ' same parameter is matched to a sheet number in GlobalSheetElementResult. The
                    ' viewport on that sheet whose name parameter equals the view's name then
                    ' supplies a value from a second parameter, and distinct values are joined
                    ' with ", ".
                    Dim DependendantViews As New List(Of ElementId)
                    Dim elRevisionCloud As RevisionCloud = TryCast(currentElement, RevisionCloud)
                    If elRevisionCloud IsNot Nothing Then
                        Dim elOwnerViewId As Autodesk.Revit.DB.ElementId = elRevisionCloud.OwnerViewId
                        If elOwnerViewId IsNot Nothing Then
                            DependendantViews.Add(elOwnerViewId)
                            Dim LastOwnerView As View = CType(MyDoc.GetElement(elOwnerViewId), View)
                            If LastOwnerView IsNot Nothing Then
                                Dim AllDepView As List(Of ElementId) = LastOwnerView.GetDependentViewIds
                                For Each deviewid As ElementId In AllDepView
                                    Dim EachDepView As View = CType(MyDoc.GetElement(deviewid), View)
                                    If EachDepView IsNot Nothing Then
                                        Dim EVBoundingBoxXYZ As BoundingBoxXYZ = EachDepView.CropBox
                                        Dim Xmin As Double = EVBoundingBoxXYZ.Min.X
                                        Dim Xmax As Double = EVBoundingBoxXYZ.Max.X
                                        Dim ymin As Double = EVBoundingBoxXYZ.Min.Y
                                        Dim ymax As Double = EVBoundingBoxXYZ.Max.Y

                                        Dim RevCloudcurves As List(Of Autodesk.Revit.DB.Curve) = elRevisionCloud.GetSketchCurves
                                        If RevCloudcurves IsNot Nothing Then
                                            For Each revcurve As Autodesk.Revit.DB.Curve In RevCloudcurves
                                                If revcurve.GetEndPoint(0) IsNot Nothing Then
                                                    Dim revclouLoc As Double = revcurve.GetEndPoint(0).X
                                                    Dim revclouLocY As Double = revcurve.GetEndPoint(0).Y
                                                    If Xmin < revclouLoc And Xmax > revclouLoc Then
                                                        If ymin < revclouLocY And ymax > revclouLocY Then
                                                            DependendantViews.Add(deviewid)
                                                            Exit For
                                                        End If
                                                    End If
                                                End If

                                            Next
                                        End If
                                    End If
                                Next
                            End If
                        End If

                        Dim ViewSheetString As String = ""
                        For Each ViewId As ElementId In DependendantViews

                            Dim ViewAsElevDep As View = CType(MyDoc.GetElement(ViewId), View)
                            If ViewAsElevDep IsNot Nothing Then
                                Dim ViewAsSheet As ViewSheet = TryCast(ViewAsElevDep, ViewSheet)

                                If ViewAsSheet IsNot Nothing Then
                                    ViewSheetString = "ON SHEET"
                                    Return ViewSheetString
                                Else
                                    Dim AssociatedViewSheet As ViewSheet = Nothing
                                    Dim TitleonSheetView As String = GetParameterValuebyName(ViewAsElevDep, LabelUtils.GetLabelFor(CType(-1006601, BuiltInParameter)), MyDoc, "Instance", False)
                                    If TitleonSheetView <> "" Then
                                        ' GlobalSheetElementResult is form state that must already
                                        ' hold the sheets. The first sheet whose number equals the
                                        ' text is used, and when none matches, the view
                                        ' contributes nothing.
                                        For Each vsheet In GlobalSheetElementResult
                                            Dim SheetElement As ViewSheet = TryCast(vsheet, ViewSheet)
                                            If SheetElement.SheetNumber = TitleonSheetView Then
                                                AssociatedViewSheet = SheetElement
                                                Exit For
                                            End If
                                        Next
                                    End If


                                    If AssociatedViewSheet IsNot Nothing Then
                                        Dim AllViewports As ICollection(Of ElementId) = AssociatedViewSheet.GetAllViewports()

                                        For Each viewportid As ElementId In AllViewports
                                            ' Viewports are compared by a name parameter against
                                            ' the view's name, and the first match ends the scan.
                                            ' A viewport without that parameter is skipped, and an
                                            ' empty detail value leaves the joined text unchanged.
                                            Dim viewportobj As Viewport = CType(MyDoc.GetElement(viewportid), Viewport)
                                            Dim nameParam As Parameter = viewportobj.get_Parameter(CType(-1005112, BuiltInParameter))

                                            If nameParam IsNot Nothing Then

                                                Dim elViewportName As String = nameParam.AsString()

                                                If elViewportName = ViewAsElevDep.Name Then
                                                    Dim TempViewsheetstring As String = ""
                                                    Dim DetailNumberParam As Parameter = viewportobj.get_Parameter(CType(-1005201, BuiltInParameter))

                                                    If DetailNumberParam IsNot Nothing Then
                                                        TempViewsheetstring = DetailNumberParam.AsString
                                                    End If
                                                    If ViewSheetString = "" Then
                                                        ViewSheetString = TempViewsheetstring
                                                    Else
                                                        If TempViewsheetstring <> "" Then
                                                            If ViewSheetString.Contains(TempViewsheetstring) Then
                                                                'nothing
                                                            Else
                                                                ViewSheetString = ViewSheetString & ", " & TempViewsheetstring
                                                            End If
                                                        End If

                                                    End If
                                                    Exit For
                                                End If
                                                'are any of the viewports' named the same as the current view ?
                                            End If
                                        Next
                                    End If
                                End If
                            End If
                        Next
                        Return ViewSheetString
                    End If
                ElseIf ParameterName.ToLower = "guid" Then
                    Try
                        ' Returns the element's UniqueId string; any exception ends the branch
                        ' with an empty string.
                        Return currentElement.UniqueId.ToString
                    Catch ex As Exception
                        Dim ErrorString As String = ""
                    End Try
                ElseIf ParameterName.ToLower = "elementid" Then
                    ' Returns the integer value of the element id as text.
                    Return currentElement.Id.IntegerValue.ToString()
                ElseIf ParameterName.ToLower = "rotation.degrees" Then
                    'check for a family
                    Dim elFamInstance As Autodesk.Revit.DB.FamilyInstance = TryCast(currentElement, Autodesk.Revit.DB.FamilyInstance)
                    ' A family instance's rotation is the angle of its hand orientation in the XY
                    ' plane, in degrees rounded to three places. Hand (0,1,0) gives 90, and hand
                    ' (-1,0,0) gives 180.
                    If elFamInstance IsNot Nothing Then
                        Dim FaceOrientation As New XYZ
                        FaceOrientation = elFamInstance.FacingOrientation
                        Dim HandOrientation As New XYZ
                        HandOrientation = elFamInstance.HandOrientation

                        ' When the facing vector is vertical, the hand vector is turned 90 degrees
                        ' clockwise about Z, from (x,y) to (y,-x). It is then reversed once for a
                        ' flipped workplane and once more when FacingFlipped is True. For hand
                        ' (1,0,0), the turn gives (0,-1,0), which is -90 degrees, and one flip
                        ' gives (0,1,0), which is 90 degrees. An exception from FacingFlipped is
                        ' ignored and keeps the vector as it was.
                        If Math.Abs(FaceOrientation.X) < 0.0001 And Math.Abs(FaceOrientation.Y) < 0.0001 Then
                            'switch to handorientation as facing orientation is not valid for a wall
                            HandOrientation = New XYZ(HandOrientation.Y, -HandOrientation.X, HandOrientation.Z)
                            FaceOrientation = New XYZ(HandOrientation.Y, -HandOrientation.X, HandOrientation.Z)
                            If elFamInstance.CanFlipWorkPlane Then
                                If elFamInstance.IsWorkPlaneFlipped = True Then
                                    HandOrientation = New XYZ(-HandOrientation.X, -HandOrientation.Y, HandOrientation.Z)
                                    FaceOrientation = New XYZ(-HandOrientation.X, -HandOrientation.Y, HandOrientation.Z)
                                End If
                            End If
                            Try
                                If elFamInstance.FacingFlipped = True Then
                                    HandOrientation = New XYZ(-HandOrientation.X, -HandOrientation.Y, HandOrientation.Z)
                                    FaceOrientation = New XYZ(-HandOrientation.X, -HandOrientation.Y, HandOrientation.Z)
                                End If
                            Catch ex As Exception
                                Dim errorstring As String = ""
                            End Try

                        End If
                        Dim AngleOFXY As Double = Math.Atan2(HandOrientation.Y, HandOrientation.X)
                        Return CStr(Math.Round(((AngleOFXY * 180) / Math.PI), 3))

                    End If
                    ' Other elements with a bound location curve get the direction from the
                    ' curve's start point to its end point: start (0,0) and end (-1,1) give
                    ' atan2(1,-1), which is 135 degrees. Unbound curves, and elements with no
                    ' location curve, end with an empty string.
                    Dim locCurve As Autodesk.Revit.DB.LocationCurve = TryCast(currentElement.Location, Autodesk.Revit.DB.LocationCurve)
                    If locCurve IsNot Nothing Then

                        Dim ThisCurve As Autodesk.Revit.DB.Curve = locCurve.Curve
                        Dim bproper = ThisCurve.IsBound
                        If bproper = True Then


                            If locCurve.Curve.GetEndPoint(1) IsNot Nothing Then
                                Dim AngleOFXY As Double = Math.Atan2(locCurve.Curve.GetEndPoint(1).Y - locCurve.Curve.GetEndPoint(0).Y, locCurve.Curve.GetEndPoint(1).X - locCurve.Curve.GetEndPoint(0).X)
                                Return CStr(Math.Round(((AngleOFXY * 180) / Math.PI), 3))
                            End If
                        End If
                    End If
                Else
                    ' Any name not claimed above is read as an ordinary parameter through
                    ' GetParameterValuebyName, with both flags passed on unchanged.
                    Dim ParameterValue As String = ""
                    ParameterValue = GetParameterValuebyName(currentElement, ParameterName, MyDoc, InstanceTypeEither, AddApostropheToNumberStringStartingWithZero)
                    Return ParameterValue
                End If
        End Select
        ' Branches that match a name but produce no value fall out of the Select and reach this
        ' empty result. A matched branch therefore never falls back to the generic parameter
        ' lookup.
        Return ""
    End Function
End Class
