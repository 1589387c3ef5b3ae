' Gathers distinct vertex points from Revit element geometry, finds the sheet that holds a
' viewport, and works out a viewport's position on that sheet. GetGeometryVertices walks solids,
' curves and nested instances, and hands each curve to GetCurveEndpoints before removing
' near-duplicate points. GetViewSheetFromViewport matches the viewport's sheet number and sheet
' name parameters against the sheets in GlobalSheetElementResult. GetViewPositionOnSheet measures
' the sheet outline with its viewports temporarily deleted, rolls that change back, and reports
' the viewport's box outline minimum relative to that corner.
Imports System.Diagnostics.CodeAnalysis
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports DB = Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.DB.Analysis
Imports Autodesk.Revit.ApplicationServices
Imports System.Runtime.InteropServices

Partial Public Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' A null geometry element gives an empty list. Solids contribute their edge endpoints,
    ''' stand-alone curves their own endpoints, and geometry instances are searched again through
    ''' GetInstanceGeometry, which returns the instance's geometry already transformed into the
    ''' instance's placement.
    ''' </summary>
    Private Function GetGeometryVertices(ByVal geoElement As GeometryElement) As List(Of XYZ)
        Dim points As New List(Of XYZ)()
        If geoElement Is Nothing Then Return points
        Try

            For Each geoObject As GeometryObject In geoElement
                Dim solid As Solid = TryCast(geoObject, Solid)
                If solid IsNot Nothing Then
                    ' Solid
                    ' Collect the solid's edges.
                    For Each edge As Edge In solid.Edges
                        Dim edgeCurve As Curve = edge.AsCurve()
                        points.AddRange(GetCurveEndpoints(edgeCurve))
                    Next
                End If

                Dim curve As Curve = TryCast(geoObject, Curve)
                If curve IsNot Nothing Then
                    ' Stand-alone curve (very unlikely to occur in an element's geometry).
                    points.AddRange(GetCurveEndpoints(curve))
                End If
                Dim geoInst As GeometryInstance = TryCast(geoObject, GeometryInstance)
                If geoInst IsNot Nothing Then

                    ' Instance. Recurse into the instance's geometry.
                    points.AddRange(GetGeometryVertices(geoInst.GetInstanceGeometry()))
                End If
            Next

        Catch ex As Exception
            ' The exception is swallowed, so the points collected before the failure are still
            ' deduplicated and returned.
            Dim ExceptionErrorMessage As String = ex.Message()
            Dim test As String = ExceptionErrorMessage
        End Try

        ' Remove any duplicates; this can easily occur e.g. as a box's edges share endpoints with the corners.
        Dim DistinctPoints As List(Of XYZ) = New List(Of XYZ)
        ' Each point is compared with every point kept so far using IsAlmostEqualTo, which allows
        ' a small tolerance. The first occurrence is kept and the original order is preserved. For
        ' example, a box solid has 12 edges, which gives 24 endpoints but only 8 distinct corners.
        For Each GeoPointOnCurve2 In points
            Dim PointExist As Boolean = False
            For Each DistinctPoint In DistinctPoints
                If DistinctPoint.IsAlmostEqualTo(GeoPointOnCurve2) Then
                    PointExist = True
                End If
            Next
            If PointExist = False Then
                DistinctPoints.Add(GeoPointOnCurve2)
            End If
        Next
        Return DistinctPoints
    End Function

    ''' <summary>
    ''' Only Line, Arc, Ellipse, NurbSpline and HermiteSpline give points, and any other curve type
    ''' returns an empty list. The second endpoint is read inside a Try, so if that read fails the
    ''' start point is still returned on its own.
    ''' </summary>
    Private Function GetCurveEndpoints(ByVal geoCurve As Curve) As List(Of XYZ)

        Dim points As List(Of XYZ) = New List(Of XYZ)
        If TypeOf geoCurve Is Line Then
            Dim line As Line = TryCast(geoCurve, Line)
            points.Add(line.GetEndPoint(0))
            Try
                points.Add(line.GetEndPoint(1))
            Catch ex As Exception
                Dim exceptionerrormessage = ""
            End Try
        ElseIf TypeOf geoCurve Is Arc Then
            Dim arc As Arc = TryCast(geoCurve, Arc)

            ' An unbound arc is a full circle and has no endpoints, so its center stands in as the
            ' single point.
            If arc.IsBound Then
                points.Add(arc.GetEndPoint(0))
                Try
                    points.Add(arc.GetEndPoint(1))
                Catch ex As Exception
                    Dim exceptionerrormessage = ""
                End Try
            Else
                points.Add(arc.Center)
            End If
        ElseIf TypeOf geoCurve Is Ellipse Then
            Dim ellipse As Ellipse = TryCast(geoCurve, Ellipse)
            points.Add(ellipse.GetEndPoint(0))
            Try
                points.Add(ellipse.GetEndPoint(1))
            Catch ex As Exception
                Dim exceptionerrormessage = ""
            End Try
        ElseIf TypeOf geoCurve Is NurbSpline Then
            Dim Nurbs As NurbSpline = TryCast(geoCurve, NurbSpline)
            points.Add(Nurbs.GetEndPoint(0))
            Try
                points.Add(Nurbs.GetEndPoint(1))
            Catch ex As Exception
                Dim exceptionerrormessage = ""
            End Try
        ElseIf TypeOf geoCurve Is HermiteSpline Then
            Dim hermite As HermiteSpline = TryCast(geoCurve, HermiteSpline)
            points.Add(hermite.GetEndPoint(0))
            Try
                points.Add(hermite.GetEndPoint(1))
            Catch ex As Exception
                Dim exceptionerrormessage = ""
            End Try
        End If
        Return points
    End Function

    ''' <summary>
    ''' Both the sheet number and the sheet name are read from the viewport using the display labels
    ''' of the built-in parameters. The first sheet whose name and number both match is returned,
    ''' and the result is Nothing when no sheet matches.
    ''' </summary>
    Private Function GetViewSheetFromViewport(MyTempViewPortElement As Element) As ViewSheet
        Dim ReturnValue As ViewSheet = Nothing
        Dim MyTempViewPortElementSheetNumber As String = GetParameterValuebyName(MyTempViewPortElement, LabelUtils.GetLabelFor(BuiltInParameter.VIEWPORT_SHEET_NUMBER), MyDoc, "Instance", False)
        Dim MyTempViewPortElementSheetName As String = GetParameterValuebyName(MyTempViewPortElement, LabelUtils.GetLabelFor(BuiltInParameter.SHEET_NAME), MyDoc, "Instance", False)

        For Each MyTempSheetElement In GlobalSheetElementResult
            Dim MyTempSheetView As ViewSheet = TryCast(MyTempSheetElement, ViewSheet)

            If MyTempSheetView.Name = MyTempViewPortElementSheetName And MyTempSheetView.SheetNumber = MyTempViewPortElementSheetNumber Then
                ReturnValue = MyTempSheetView
                Exit For
            End If
        Next
        Return ReturnValue
    End Function

    Private Function GetViewPositionOnSheet(CurrentViewElement As Element, MySheetView As ViewSheet, AsSubTransaction As Boolean, MyDoc As Document) As XYZ
        ' This bounding-box minimum in sheet coordinates is the result whenever the element is not
        ' a Viewport.
        Dim ReturnValue As XYZ = CurrentViewElement.BoundingBox(MySheetView).Min
        'add code to find displacement of sheet location which can occur from a viewtype collision or a rename of the view using the full titleblock window display
        Dim SheetViewport As Viewport = TryCast(CurrentViewElement, Viewport)
        'only the true sheet location origin gets the correct bounding box size
        Dim SheetOutline As BoundingBoxUV = MySheetView.Outline
        Dim SheetMinX As Double = SheetOutline.Min.U
        Dim SheetMinY As Double = SheetOutline.Min.V
        Dim FoundPosition As Boolean = False

        If FoundPosition = False Then
            ' A SubTransaction needs a transaction that is already open, so callers that are
            ' inside a transaction pass True. Callers outside one get their own Transaction
            ' instead.
            If AsSubTransaction = False Then
                Dim Transaction1 As New Transaction(MyDoc, "SheetLocationFind")
                If Transaction1.Start = TransactionStatus.Started Then
                    'delete all viewport elements that allow sheet use
                    For Each MyTempElement In MySheetView.GetAllViewports
                        ' Deleting every viewport lets the outline be read for the bare sheet. The
                        ' rollback then restores the viewports and leaves the document unchanged.
                        ' If Start fails, the outline values read earlier are kept.
                        MyDoc.Delete(MyTempElement)
                    Next
                    SheetMinX = MySheetView.Outline.Min.U
                    SheetMinY = MySheetView.Outline.Min.V
                    Transaction1.RollBack()
                End If
            Else
                Dim SubTransaction1 As New SubTransaction(MyDoc)
                If SubTransaction1.Start = TransactionStatus.Started Then
                    'delete all viewport elements that allow sheet use
                    For Each MyTempElement In MySheetView.GetAllViewports
                        MyDoc.Delete(MyTempElement)
                    Next
                    SheetMinX = MySheetView.Outline.Min.U
                    SheetMinY = MySheetView.Outline.Min.V
                    SubTransaction1.RollBack()
                End If
            End If
        End If

        If SheetViewport Is Nothing Then
            Return ReturnValue
        End If
        ' Because OffsetValue stays zero, it does not shift either coordinate.
        Dim OffsetValue As Double = 0
        'need to find out whether the viewport actuall has been interior or exterior moved if elements in a sheet similationous aren't moved either internally or externally
        'if an element is not moved externally then the biggest rectangle becomes the size of the sheet minimum corner location in uv terms
        Dim MyOutlineBox As Outline = SheetViewport.GetBoxOutline
        Dim OutLineBoxMin = MyOutlineBox.MinimumPoint

        Dim MinPointX As Double
        Dim MinPointY As Double

        ' When the viewport's bounding-box maximum is negative on either axis, the raw outline
        ' minimum is used. Otherwise the sheet's minimum corner is subtracted. For example, an
        ' outline minimum of (1.5, 0.8) on a sheet with minimum (0.1, 0.05) gives (1.4, 0.75).
        If SheetViewport.BoundingBox(MySheetView).Max.X < 0 Or SheetViewport.BoundingBox(MySheetView).Max.Y < 0 Then
            MinPointX = OutLineBoxMin.X + OffsetValue
            MinPointY = OutLineBoxMin.Y + OffsetValue
        Else
            MinPointX = OutLineBoxMin.X - SheetMinX + OffsetValue
            MinPointY = OutLineBoxMin.Y - SheetMinY + OffsetValue
        End If

        ' Z is set to zero because positions on a sheet are two-dimensional.
        ReturnValue = New XYZ(MinPointX, MinPointY, 0)
        Return ReturnValue
    End Function

End Class
