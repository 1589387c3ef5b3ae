' Builds one Revit element along a linear location record (a line, an arc or a full circle) and
' picks the element kind from the runtime class of the supplied type element. Line styles give
' detail or model curves, and wire, cable tray, duct, flex duct, flex pipe, pipe, conduit, wall,
' family symbol and railing types each get their own creation call. Geometry is prepared first: a
' straight line, an arc through a computed third point, a default vertex list, end tangents and
' the nearest level at or below the start point, all stored on the location record. A new element
' that has start or end connection GUIDs is queued in ListOfElementsToConnect rather than
' connected here. When the form's fourth tab is selected, one parameter value is copied from the
' source element in its own document onto the new element, and the new element's id, or Nothing,
' is returned.
Imports System.Data.Common
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports System.Security.AccessControl
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Analysis
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Events
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Events

Partial Public Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns Nothing when the location is unusable, no type branch matches, a creation call
    ''' throws or no sketch plane can be made for a line style. IsAPlaceholder only affects ducts
    ''' and pipes, and TypeNameText only chooses between detail and model curves for line styles.
    ''' </summary>
    Private Function CreateLinearElementAtLocation(CurrentLocationInfo As LocationInformation, MyTypeElement As Element, IsAPlaceholder As Boolean, TypeNameText As String) As ElementId
        ' ****************************************************************************
        ' CreateLinearElementAtLocation
        '
        ' CurrentLocationInfo is a list of points defining a linear element.
        ' MyTypeElement is the TypeElement for the Revit Element to be created
        ' 
        ' ****************************************************************************
        Dim NewLocation As XYZ
        ' Set only once an element exists; the parameter-transfer step after the Try reads it,
        ' while ReturnID is what the caller gets, and the two can differ when a branch throws
        ' after assigning ReturnID.
        Dim NewElement As Element
        ' Stays Nothing until a creation call succeeds, so early returns and swallowed exceptions
        ' hand back this default.
        Dim ReturnID As ElementId = Nothing
        Dim EndPoint As XYZ

        ' Turns Nothing into an empty string so the ToLower comparison in the line-style branch
        ' cannot hit a null reference.
        If String.IsNullOrEmpty(TypeNameText) Then TypeNameText = ""

        Try
            ' The start point anchors every branch: it is one end of the straight line, the first
            ' default vertex and the height used to pick a level.
            NewLocation = CurrentLocationInfo.StartPoint

            ' A missing end point only ends the call for LINE records, where Exit Function returns
            ' Nothing at once and skips parameter transfer. Other kinds go on with EndPoint left
            ' as Nothing, so for anything but CIRCLE the Line.CreateBound call below throws into
            ' the outer Catch.
            If Not CurrentLocationInfo.EndPoint Is Nothing Then
                EndPoint = CurrentLocationInfo.EndPoint
            Else
                If CurrentLocationInfo.LocationType = "LINE" Then
                    Exit Function
                End If
            End If

            Dim app As Autodesk.Revit.Creation.Application
            app = MyDoc.Application.Create
            Dim LineGeom As Line
            ' A circle has no separate end, so its helper line runs from the start point to the
            ' centre; this line still serves as the straight curve for family instances and for
            ' the sketch plane. Line.CreateBound throws if the two points are too close, and the
            ' outer Catch swallows that.
            If CurrentLocationInfo.LocationType = "CIRCLE" Then
                LineGeom = Line.CreateBound(NewLocation, CurrentLocationInfo.CenterPoint)
            Else
                LineGeom = Line.CreateBound(NewLocation, EndPoint)
            End If
            Dim ArcGeom As Arc = Nothing

            If CurrentLocationInfo.LocationType = "CIRCLE" Then
                ' A full turn from 0 to 2π around CenterPoint with the record's radius, in a plane
                ' parallel to XY at the centre's height.
                ArcGeom = Arc.Create(CurrentLocationInfo.CenterPoint, CurrentLocationInfo.Radius, 0, 2 * Math.PI, XYZ.BasisX, XYZ.BasisY)
            ElseIf CurrentLocationInfo.LocationType = "ARC" Then

                ' Arc.Create(start, end, pointOnArc) needs a third point between the ends; this
                ' copy of the start point is rotated about the centre to become that point.
                Dim TempStartPoint As XYZ = CurrentLocationInfo.StartPoint

                Dim XLastArcPoint As Double
                Dim YLastArcPoint As Double

                ' Arc length over radius is the angle the arc sweeps, e.g. Length 5 and Radius 10
                ' give 0.5 rad; it is used only to decide the direction of rotation below.
                Dim LengthOfArcInRadians = CurrentLocationInfo.Length / CurrentLocationInfo.Radius
                Dim ArcLength As Double

                ' The length fed to the rotation is capped at the radius, so ArcLength/4/Radius
                ' below is at most 0.25 and Asin stays defined; a zero length falls back to the
                ' radius.
                If CurrentLocationInfo.Length <> 0 And CDbl(CurrentLocationInfo.Length) < CDbl(CurrentLocationInfo.Radius) Then
                    ArcLength = CurrentLocationInfo.Length
                Else
                    ArcLength = CurrentLocationInfo.Radius
                End If

                ' Theta is twice asin(ArcLength / (4 × Radius)). Example: Length 5 and Radius 10
                ' give asin(0.125) ≈ 0.1253, so Theta ≈ 0.2507 rad, about half the 0.5 rad sweep.
                ' Length 30 and Radius 10 are capped to 10, giving asin(0.25) ≈ 0.2527 and Theta ≈
                ' 0.5054 rad, well inside the 3 rad sweep.
                Dim HalfTheta As Double = Math.Asin(ArcLength / 4 / CurrentLocationInfo.Radius)

                Dim Theta = 2 * HalfTheta

                Try
                    Dim StartVector = CurrentLocationInfo.StartPoint - CurrentLocationInfo.CenterPoint
                    Dim EndVector = CurrentLocationInfo.EndPoint - CurrentLocationInfo.CenterPoint

                    ' AngleOnPlaneTo about BasisZ gives the counter-clockwise angle from start to
                    ' end, from 0 up to 2π. If that angle is nearer to 2π minus the sweep than to
                    ' the sweep itself, the arc runs clockwise and Theta is negated. Example:
                    ' sweep 0.5 and measured angle 5.783 give deltas of about 5.283 and 0, so
                    ' Theta turns negative.
                    Dim AngleFromStartToEnd As Double = StartVector.AngleOnPlaneTo(EndVector, XYZ.BasisZ)

                    Dim DeltaAngleToThetaOrPI_Theta_Positive As Double = Math.Abs(AngleFromStartToEnd - LengthOfArcInRadians)
                    Dim DeltaAngleToThetaOrPI_Theta_Negative As Double = Math.Abs(AngleFromStartToEnd - (2 * Math.PI - LengthOfArcInRadians))

                    If DeltaAngleToThetaOrPI_Theta_Positive > DeltaAngleToThetaOrPI_Theta_Negative Then
                        Theta = -Theta
                    End If
                Catch ex As Exception
                    ' Reached when the centre or end point is missing and the vector subtraction
                    ' throws; Theta then keeps its positive, counter-clockwise sign and the code
                    ' carries on.
                    Dim dummy As String = ""
                End Try

                ' Plane rotation of the start point by Theta about the centre, in X and Y only; Z
                ' is copied from the start point. Example: centre (0,0), start (10,0) and Theta
                ' 0.2507 give about (9.687, 2.481).
                XLastArcPoint = Math.Cos(Theta) * (TempStartPoint.X - CurrentLocationInfo.CenterPoint.X) - Math.Sin(Theta) * (TempStartPoint.Y - CurrentLocationInfo.CenterPoint.Y) + CurrentLocationInfo.CenterPoint.X
                YLastArcPoint = Math.Sin(Theta) * (TempStartPoint.X - CurrentLocationInfo.CenterPoint.X) + Math.Cos(Theta) * (TempStartPoint.Y - CurrentLocationInfo.CenterPoint.Y) + CurrentLocationInfo.CenterPoint.Y

                TempStartPoint = New XYZ(XLastArcPoint, YLastArcPoint, TempStartPoint.Z)
                ' Builds the arc through start, end and the rotated point; Revit throws if these
                ' three points cannot define an arc, and the outer Catch swallows that.
                ArcGeom = Arc.Create(CurrentLocationInfo.StartPoint, CurrentLocationInfo.EndPoint, TempStartPoint)
            End If

            Dim CurveToUse As Curve
            ' CurveToUse is the curve that walls and railings follow: the arc for ARC and CIRCLE,
            ' and the straight line for LINE or any other location kind.
            If CurrentLocationInfo.LocationType = "ARC" Or CurrentLocationInfo.LocationType = "CIRCLE" Then
                CurveToUse = ArcGeom
            ElseIf CurrentLocationInfo.LocationType = "LINE" Then
                CurveToUse = LineGeom
            Else
                CurveToUse = LineGeom
            End If

            ' Without a supplied vertex list, the two end points become the default path. Wires,
            ' flex ducts and flex pipes take this list as their route, and the tangents below are
            ' derived from it.
            If CurrentLocationInfo.CurvePointsList Is Nothing Then
                CurrentLocationInfo.CurvePointsList = New Generic.List(Of XYZ)
                CurrentLocationInfo.CurvePointsList.Add(NewLocation)
                CurrentLocationInfo.CurvePointsList.Add(EndPoint)
            End If

            ' The start tangent points from the first vertex toward the second. Example: vertices
            ' (0,0,0), (5,0,0), (5,5,0) give (5,0,0). With fewer than two vertices a zero vector
            ' is used.
            If CurrentLocationInfo.StartTangent Is Nothing Then
                If CurrentLocationInfo.CurvePointsList.Count > 1 Then
                    CurrentLocationInfo.StartTangent = CurrentLocationInfo.CurvePointsList(1) - CurrentLocationInfo.CurvePointsList(0)
                Else
                    CurrentLocationInfo.StartTangent = New XYZ(0, 0, 0)
                End If
            End If

            If CurrentLocationInfo.EndTangent Is Nothing Then
                If CurrentLocationInfo.CurvePointsList.Count > 1 Then
                    ' The negated difference equals the last vertex minus the one before it, so
                    ' the tangent points along the direction of travel; the same three vertices
                    ' give (0,5,0).
                    CurrentLocationInfo.EndTangent = -(CurrentLocationInfo.CurvePointsList(CurrentLocationInfo.CurvePointsList.Count - 2) - CurrentLocationInfo.CurvePointsList(CurrentLocationInfo.CurvePointsList.Count - 1))
                Else
                    CurrentLocationInfo.EndTangent = New XYZ(0, 0, 0)
                End If
            End If


            ' A level whose document has the same path as MyDoc is cleared, so the search below
            ' replaces it with one from ListOfLevels; a level from a document with another path is
            ' kept as supplied.
            If Not CurrentLocationInfo.CurrentLevel Is Nothing Then
                If CurrentLocationInfo.CurrentLevel.Document.PathName = MyDoc.PathName Then
                    CurrentLocationInfo.CurrentLevel = Nothing
                End If
            End If

            ' Picks the highest level at or below the start point. The first pass seeds
            ' ClosestLevel with the first entry and Distance with Double.MaxValue, so if no level
            ' is low enough the first level in ListOfLevels is kept. Example: levels at 0, 10 and
            ' 20 with Z = 12 give distances 12 and 2, level 20 is skipped, and level 10 wins.
            If CurrentLocationInfo.CurrentLevel Is Nothing Then
                Dim ClosestLevel As Level = Nothing
                Dim Distance As Double = -1
                For Each CurrentLevel As Element In ListOfLevels
                    Dim XMLevel As Level = TryCast(CurrentLevel, Level)
                    If Distance = -1 Then
                        ClosestLevel = XMLevel
                        Distance = Double.MaxValue
                    End If

                    ' Z is rounded to four places only for this test. Z = 9.99996 rounds to 10, so
                    ' a level at 10 qualifies, and its distance from the unrounded Z is slightly
                    ' negative, which beats every other candidate.
                    If XMLevel.ProjectElevation <= Math.Round(NewLocation.Z, 4) Then
                        If Distance = -1 Then
                            ClosestLevel = XMLevel
                            Distance = NewLocation.Z - XMLevel.ProjectElevation
                        Else
                            If NewLocation.Z - XMLevel.ProjectElevation < Distance Then
                                ClosestLevel = XMLevel
                                Distance = NewLocation.Z - XMLevel.ProjectElevation
                            End If
                        End If
                    End If
                Next

                ' With an empty ListOfLevels this stays Nothing, and every later branch that reads
                ' CurrentLevel.Id throws into the outer Catch.
                CurrentLocationInfo.CurrentLevel = ClosestLevel
            End If


            ' Line styles (GraphicsStyle) produce curves, not MEP or host elements. Every failure
            ' in this branch is swallowed by its own Catch, including exceptions whose message
            ' contains "too small".
            Dim LineStyleElement As GraphicsStyle = TryCast(MyTypeElement, GraphicsStyle)
            If Not LineStyleElement Is Nothing Then
                Try
                    Dim ElementCurve As Curve
                    If CurrentLocationInfo.LocationType = "ARC" Or CurrentLocationInfo.LocationType = "CIRCLE" Then
                        ElementCurve = ArcGeom
                    ElseIf CurrentLocationInfo.LocationType = "LINE" Then
                        ElementCurve = LineGeom
                    Else
                        ElementCurve = LineGeom
                    End If

                    Dim CreationFactory As Autodesk.Revit.Creation.ItemFactoryBase = MyDoc.Create
                    ' The sketch plane is built from the straight line, not the arc, and it is
                    ' required even for detail lines; if it comes back Nothing the function
                    ' returns Nothing at once, without parameter transfer.
                    Dim LineSketchPlane As SketchPlane = NewSketchPlanePassLine(MyDoc, LineGeom)
                    If LineSketchPlane Is Nothing Then Return ReturnID

                    ' Case-insensitive match: "detail lines" makes a view-specific detail curve in
                    ' the active view, and any other name makes a model curve on the sketch plane.
                    If TypeNameText.ToLower = "detail lines" Then
                        Dim myNewDetailCurve As DetailCurve
                        myNewDetailCurve = CreationFactory.NewDetailCurve(MyDoc.ActiveView, ElementCurve)

                        If Not myNewDetailCurve Is Nothing Then
                            ' The style is applied after creation, and ReturnID is set as soon as
                            ' the curve exists, before the connection bookkeeping.
                            myNewDetailCurve.LineStyle = LineStyleElement
                            ReturnID = myNewDetailCurve.Id
                            ' Connections are not made here. A record holding the new element, its
                            ' source GUID and the start and end neighbour GUIDs is queued in
                            ' ListOfElementsToConnect, only when both lists exist and at least one
                            ' is non-empty.
                            If CurrentLocationInfo.StartConnectedElementGUIDs IsNot Nothing And CurrentLocationInfo.EndConnectedElementGUIDs IsNot Nothing Then
                                If CurrentLocationInfo.StartConnectedElementGUIDs.Count > 0 Or CurrentLocationInfo.EndConnectedElementGUIDs.Count > 0 Then
                                    Dim TempElementToConnect As ElementToConnect
                                    TempElementToConnect = New ElementToConnect
                                    TempElementToConnect.SourceElementGUID = CurrentLocationInfo.SourceElementGUID
                                    TempElementToConnect.ElementGettingConnected = myNewDetailCurve
                                    TempElementToConnect.StartConnectedElementGUIDs = CurrentLocationInfo.StartConnectedElementGUIDs
                                    TempElementToConnect.EndConnectedElementGUIDs = CurrentLocationInfo.EndConnectedElementGUIDs

                                    ListOfElementsToConnect.Add(TempElementToConnect)
                                End If
                            End If
                            NewElement = myNewDetailCurve
                        End If
                    Else
                        Dim myNewModelCurve As ModelCurve
                        myNewModelCurve = CreationFactory.NewModelCurve(ElementCurve, LineSketchPlane)

                        If Not myNewModelCurve Is Nothing Then
                            myNewModelCurve.LineStyle = LineStyleElement
                            ReturnID = myNewModelCurve.Id
                            If CurrentLocationInfo.StartConnectedElementGUIDs IsNot Nothing And CurrentLocationInfo.EndConnectedElementGUIDs IsNot Nothing Then
                                If CurrentLocationInfo.StartConnectedElementGUIDs.Count > 0 Or CurrentLocationInfo.EndConnectedElementGUIDs.Count > 0 Then
                                    Dim TempElementToConnect As ElementToConnect
                                    TempElementToConnect = New ElementToConnect
                                    TempElementToConnect.SourceElementGUID = CurrentLocationInfo.SourceElementGUID
                                    TempElementToConnect.ElementGettingConnected = myNewModelCurve
                                    TempElementToConnect.StartConnectedElementGUIDs = CurrentLocationInfo.StartConnectedElementGUIDs
                                    TempElementToConnect.EndConnectedElementGUIDs = CurrentLocationInfo.EndConnectedElementGUIDs

                                    ListOfElementsToConnect.Add(TempElementToConnect)
                                End If
                            End If
                            NewElement = myNewModelCurve
                        End If
                    End If

                Catch ex As Exception
                    If ex.Message.Contains("too small") Then
                    Else
                    End If
                End Try
                ' Exit Try leaves the outer Try even after the inner Catch fired, so a
                ' GraphicsStyle never reaches the other type tests; control goes on to the
                ' parameter transfer.
                Exit Try
            End If

            ' Wires are drawn in the active view through CurvePointsList as vertices with arc
            ' wiring and no start or end connector.
            Dim WireTypeElement As Autodesk.Revit.DB.Electrical.WireType = TryCast(MyTypeElement, Autodesk.Revit.DB.Electrical.WireType)
            If Not WireTypeElement Is Nothing Then
                Dim aWire = Autodesk.Revit.DB.Electrical.Wire.Create(MyDoc, WireTypeElement.Id, MyDoc.ActiveView.Id, Autodesk.Revit.DB.Electrical.WiringType.Arc, CurrentLocationInfo.CurvePointsList, Nothing, Nothing)
                If Not aWire Is Nothing Then
                    ReturnID = aWire.Id
                    ' From here on the GUID lists are read without a null check. If either is
                    ' Nothing, the exception reaches the outer Catch after ReturnID is set but
                    ' before NewElement is, so the id is returned with no parameter transfer.
                    If CurrentLocationInfo.StartConnectedElementGUIDs.Count > 0 Or CurrentLocationInfo.EndConnectedElementGUIDs.Count > 0 Then
                        Dim TempElementToConnect As ElementToConnect
                        TempElementToConnect = New ElementToConnect
                        TempElementToConnect.SourceElementGUID = CurrentLocationInfo.SourceElementGUID
                        TempElementToConnect.ElementGettingConnected = aWire
                        TempElementToConnect.StartConnectedElementGUIDs = CurrentLocationInfo.StartConnectedElementGUIDs
                        TempElementToConnect.EndConnectedElementGUIDs = CurrentLocationInfo.EndConnectedElementGUIDs

                        ListOfElementsToConnect.Add(TempElementToConnect)
                    End If

                    NewElement = aWire
                End If
                Exit Try
            End If

            Dim CableTrayTypeElement As Autodesk.Revit.DB.Electrical.CableTrayType = TryCast(MyTypeElement, Autodesk.Revit.DB.Electrical.CableTrayType)
            If Not CableTrayTypeElement Is Nothing Then
                ' Cable trays run straight from the start point to the end point on the chosen
                ' level, so an arc's curvature is not followed.
                Dim CableTrayElement = Autodesk.Revit.DB.Electrical.CableTray.Create(MyDoc, CableTrayTypeElement.Id, NewLocation, EndPoint, CurrentLocationInfo.CurrentLevel.Id)
                If Not CableTrayElement Is Nothing Then
                    ReturnID = CableTrayElement.Id
                    If CurrentLocationInfo.StartConnectedElementGUIDs.Count > 0 Or CurrentLocationInfo.EndConnectedElementGUIDs.Count > 0 Then
                        Dim TempElementToConnect As ElementToConnect
                        TempElementToConnect = New ElementToConnect
                        TempElementToConnect.SourceElementGUID = CurrentLocationInfo.SourceElementGUID
                        TempElementToConnect.ElementGettingConnected = CableTrayElement
                        TempElementToConnect.StartConnectedElementGUIDs = CurrentLocationInfo.StartConnectedElementGUIDs
                        TempElementToConnect.EndConnectedElementGUIDs = CurrentLocationInfo.EndConnectedElementGUIDs

                        ListOfElementsToConnect.Add(TempElementToConnect)
                    End If
                    NewElement = CableTrayElement
                End If
                Exit Try
            End If

            Dim DuctTypeElement As Autodesk.Revit.DB.Mechanical.DuctType = TryCast(MyTypeElement, Autodesk.Revit.DB.Mechanical.DuctType)
            If Not DuctTypeElement Is Nothing Then
                ' Ducts need a mechanical system type. The first one found is the fallback, and
                ' the loop stops at the first one classified as SupplyAir.
                Dim MechanicalSystemTypeElements = New FilteredElementCollector(MyDoc).OfClass(GetType(Autodesk.Revit.DB.Mechanical.MechanicalSystemType)).ToElements
                Dim ReturnMechanicalSystemTypeID As ElementId = Nothing
                For Each CurrentMechanicalSystem As Autodesk.Revit.DB.Mechanical.MechanicalSystemType In MechanicalSystemTypeElements
                    If ReturnMechanicalSystemTypeID Is Nothing Then
                        ReturnMechanicalSystemTypeID = CurrentMechanicalSystem.Id
                    End If
                    If CurrentMechanicalSystem.SystemClassification = MEPSystemClassification.SupplyAir Then
                        ReturnMechanicalSystemTypeID = CurrentMechanicalSystem.Id
                        Exit For
                    End If
                Next

                Dim DuctElement As Autodesk.Revit.DB.Mechanical.Duct
                ' IsAPlaceholder chooses a placeholder duct over a real one; both run straight
                ' from the start point to the end point.
                If IsAPlaceholder = False Then
                    DuctElement = Autodesk.Revit.DB.Mechanical.Duct.Create(MyDoc, ReturnMechanicalSystemTypeID, MyTypeElement.Id, CurrentLocationInfo.CurrentLevel.Id, NewLocation, EndPoint)
                Else
                    DuctElement = Autodesk.Revit.DB.Mechanical.Duct.CreatePlaceholder(MyDoc, ReturnMechanicalSystemTypeID, MyTypeElement.Id, CurrentLocationInfo.CurrentLevel.Id, NewLocation, EndPoint)
                End If
                If Not DuctElement Is Nothing Then
                    ReturnID = DuctElement.Id
                    If CurrentLocationInfo.StartConnectedElementGUIDs.Count > 0 Or CurrentLocationInfo.EndConnectedElementGUIDs.Count > 0 Then
                        Dim TempElementToConnect As ElementToConnect
                        TempElementToConnect = New ElementToConnect
                        TempElementToConnect.SourceElementGUID = CurrentLocationInfo.SourceElementGUID
                        TempElementToConnect.ElementGettingConnected = DuctElement
                        TempElementToConnect.StartConnectedElementGUIDs = CurrentLocationInfo.StartConnectedElementGUIDs
                        TempElementToConnect.EndConnectedElementGUIDs = CurrentLocationInfo.EndConnectedElementGUIDs

                        ListOfElementsToConnect.Add(TempElementToConnect)
                    End If
                    NewElement = DuctElement
                End If
                Exit Try
            End If

            Dim FlexDuctTypeElement As Autodesk.Revit.DB.Mechanical.FlexDuctType = TryCast(MyTypeElement, Autodesk.Revit.DB.Mechanical.FlexDuctType)
            If Not FlexDuctTypeElement Is Nothing Then
                Dim MechanicalSystemTypeElements = New FilteredElementCollector(MyDoc).OfClass(GetType(Autodesk.Revit.DB.Mechanical.MechanicalSystemType)).ToElements
                Dim ReturnMechanicalSystemTypeID As ElementId = Nothing
                For Each CurrentMechanicalSystem As Autodesk.Revit.DB.Mechanical.MechanicalSystemType In MechanicalSystemTypeElements
                    If ReturnMechanicalSystemTypeID Is Nothing Then
                        ReturnMechanicalSystemTypeID = CurrentMechanicalSystem.Id
                    End If
                    If CurrentMechanicalSystem.SystemClassification = MEPSystemClassification.SupplyAir Then
                        ReturnMechanicalSystemTypeID = CurrentMechanicalSystem.Id
                        Exit For
                    End If
                Next

                ' Flex ducts follow CurvePointsList and the tangents derived above. The system
                ' type is chosen as for ducts, and there is no placeholder option.
                Dim FlexDuctElement As Autodesk.Revit.DB.Mechanical.FlexDuct = Autodesk.Revit.DB.Mechanical.FlexDuct.Create(MyDoc, ReturnMechanicalSystemTypeID, MyTypeElement.Id, CurrentLocationInfo.CurrentLevel.Id, CurrentLocationInfo.StartTangent, CurrentLocationInfo.EndTangent, CurrentLocationInfo.CurvePointsList)
                If Not FlexDuctElement Is Nothing Then
                    ReturnID = FlexDuctElement.Id
                    If CurrentLocationInfo.StartConnectedElementGUIDs.Count > 0 Or CurrentLocationInfo.EndConnectedElementGUIDs.Count > 0 Then
                        Dim TempElementToConnect As ElementToConnect
                        TempElementToConnect = New ElementToConnect
                        TempElementToConnect.SourceElementGUID = CurrentLocationInfo.SourceElementGUID
                        TempElementToConnect.ElementGettingConnected = FlexDuctElement
                        TempElementToConnect.StartConnectedElementGUIDs = CurrentLocationInfo.StartConnectedElementGUIDs
                        TempElementToConnect.EndConnectedElementGUIDs = CurrentLocationInfo.EndConnectedElementGUIDs

                        ListOfElementsToConnect.Add(TempElementToConnect)
                    End If

                    NewElement = FlexDuctElement
                End If
                Exit Try
            End If

            Dim FlexPipeTypeElement As Autodesk.Revit.DB.Plumbing.FlexPipeType = TryCast(MyTypeElement, Autodesk.Revit.DB.Plumbing.FlexPipeType)
            If Not FlexPipeTypeElement Is Nothing Then
                ' Flex pipes need a piping system type. The first one found is the fallback, and
                ' the loop stops at the first one classified as ReturnHydronic.
                Dim PipingSystemTypeElements = New FilteredElementCollector(MyDoc).OfClass(GetType(Autodesk.Revit.DB.Plumbing.PipingSystemType)).ToElements
                Dim ReturnPipingSystemTypeID As ElementId = Nothing
                For Each CurrentPipingSystem As Autodesk.Revit.DB.Plumbing.PipingSystemType In PipingSystemTypeElements
                    If ReturnPipingSystemTypeID Is Nothing Then
                        ReturnPipingSystemTypeID = CurrentPipingSystem.Id
                    End If
                    If CurrentPipingSystem.SystemClassification = MEPSystemClassification.ReturnHydronic Then
                        ReturnPipingSystemTypeID = CurrentPipingSystem.Id
                        Exit For
                    End If
                Next

                Dim FlexPipeElement As Autodesk.Revit.DB.Plumbing.FlexPipe = Autodesk.Revit.DB.Plumbing.FlexPipe.Create(MyDoc, ReturnPipingSystemTypeID, MyTypeElement.Id, CurrentLocationInfo.CurrentLevel.Id, CurrentLocationInfo.StartTangent, CurrentLocationInfo.EndTangent, CurrentLocationInfo.CurvePointsList)
                If Not FlexPipeElement Is Nothing Then
                    ReturnID = FlexPipeElement.Id
                    If CurrentLocationInfo.StartConnectedElementGUIDs.Count > 0 Or CurrentLocationInfo.EndConnectedElementGUIDs.Count > 0 Then
                        Dim TempElementToConnect As ElementToConnect
                        TempElementToConnect = New ElementToConnect
                        TempElementToConnect.SourceElementGUID = CurrentLocationInfo.SourceElementGUID
                        TempElementToConnect.ElementGettingConnected = FlexPipeElement
                        TempElementToConnect.StartConnectedElementGUIDs = CurrentLocationInfo.StartConnectedElementGUIDs
                        TempElementToConnect.EndConnectedElementGUIDs = CurrentLocationInfo.EndConnectedElementGUIDs

                        ListOfElementsToConnect.Add(TempElementToConnect)
                    End If

                    NewElement = FlexPipeElement
                End If
                Exit Try
            End If

            Dim PipeTypeElement As Autodesk.Revit.DB.Plumbing.PipeType = TryCast(MyTypeElement, Autodesk.Revit.DB.Plumbing.PipeType)
            If Not PipeTypeElement Is Nothing Then
                ' Pipes repeat the flex-pipe system search and, like ducts, honour IsAPlaceholder.
                ' PipeTypeElement.Id is the id of MyTypeElement itself.
                Dim PipingSystemTypeElements = New FilteredElementCollector(MyDoc).OfClass(GetType(Autodesk.Revit.DB.Plumbing.PipingSystemType)).ToElements
                Dim ReturnPipingSystemTypeID As ElementId = Nothing
                For Each CurrentPipingSystem As Autodesk.Revit.DB.Plumbing.PipingSystemType In PipingSystemTypeElements
                    If ReturnPipingSystemTypeID Is Nothing Then
                        ReturnPipingSystemTypeID = CurrentPipingSystem.Id
                    End If
                    If CurrentPipingSystem.SystemClassification = MEPSystemClassification.ReturnHydronic Then
                        ReturnPipingSystemTypeID = CurrentPipingSystem.Id
                        Exit For
                    End If
                Next

                Dim PipeElement As Autodesk.Revit.DB.Plumbing.Pipe
                If IsAPlaceholder = False Then
                    PipeElement = Autodesk.Revit.DB.Plumbing.Pipe.Create(MyDoc, ReturnPipingSystemTypeID, PipeTypeElement.Id, CurrentLocationInfo.CurrentLevel.Id, NewLocation, EndPoint)
                Else
                    PipeElement = Autodesk.Revit.DB.Plumbing.Pipe.CreatePlaceholder(MyDoc, ReturnPipingSystemTypeID, PipeTypeElement.Id, CurrentLocationInfo.CurrentLevel.Id, NewLocation, EndPoint)
                End If
                If Not PipeElement Is Nothing Then
                    ReturnID = PipeElement.Id
                    If CurrentLocationInfo.StartConnectedElementGUIDs.Count > 0 Or CurrentLocationInfo.EndConnectedElementGUIDs.Count > 0 Then
                        Dim TempElementToConnect As ElementToConnect
                        TempElementToConnect = New ElementToConnect
                        TempElementToConnect.SourceElementGUID = CurrentLocationInfo.SourceElementGUID
                        TempElementToConnect.ElementGettingConnected = PipeElement
                        TempElementToConnect.StartConnectedElementGUIDs = CurrentLocationInfo.StartConnectedElementGUIDs
                        TempElementToConnect.EndConnectedElementGUIDs = CurrentLocationInfo.EndConnectedElementGUIDs

                        ListOfElementsToConnect.Add(TempElementToConnect)
                    End If

                    NewElement = PipeElement
                End If
                Exit Try
            End If

            Dim ConduitTypeElement As Autodesk.Revit.DB.Electrical.ConduitType = TryCast(MyTypeElement, Autodesk.Revit.DB.Electrical.ConduitType)
            If Not ConduitTypeElement Is Nothing Then
                ' Conduits, like cable trays, take only the two end points and the level id.
                Dim ConduitElement = Autodesk.Revit.DB.Electrical.Conduit.Create(MyDoc, ConduitTypeElement.Id, NewLocation, EndPoint, CurrentLocationInfo.CurrentLevel.Id)
                If Not ConduitElement Is Nothing Then
                    ReturnID = ConduitElement.Id
                    If CurrentLocationInfo.StartConnectedElementGUIDs.Count > 0 Or CurrentLocationInfo.EndConnectedElementGUIDs.Count > 0 Then
                        Dim TempElementToConnect As ElementToConnect
                        TempElementToConnect = New ElementToConnect
                        TempElementToConnect.SourceElementGUID = CurrentLocationInfo.SourceElementGUID
                        TempElementToConnect.ElementGettingConnected = ConduitElement
                        TempElementToConnect.StartConnectedElementGUIDs = CurrentLocationInfo.StartConnectedElementGUIDs
                        TempElementToConnect.EndConnectedElementGUIDs = CurrentLocationInfo.EndConnectedElementGUIDs

                        ListOfElementsToConnect.Add(TempElementToConnect)
                    End If
                    NewElement = ConduitElement
                End If
                Exit Try
            End If

            Dim WallTypeElement As WallType = TryCast(MyTypeElement, WallType)
            If Not WallTypeElement Is Nothing Then
                ' Walls, like railings, follow CurveToUse, so ARC and CIRCLE records give curved
                ' walls. Wall.Create with structural False takes no type argument, so the
                ' requested type is assigned straight afterwards.
                Dim WallElement As Wall = Wall.Create(MyDoc, CurveToUse, CurrentLocationInfo.CurrentLevel.Id, False)
                WallElement.WallType = WallTypeElement
                If Not WallElement Is Nothing Then
                    ReturnID = WallElement.Id
                    If CurrentLocationInfo.StartConnectedElementGUIDs.Count > 0 Or CurrentLocationInfo.EndConnectedElementGUIDs.Count > 0 Then
                        Dim TempElementToConnect As ElementToConnect
                        TempElementToConnect = New ElementToConnect
                        TempElementToConnect.SourceElementGUID = CurrentLocationInfo.SourceElementGUID
                        TempElementToConnect.ElementGettingConnected = WallElement
                        TempElementToConnect.StartConnectedElementGUIDs = CurrentLocationInfo.StartConnectedElementGUIDs
                        TempElementToConnect.EndConnectedElementGUIDs = CurrentLocationInfo.EndConnectedElementGUIDs

                        ListOfElementsToConnect.Add(TempElementToConnect)
                    End If

                    NewElement = WallElement
                End If
                Exit Try
            End If

            Dim FamilySymbolElement As FamilySymbol = TryCast(MyTypeElement, FamilySymbol)
            If Not FamilySymbolElement Is Nothing Then
                'Family Element
                If FamilySymbolElement.IsActive = False Then
                    ' A family symbol must be active before instances of it are placed; Regenerate
                    ' brings the document up to date after activation and before NewFamilyInstance
                    ' runs.
                    FamilySymbolElement.Activate()
                    MyDoc.Regenerate()
                End If

                Dim LineBasedStructuralTypeToUse As Autodesk.Revit.DB.Structure.StructuralType = Autodesk.Revit.DB.Structure.StructuralType.NonStructural
                ' Family instances always use the straight line, even for ARC and CIRCLE records.
                ' This also replaces CurveToUse for the railing test further down.
                CurveToUse = LineGeom

                Dim NewOrOldFamilyElement As FamilyInstance
                ' Category id -2002000 selects the overload that takes a Line and the active view,
                ' and the CType to Line holds because CurveToUse was just set to LineGeom. Other
                ' categories use the level-based overload, starting as non-structural.
                If MyTypeElement.Category.Id.IntegerValue = -2002000 Then
                    NewOrOldFamilyElement = MyDoc.Create.NewFamilyInstance(CType(CurveToUse, Line), FamilySymbolElement, MyDoc.ActiveView)
                Else

                    NewOrOldFamilyElement = MyDoc.Create.NewFamilyInstance(CurveToUse, FamilySymbolElement, CurrentLocationInfo.CurrentLevel, LineBasedStructuralTypeToUse)
                End If

                If NewOrOldFamilyElement Is Nothing Then
                    ' When placement returns Nothing, the structural type is retried in the order
                    ' Beam, Brace, Column, Footing, each only if the one before also returned
                    ' Nothing. An exception instead of Nothing ends the chain in the outer Catch.
                    LineBasedStructuralTypeToUse = Autodesk.Revit.DB.Structure.StructuralType.Beam
                    NewOrOldFamilyElement = MyDoc.Create.NewFamilyInstance(CurveToUse, FamilySymbolElement, CurrentLocationInfo.CurrentLevel, LineBasedStructuralTypeToUse)
                    If NewOrOldFamilyElement Is Nothing Then
                        LineBasedStructuralTypeToUse = Autodesk.Revit.DB.Structure.StructuralType.Brace
                        NewOrOldFamilyElement = MyDoc.Create.NewFamilyInstance(CurveToUse, FamilySymbolElement, CurrentLocationInfo.CurrentLevel, LineBasedStructuralTypeToUse)
                        If NewOrOldFamilyElement Is Nothing Then
                            LineBasedStructuralTypeToUse = Autodesk.Revit.DB.Structure.StructuralType.Column
                            NewOrOldFamilyElement = MyDoc.Create.NewFamilyInstance(CurveToUse, FamilySymbolElement, CurrentLocationInfo.CurrentLevel, LineBasedStructuralTypeToUse)
                            If NewOrOldFamilyElement Is Nothing Then
                                If NewOrOldFamilyElement Is Nothing Then
                                    LineBasedStructuralTypeToUse = Autodesk.Revit.DB.Structure.StructuralType.Footing
                                    NewOrOldFamilyElement = MyDoc.Create.NewFamilyInstance(CurveToUse, FamilySymbolElement, CurrentLocationInfo.CurrentLevel, LineBasedStructuralTypeToUse)
                                End If
                            End If
                        End If
                    End If
                End If
                If Not NewOrOldFamilyElement Is Nothing Then
                    If CurrentLocationInfo.StartConnectedElementGUIDs.Count > 0 Or CurrentLocationInfo.EndConnectedElementGUIDs.Count > 0 Then
                        Dim TempElementToConnect As ElementToConnect
                        TempElementToConnect = New ElementToConnect
                        TempElementToConnect.SourceElementGUID = CurrentLocationInfo.SourceElementGUID
                        TempElementToConnect.ElementGettingConnected = NewOrOldFamilyElement
                        TempElementToConnect.StartConnectedElementGUIDs = CurrentLocationInfo.StartConnectedElementGUIDs
                        TempElementToConnect.EndConnectedElementGUIDs = CurrentLocationInfo.EndConnectedElementGUIDs

                        ListOfElementsToConnect.Add(TempElementToConnect)
                    End If
                    NewElement = NewOrOldFamilyElement
                End If
                ' ReturnID is set here, not at creation, so it stays Nothing when all five
                ' attempts return Nothing.
                If Not NewOrOldFamilyElement Is Nothing Then ReturnID = NewOrOldFamilyElement.Id
            End If


            ' The family branch has no Exit Try, so a FamilySymbol also reaches this test, but it
            ' never passes it. A railing takes a CurveLoop holding only CurveToUse and is placed
            ' on the chosen level.
            Dim RailingTypeElement As Autodesk.Revit.DB.Architecture.RailingType = TryCast(MyTypeElement, Autodesk.Revit.DB.Architecture.RailingType)
            If Not RailingTypeElement Is Nothing Then
                Dim CLoop As New CurveLoop
                CLoop.Append(CurveToUse)
                Dim RailingElement = Railing.Create(MyDoc, CLoop, RailingTypeElement.Id, CurrentLocationInfo.CurrentLevel.Id)

                If Not RailingElement Is Nothing Then
                    ReturnID = RailingElement.Id
                    If CurrentLocationInfo.StartConnectedElementGUIDs.Count > 0 Or CurrentLocationInfo.EndConnectedElementGUIDs.Count > 0 Then
                        Dim TempElementToConnect As ElementToConnect
                        TempElementToConnect = New ElementToConnect
                        TempElementToConnect.SourceElementGUID = CurrentLocationInfo.SourceElementGUID
                        TempElementToConnect.ElementGettingConnected = RailingElement
                        TempElementToConnect.StartConnectedElementGUIDs = CurrentLocationInfo.StartConnectedElementGUIDs
                        TempElementToConnect.EndConnectedElementGUIDs = CurrentLocationInfo.EndConnectedElementGUIDs

                        ListOfElementsToConnect.Add(TempElementToConnect)
                    End If
                    NewElement = RailingElement
                End If
                Exit Try
            End If
        Catch ex As Exception
        End Try
        ' Parameter Transfer
        If TabControl1.SelectedIndex = 3 Then
            ' Parameter transfer needs the fourth tab (SelectedIndex 3), a created element and
            ' both parameter names filled in. The non-short-circuit And evaluates all three tests,
            ' which is harmless here because none of them can throw.
            If Not NewElement Is Nothing And ComboBoxTransfer2Parameter.Text <> "" And ComboBoxTransferFromParameter.Text <> "" Then
                ' The source element is found by document name and element id from the location
                ' record; if either lookup fails, the transfer is skipped silently.
                Dim myFromDoc As Document = GetDocumentFromDocumentName(CurrentLocationInfo.SourceElementDocumentName)
                If Not myFromDoc Is Nothing Then
                    If Not CurrentLocationInfo.SourceElementID Is Nothing Then
                        Dim myFromElement As Element = myFromDoc.GetElement(CurrentLocationInfo.SourceElementID)
                        If Not myFromElement Is Nothing Then
                            ' The value travels as a string: it is read from the named source
                            ' parameter or property and written to the named parameter on the new
                            ' element in MyDoc.
                            Dim myParameterValue As String = GetParameterOrPropertyValue(myFromElement, ComboBoxTransferFromParameter.Text, myFromDoc, "Either", False)
                            Call WriteElementParameters(NewElement, "Both", True, ComboBoxTransfer2Parameter.Text, myParameterValue, Nothing, MyDoc, -1)
                        End If
                    End If
                End If

            End If
        End If

        ' Nothing when no element was created, including when an exception was swallowed before
        ' ReturnID was assigned.
        Return ReturnID
    End Function

End Class
