' Reads Revit documents to name a model by its central or local file, collect the instances of a
' category, find the room at a point across a list of documents, average geometry vertices into a
' center point, and locate a viewport's sheet and its position on that sheet. The room lookup
' moves the search point into each listed document's coordinates and maps the element's phase into
' that document's phase before asking the document for a room. The center calculation runs from
' GetCenterOfObjectGeometry through GetGeometryVertices, which recurses into nested instances,
' down to GetCurveEndpoints. Sheet lookups share the GlobalSheetElementResult collection, which is
' filled once and then reused. The position methods return sheet points whose near-zero
' coordinates are snapped to exactly zero.
Option Explicit On
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI.Events
Imports System.Math
Imports System
Imports System.Data.SqlClient
Partial Public Class GeneralTools

    ''' <summary>
    ''' Returns only the file name with its extension. For workshared documents that have a central
    ''' path, the name comes from the central model's user-visible path; otherwise it comes from the
    ''' document's own PathName.
    ''' </summary>
    Private Function GetDocCentralName(ByVal CurrentDoc As Document) As String
        Dim strDocCentralName As String
        strDocCentralName = Nothing
        If CurrentDoc.IsWorkshared Then
            If CurrentDoc.GetWorksharingCentralModelPath IsNot Nothing Then
                strDocCentralName = ModelPathUtils.ConvertModelPathToUserVisiblePath(CurrentDoc.GetWorksharingCentralModelPath)
            End If
        End If
        ' In VB, comparing a string with "= Nothing" is also true when the string is empty, so a
        ' missing or empty central path falls back to the local PathName.
        If strDocCentralName = Nothing Then strDocCentralName = CurrentDoc.PathName
        If strDocCentralName <> Nothing Then
            strDocCentralName = System.IO.Path.GetFileName(strDocCentralName)
        End If
        Return strDocCentralName
    End Function
    ''' <summary>
    ''' The class filter is inverted because its second argument is True. Element types are
    ''' therefore excluded and only instances of the category are returned, for example placed doors
    ''' rather than door types.
    ''' </summary>
    Friend Function ReturnElementCollectionFromCategory(ByVal CurrentCategory As BuiltInCategory, ByVal CurrentDocument As Document) As ICollection(Of Element)
        Dim collector As New FilteredElementCollector(CurrentDocument)
        Dim categoryFilter As New ElementCategoryFilter(CurrentCategory)
        Dim typeFilter = New ElementClassFilter(GetType(ElementType), True)
        Dim newFilter As New LogicalAndFilter(categoryFilter, typeFilter)
        Return collector.WherePasses(newFilter).ToElements
    End Function


    ''' <summary>
    ''' Searches each listed document in order and returns the first room found at the point.
    ''' Nothing is returned for a null point, or when no document yields a room.
    ''' </summary>
    Private Function GetRoomFromXYZ(ByVal CurrentXYZ As XYZ, ByVal ListofDocumentsWithRooomSpaceLists As List(Of GeneralTools.DocumentWithRooomSpaceLists), ByVal CurrentElement As Element) As Element
        Dim ReturnRoomElement As Element
        ReturnRoomElement = Nothing
        If CurrentXYZ Is Nothing Then Return ReturnRoomElement
        Dim TempRoom As Autodesk.Revit.DB.Architecture.Room
        TempRoom = Nothing
        ' Stores the host's link instances in the shared ListOfLinkedModelElements field,
        ' replacing its previous contents on every call.
        ListOfLinkedModelElements = New FilteredElementCollector(CurrentElement.Document).OfCategory(BuiltInCategory.OST_RvtLinks).ToElements
        For Each MyModelDocument In ListofDocumentsWithRooomSpaceLists
            Dim CurrentDoc As Autodesk.Revit.DB.Document = MyModelDocument.DocumentElement
            Dim ModelSearchPoint As XYZ = CurrentXYZ
            ' When a link transform exists, the point is moved into link coordinates in two steps:
            ' the link's rotation is undone about the transform origin, then the list entry's
            ' DocumentTransform offset is subtracted.
            Dim MyTransform As Transform = GetLinkTransform(MyModelDocument.DocumentElement, CurrentElement.Document)
            If Not MyTransform Is Nothing Then
                'rotate 
                Dim Angle As Double = Atan2(MyTransform.BasisX.Y, MyTransform.BasisX.X)
                Dim Location As XYZ = MyTransform.Origin
                Dim RotateTransform = Transform.CreateRotationAtPoint(XYZ.BasisZ, -Angle, Location)
                ModelSearchPoint = RotateTransform.OfPoint(ModelSearchPoint)
                ModelSearchPoint = New XYZ(ModelSearchPoint.X - MyModelDocument.DocumentTransform.X, ModelSearchPoint.Y - MyModelDocument.DocumentTransform.Y, ModelSearchPoint.Z - MyModelDocument.DocumentTransform.Z)
            End If
            ' Stays empty when no link matches, which skips the phase mapping below.
            Dim CurrentLinkPhaseMap As New Dictionary(Of ElementId, ElementId)
            ' A link counts as this document's link when its type name occurs in the document's
            ' PathName, and the first such link wins.
            For Each MyLinkElement In ListOfLinkedModelElements
                Dim CurrentInstance As Instance = TryCast(MyLinkElement, Instance)
                If Not CurrentInstance Is Nothing Then
                    ' Get the name of the Revit link instance
                    Dim RevitElementType As Element = CurrentElement.Document.GetElement(CurrentInstance.GetTypeId)
                    Dim FileType As String = RevitElementType.Name

                    ' Determine if the full path name of the link contains our file type string.
                    ' If so, then this is our Revit link instance
                    If CurrentDoc.PathName.Contains(FileType) Then
                        Dim CurrentRevitLinkType As RevitLinkType = TryCast(RevitElementType, RevitLinkType)
                        ' The phase map pairs host phase ids with the linked document's phase ids,
                        ' and is used below to translate the element's phase.
                        CurrentLinkPhaseMap = CurrentRevitLinkType.GetPhaseMap
                        Exit For
                    End If
                End If
            Next

            If Not CurrentElement Is Nothing Then
                Dim WorksetId As ElementId = Nothing
                ' The element's phase parameter is read by numeric built-in id, one id for rooms
                ' and spaces and another for other elements, and then the first id is tried again
                ' for any element. Each successful TryGetValue overwrites WorksetId, so it holds a
                ' linked phase id. Exceptions here are discarded and the search goes on with the
                ' listed phases.
                If CurrentLinkPhaseMap.Count > 0 Then
                    Try
                        Dim CurrentSpace As Autodesk.Revit.DB.Mechanical.Space = TryCast(CurrentElement, Autodesk.Revit.DB.Mechanical.Space)
                        Dim CurrentRoom As Autodesk.Revit.DB.Architecture.Room = TryCast(CurrentElement, Autodesk.Revit.DB.Architecture.Room)
                        Dim tempParam As Parameter
                        If Not CurrentSpace Is Nothing Or Not CurrentRoom Is Nothing Then
                            tempParam = CurrentElement.Parameter(CType(-1012113, BuiltInParameter))
                            If Not tempParam Is Nothing Then CurrentLinkPhaseMap.TryGetValue(tempParam.AsElementId, WorksetId)
                        Else
                            tempParam = CurrentElement.Parameter(CType(-1012100, BuiltInParameter))
                            If Not tempParam Is Nothing Then CurrentLinkPhaseMap.TryGetValue(tempParam.AsElementId, WorksetId)
                        End If
                        If Not CurrentElement.Parameter(CType(-1012113, BuiltInParameter)) Is Nothing Then CurrentLinkPhaseMap.TryGetValue(CurrentElement.Parameter(CType(-1012113, BuiltInParameter)).AsElementId, WorksetId)
                    Catch ex As Exception

                    End Try

                End If
                Dim PhaseFromID As Element = Nothing
                ' The mapped phase is tried first because GetRoomAtPoint only reports rooms that
                ' exist in the phase it is given.
                If Not WorksetId Is Nothing Then PhaseFromID = CurrentDoc.GetElement(WorksetId)
                If Not PhaseFromID Is Nothing Then
                    TempRoom = CurrentDoc.GetRoomAtPoint(ModelSearchPoint, PhaseFromID)
                    If Not TempRoom Is Nothing Then
                        ReturnRoomElement = TempRoom
                        Return ReturnRoomElement
                    End If
                End If
                ' Otherwise each phase stored for the document is tried in list order, and the
                ' first phase that holds a room at the point wins.
                For Each MyPhase In MyModelDocument.ListOfPhases
                    TempRoom = CurrentDoc.GetRoomAtPoint(ModelSearchPoint, MyPhase)
                    If Not TempRoom Is Nothing Then
                        ReturnRoomElement = TempRoom
                        Return ReturnRoomElement
                    End If
                Next
            End If
            ' As a last resort, a room counts as a match only when its location point coincides
            ' with the search point within IsAlmostEqualTo's tolerance. Rooms without a point
            ' location throw, and the Catch skips them.
            If TempRoom Is Nothing Then
                For Each MyRoom In MyModelDocument.ListOfRooms
                    Try
                        Dim CurrentRoom As Autodesk.Revit.DB.Architecture.Room = TryCast(MyRoom, Autodesk.Revit.DB.Architecture.Room)
                        Dim MyRoomLocation As LocationPoint = TryCast(MyRoom.Location, LocationPoint)
                        Dim RoomPointLoc As XYZ = New XYZ(MyRoomLocation.Point.X, MyRoomLocation.Point.Y, MyRoomLocation.Point.Z)
                        If ModelSearchPoint.IsAlmostEqualTo(RoomPointLoc) Then
                            TempRoom = CurrentRoom
                            ReturnRoomElement = TempRoom
                            Return ReturnRoomElement
                        End If
                    Catch ex As Exception
                        Dim stop9 As String = ""
                    End Try


                Next
            End If
        Next
        ' Every found room returns early, so reaching this line yields Nothing.
        ReturnRoomElement = TempRoom
        Return ReturnRoomElement
    End Function

    ''' <summary>
    ''' Averages the element's de-duplicated geometry vertices. For example, a square with corners
    ''' (0,0,0), (2,0,0), (2,2,0) and (0,2,0) gives (1,1,0). The origin is returned when no vertices
    ''' are found or when geometry extraction throws.
    ''' </summary>
    Public Function GetCenterOfObjectGeometry(ByVal currentElement As Element, ByVal MyDoc As Document) As XYZ
        Dim centerCurve As New XYZ(0, 0, 0)
        Try

            ' options to compute vertices
            Dim geoOptions As Options = MyDoc.Application.Create.NewGeometryOptions()
            ' Fine detail and non-visible objects are included, so the average covers all the
            ' geometry the element carries rather than only what a view would draw.
            geoOptions.ComputeReferences = True
            geoOptions.DetailLevel = ViewDetailLevel.Fine
            geoOptions.IncludeNonVisibleObjects = True
            Dim geoElement As GeometryElement
            geoElement = currentElement.Geometry(geoOptions)
            Dim vertices As New List(Of XYZ)
            vertices = GetGeometryVertices(geoElement)
            ' calculate geometry center
            Dim cX As Double = 0
            Dim cY As Double = 0
            Dim cZ As Double = 0
            For Each vertexPoint As XYZ In vertices
                cX = cX + vertexPoint.X
                cY = cY + vertexPoint.Y
                cZ = cZ + vertexPoint.Z
            Next
            ' Guards against division by zero when the element has no usable geometry.
            If vertices.Count > 0 Then
                centerCurve = New XYZ(cX / vertices.Count, cY / vertices.Count, cZ / vertices.Count)
            End If

        Catch ex As Exception
            Dim MyString As String = ex.Message
            Dim stop9 As String = ""
        End Try

        Return centerCurve
    End Function

    ''' <summary>
    ''' Collects points from solid edges and loose curves, recursing into geometry instances, then
    ''' removes near-duplicates. If an exception stops collection, the points gathered so far are
    ''' still de-duplicated and returned.
    ''' </summary>
    Public Function GetGeometryVertices(ByVal geoElement As GeometryElement) As List(Of XYZ)
        Dim tempArray As New List(Of XYZ)
        Try
            For Each geoObject As GeometryObject In geoElement
                Dim solidObject As Solid = TryCast(geoObject, Solid)
                If Not solidObject Is Nothing Then
                    For Each solidEdge As Edge In solidObject.Edges
                        Dim edgeCurve As Curve = solidEdge.AsCurve()
                        ' Adjacent edges share corner points, so each corner is added several
                        ' times here and is removed by the de-duplication below.
                        tempArray.AddRange(GetCurveEndpoints(edgeCurve))
                    Next
                End If
                Dim curveObject As Curve = TryCast(geoObject, Curve)
                If Not curveObject Is Nothing Then
                    tempArray.AddRange(GetCurveEndpoints(curveObject))
                End If
                Dim instanceObject As GeometryInstance = TryCast(geoObject, GeometryInstance)
                If Not instanceObject Is Nothing Then
                    ' The nested instance geometry is walked with the same rules as the top level.
                    tempArray.AddRange(GetGeometryVertices(instanceObject.GetInstanceGeometry()))
                End If
            Next
        Catch ex As Exception
            Dim MyString As String = ex.Message
            Dim stop9 As String = ""
        End Try

        ' De-duplication compares every point against every point already kept: a point is kept
        ' only if no kept point is almost equal to it. The first occurrence therefore survives and
        ' the original order is preserved.
        Dim FinalList As New List(Of XYZ)
        For Each MyPoint As XYZ In tempArray
            Dim Found As Boolean = False
            For Each TestPoint As XYZ In FinalList
                If TestPoint.IsAlmostEqualTo(MyPoint) Then Found = True
            Next
            If Not Found Then FinalList.Add(MyPoint)
        Next

        Return FinalList
    End Function

    ' return back a list of start and end points for an input curve
    Public Function GetCurveEndpoints(ByVal geoCurve As Curve) As List(Of XYZ)
        Dim pointsArray As New List(Of XYZ)
        ' Only lines, arcs, ellipses, NURBS splines and Hermite splines contribute points; any
        ' other curve type returns an empty list. A failure reading the second endpoint leaves
        ' just the start point in the list.
        If TypeOf geoCurve Is Line Then
            Dim lineCurve As Autodesk.Revit.DB.Line = TryCast(geoCurve, Autodesk.Revit.DB.Line)
            pointsArray.Add(lineCurve.GetEndPoint(0))
            Try
                pointsArray.Add(lineCurve.GetEndPoint(1))
            Catch ex As Exception
            End Try
        ElseIf TypeOf geoCurve Is Arc Then
            Dim arcCurve As Arc = TryCast(geoCurve, Arc)
            pointsArray.Add(arcCurve.GetEndPoint(0))
            Try
                pointsArray.Add(arcCurve.GetEndPoint(1))
            Catch ex As Exception
            End Try
        ElseIf TypeOf geoCurve Is Ellipse Then
            Dim elipseCurve As Ellipse = TryCast(geoCurve, Ellipse)
            pointsArray.Add(elipseCurve.GetEndPoint(0))
            Try
                pointsArray.Add(elipseCurve.GetEndPoint(1))
            Catch ex As Exception
            End Try
        ElseIf TypeOf geoCurve Is NurbSpline Then
            Dim nurbSplineCurve As NurbSpline = TryCast(geoCurve, NurbSpline)
            pointsArray.Add(nurbSplineCurve.GetEndPoint(0))
            Try
                pointsArray.Add(nurbSplineCurve.GetEndPoint(1))
            Catch ex As Exception
            End Try
        ElseIf TypeOf geoCurve Is HermiteSpline Then
            Dim hermiteCurve As HermiteSpline = TryCast(geoCurve, HermiteSpline)
            pointsArray.Add(hermiteCurve.GetEndPoint(0))
            Try
                pointsArray.Add(hermiteCurve.GetEndPoint(1))
            Catch ex As Exception
            End Try
        End If

        Return pointsArray
    End Function


    ''' <summary>
    ''' Matches a sheet by both the name and the number read from the viewport's parameters. The
    ''' parameters are looked up through the localized labels of two built-in parameters so that the
    ''' by-name search can find them. The first match is returned, or Nothing if none matches.
    ''' </summary>
    Public Function GetViewSheetFromViewport(ByVal MyTempViewPortElement As Element, ByVal MyDoc As Document) As ViewSheet
        Dim FoundViewSheet As ViewSheet = Nothing
        Dim SheetNumber As String = GetParameterValuebyName(MyTempViewPortElement, LabelUtils.GetLabelFor(CType(-1006601, BuiltInParameter)), MyDoc, "Instance")
        Dim SheetName As String = GetParameterValuebyName(MyTempViewPortElement, LabelUtils.GetLabelFor(CType(-1007400, BuiltInParameter)), MyDoc, "Instance")
        ' The sheet collection is gathered once into the shared GlobalSheetElementResult, and
        ' later calls reuse it whatever document they pass.
        If GlobalSheetElementResult Is Nothing Then
            Dim collector As New FilteredElementCollector(MyDoc)
            Dim categoryFilter As New ElementCategoryFilter(BuiltInCategory.OST_Sheets)
            ' The same inverted class filter keeps sheet instances and drops element types.
            Dim typeFilter = New ElementClassFilter(GetType(ElementType), True)
            Dim newFilter As New LogicalAndFilter(categoryFilter, typeFilter)
            GlobalSheetElementResult = collector.WherePasses(newFilter).ToElements
        End If
        For Each oElement As Element In GlobalSheetElementResult
            Dim tempSheetView As ViewSheet = TryCast(oElement, ViewSheet)
            If oElement.Name = SheetName And tempSheetView.SheetNumber = SheetNumber Then
                FoundViewSheet = tempSheetView
                Exit For
            End If
        Next
        Return FoundViewSheet
    End Function


    ''' <summary>
    ''' Returns an anchor point chosen by AlignmentSelection. Any unrecognized value, including
    ''' "BottomLeft", falls through to the minimum corner.
    ''' </summary>
    Public Function GetViewPositionOnSheetFromCrop(ByVal OriginalView As View, ByVal MyViewPort As Viewport, ByVal MySheetView As ViewSheet, ByVal AlignmentSelection As String, ByVal AsSubTransaction As Boolean, ByVal MyDoc As Document) As XYZ
        Dim StartingPoint As New XYZ(0, 0, 0)
        Dim MyCropBox As BoundingBoxXYZ
        MyCropBox = OriginalView.CropBox
        ' Without an active crop box, the viewport's box outline is used. That outline is already
        ' in sheet coordinates, so no scaling is applied.
        If MyCropBox Is Nothing Or Not OriginalView.CropBoxActive Then
            Dim MyBoundingOutline As Outline = MyViewPort.GetBoxOutline
            If AlignmentSelection = "TopLeft" Then
                StartingPoint = New XYZ(MyBoundingOutline.MinimumPoint.X, MyBoundingOutline.MaximumPoint.Y, 0)
            ElseIf AlignmentSelection = "TopCenter" Then
                StartingPoint = New XYZ((MyBoundingOutline.MinimumPoint.X + MyBoundingOutline.MaximumPoint.X) / 2, MyBoundingOutline.MaximumPoint.Y, 0)
            ElseIf AlignmentSelection = "TopRight" Then
                StartingPoint = New XYZ(MyBoundingOutline.MaximumPoint.X, MyBoundingOutline.MaximumPoint.Y, 0)
            ElseIf AlignmentSelection = "MiddleLeft" Then
                StartingPoint = New XYZ(MyBoundingOutline.MinimumPoint.X, (MyBoundingOutline.MinimumPoint.Y + MyBoundingOutline.MaximumPoint.Y) / 2, 0)
            ElseIf AlignmentSelection = "MiddleCenter" Then
                StartingPoint = (MyBoundingOutline.MaximumPoint + MyBoundingOutline.MinimumPoint) / 2
            ElseIf AlignmentSelection = "MiddleRight" Then
                StartingPoint = New XYZ(MyBoundingOutline.MaximumPoint.X, (MyBoundingOutline.MinimumPoint.Y + MyBoundingOutline.MaximumPoint.Y) / 2, 0)
            ElseIf AlignmentSelection = "BottomCenter" Then
                StartingPoint = New XYZ((MyBoundingOutline.MinimumPoint.X + MyBoundingOutline.MaximumPoint.X) / 2, MyBoundingOutline.MinimumPoint.Y, 0)
            ElseIf AlignmentSelection = "BottomRight" Then
                StartingPoint = New XYZ(MyBoundingOutline.MaximumPoint.X, MyBoundingOutline.MinimumPoint.Y, 0)
            Else
                StartingPoint = MyBoundingOutline.MinimumPoint
            End If

        Else
            ' The crop box is in the view's own coordinates, so the chosen corner is divided by
            ' the view scale and then offset by the origin of the viewport's projection-to-sheet
            ' transform. For example, TopLeft with Min.X -50, Max.Y 100, scale 100 and origin (1,
            ' 0.5) gives (0.5, 1.5).
            If AlignmentSelection = "TopLeft" Then
                StartingPoint = New XYZ(MyCropBox.Min.X, MyCropBox.Max.Y, 0)
            ElseIf AlignmentSelection = "TopCenter" Then
                StartingPoint = New XYZ((MyCropBox.Min.X + MyCropBox.Max.X) / 2, MyCropBox.Max.Y, 0)
            ElseIf AlignmentSelection = "TopRight" Then
                StartingPoint = New XYZ(MyCropBox.Max.X, MyCropBox.Max.Y, 0)
            ElseIf AlignmentSelection = "MiddleLeft" Then
                StartingPoint = New XYZ(MyCropBox.Min.X, (MyCropBox.Min.Y + MyCropBox.Max.Y) / 2, 0)
            ElseIf AlignmentSelection = "MiddleCenter" Then
                StartingPoint = (MyCropBox.Max + MyCropBox.Min) / 2
            ElseIf AlignmentSelection = "MiddleRight" Then
                StartingPoint = New XYZ(MyCropBox.Max.X, (MyCropBox.Min.Y + MyCropBox.Max.Y) / 2, 0)
            ElseIf AlignmentSelection = "BottomCenter" Then
                StartingPoint = New XYZ((MyCropBox.Min.X + MyCropBox.Max.X) / 2, MyCropBox.Min.Y, 0)
            ElseIf AlignmentSelection = "BottomRight" Then
                StartingPoint = New XYZ(MyCropBox.Max.X, MyCropBox.Min.Y, 0)
            Else
                StartingPoint = MyCropBox.Min
            End If
            Dim MyScale As Double
            MyScale = OriginalView.Scale
            StartingPoint = New XYZ(StartingPoint.X / MyScale, StartingPoint.Y / MyScale, 0)

            Dim projToSheet As Transform = MyViewPort.GetProjectionToSheetTransform()
            StartingPoint = StartingPoint.Add(projToSheet.Origin)

        End If

        ' Coordinates that round to zero at six decimals are snapped to exactly zero. Rebuilding
        ' the point also sets Z to 0, which matters for MiddleCenter and the default case in the
        ' outline branch, where Z comes from the box.
        If Round(StartingPoint.X, 6) = 0 Then StartingPoint = New XYZ(0, StartingPoint.Y, 0)
        If Round(StartingPoint.Y, 6) = 0 Then StartingPoint = New XYZ(StartingPoint.X, 0, 0)
        Return StartingPoint
    End Function
    ''' <summary>
    ''' Measures the viewport's lower-left outline corner from the lower-left corner of a title
    ''' block on the sheet. For example, a title block minimum of (0.1, 0.05) and an outline minimum
    ''' of (0.5, 0.3) give (0.4, 0.25). The origin is returned for elements that are not viewports,
    ''' or when the viewport has no bounding box on the sheet.
    ''' </summary>
    Public Function GetViewPositionOnSheet(ByVal CurrentViewElement As Element, ByVal MySheetView As ViewSheet, ByVal AsSubTransaction As Boolean, ByVal MyDoc As Document) As XYZ
        Dim StartingPoint As New XYZ(0, 0, 0)

        ' Only the first title block found on the sheet serves as the reference corner.
        Dim ElementSheetBorder As Element = New FilteredElementCollector(MyDoc, MySheetView.Id).OfCategory(BuiltInCategory.OST_TitleBlocks).FirstElement()

        Dim SheetSize As BoundingBoxXYZ = ElementSheetBorder.BoundingBox(MySheetView)
        Dim OriginalSheetXX = SheetSize.Min.X
        Dim OriginalSheetXY = SheetSize.Min.Y

        Dim ElementBeingDefined = TryCast(CurrentViewElement, Autodesk.Revit.DB.Viewport)
        If ElementBeingDefined Is Nothing Then Return StartingPoint
        Dim OriginalViewLocation As XYZ

        Dim BoundingOutline As Outline = ElementBeingDefined.GetBoxOutline 'this is the box of the viewport itself
        OriginalViewLocation = BoundingOutline.MinimumPoint

        Dim FinalXPosition As Double = 0
        Dim FinalYPosition As Double = 0

        Dim VPNearestPoints As BoundingBoxXYZ = ElementBeingDefined.BoundingBox(MySheetView)
        If Not VPNearestPoints Is Nothing Then
            Dim VPSFarestXPoint As XYZ = VPNearestPoints.Max
            FinalXPosition = (OriginalViewLocation.X - OriginalSheetXX)
            FinalYPosition = (OriginalViewLocation.Y - OriginalSheetXY)

            ' Offsets that round to zero at six decimals are snapped to exactly zero, the same as
            ' in GetViewPositionOnSheetFromCrop.
            If Round(FinalXPosition, 6) = 0 Then FinalXPosition = 0
            If Round(FinalYPosition, 6) = 0 Then FinalYPosition = 0
            StartingPoint = New XYZ(FinalXPosition, FinalYPosition, 0)
        Else

            Dim stop1 = ""

        End If
        If StartingPoint Is Nothing Then
            Dim CurrentView As BoundingBoxXYZ = CurrentViewElement.BoundingBox(MySheetView)
            Dim CurrentViewPort As Autodesk.Revit.DB.Viewport = TryCast(CurrentViewElement, Autodesk.Revit.DB.Viewport)
            If Not CurrentView Is Nothing Then StartingPoint = CurrentView.Min
        End If
        Return StartingPoint
    End Function

End Class
