' Converts lengths between Revit's internal feet and the project's length display unit, and turns
' an element's edge curves into delimited text rows that can be written to a file.
' GetEdgeStringListOfObject reads the element's fine-detail geometry and passes it to
' GetUniqueEdgeCurvesOfObject, which walks solids, free curves and nested instances and collects
' each distinct edge curve. GetEdgeStringListOfObject then formats each curve with GetCurveString,
' which converts point coordinates through ConvertFeetToProjectUnits. The unit conversions read
' the length format from the form's MyDoc on every call, so they follow that document's current
' settings rather than any document passed in as a parameter. WriteTextFileFromStringList writes
' such rows, with an optional header, to disk, and GetCenterOfObjectGeometry averages the
' element's vertices into a single point.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.Attributes
Imports System.Data.SqlClient
Imports System.IO
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.Creation.Document


Partial Public Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Scales a value in internal feet into the project's length unit by matching the unit id from
    ''' the length format options. For example, 2.5 ft becomes 762 with millimeters, 30 with inches,
    ''' and stays 2.5 with feet. Meters-and-centimeters is treated as plain meters,
    ''' feet-and-fractional-inches as plain feet, and any other unit returns the input unchanged.
    ''' </summary>
    Private Function ConvertFeetToProjectUnits(ByVal FeetInput As Double) As Double
        Dim projUnit As Units = MyDoc.GetUnits()
        Dim MyUnit As ForgeTypeId = projUnit.GetFormatOptions(SpecTypeId.Length).GetUnitTypeId()

        If MyUnit = UnitTypeId.Millimeters Then
            Return FeetInput * 304.8
        ElseIf MyUnit = UnitTypeId.Centimeters Then
            Return FeetInput * 30.48
        ElseIf MyUnit = UnitTypeId.Decimeters Then
            Return FeetInput * 3.048
        ElseIf MyUnit = UnitTypeId.Meters Then
            Return FeetInput * 0.3048
        ElseIf MyUnit = UnitTypeId.MetersCentimeters Then
            Return FeetInput * 0.3048
        ElseIf MyUnit = UnitTypeId.Feet Then
            Return FeetInput
        ElseIf MyUnit = UnitTypeId.FeetFractionalInches Then
            Return FeetInput
        ElseIf MyUnit = UnitTypeId.FractionalInches Then
            Return FeetInput * 12
        ElseIf MyUnit = UnitTypeId.Inches Then
            Return FeetInput * 12
        Else
            Return FeetInput

        End If
    End Function

    ''' <summary>
    ''' Inverse of ConvertFeetToProjectUnits: the input is a value in project units despite the
    ''' parameter name, and dividing by the same factors gives feet. For example, 762 in millimeters
    ''' gives 2.5 ft, and 30 in inches gives 2.5 ft. The unit matching and the pass-through for
    ''' unlisted units mirror the forward conversion, so a value converted both ways returns to its
    ''' original.
    ''' </summary>
    Private Function ConvertProjectUnitsToFeet(ByVal FeetInput As Double) As Double
        Dim projUnit As Units = MyDoc.GetUnits()
        Dim MyUnit As ForgeTypeId = projUnit.GetFormatOptions(SpecTypeId.Length).GetUnitTypeId()

        If MyUnit = UnitTypeId.Millimeters Then
            Return FeetInput / 304.8
        ElseIf MyUnit = UnitTypeId.Centimeters Then
            Return FeetInput / 30.48
        ElseIf MyUnit = UnitTypeId.Decimeters Then
            Return FeetInput / 3.048
        ElseIf MyUnit = UnitTypeId.Meters Then
            Return FeetInput / 0.3048
        ElseIf MyUnit = UnitTypeId.MetersCentimeters Then
            Return FeetInput / 0.3048
        ElseIf MyUnit = UnitTypeId.Feet Then
            Return FeetInput
        ElseIf MyUnit = UnitTypeId.FeetFractionalInches Then
            Return FeetInput
        ElseIf MyUnit = UnitTypeId.FractionalInches Then
            Return FeetInput / 12
        ElseIf MyUnit = UnitTypeId.Inches Then
            Return FeetInput / 12

        Else
            Return FeetInput

        End If
    End Function

    ''' <summary>
    ''' Converts from a unit given as a short text code rather than the project setting. Only "mm",
    ''' "m", "ft" and "in" are recognised, so 6 with "in" gives 0.5 ft. Any other code leaves the
    ''' value as it is.
    ''' </summary>
    Private Function ConvertOtherUnitsToFeet(ByVal FeetInput As Double, ByVal UnitsString As String) As Double
        If UnitsString = "mm" Then
            Return FeetInput / 304.8
        ElseIf UnitsString = "m" Then
            Return FeetInput / 0.3048
        ElseIf UnitsString = "ft" Then
            Return FeetInput
        ElseIf UnitsString = "in" Then
            Return FeetInput / 12

        Else
            Return FeetInput

        End If
    End Function

    ''' <summary>
    ''' Produces one full-format, tab-delimited row per distinct edge curve of the element. On an
    ''' exception it returns the rows built so far.
    ''' </summary>
    Private Function GetEdgeStringListOfObject(ByVal currentElement As Element, ByVal MyDoc As Autodesk.Revit.DB.Document) As List(Of String)
        'Get any edges Lines, Arcs, Splines, and return their data as a list of strings.

        Dim MyCurveString As String
        Dim myCurveList As New List(Of String)
        Try
            ' Fine detail and computed references request the most complete geometry. Hidden
            ' objects are excluded so that only visible edges are reported.
            Dim Options As Options = MyDoc.Application.Create.NewGeometryOptions
            Options.ComputeReferences = True
            Options.DetailLevel = ViewDetailLevel.Fine
            Options.IncludeNonVisibleObjects = False
            Dim geoElement As GeometryElement = currentElement.get_Geometry(Options)

            ' ** Lines, Arcs, and Ellipses
            Dim myEdgeCurvesList As List(Of Curve) = New List(Of Curve)
            ' The list created on the line above is replaced by the list the helper returns.
            myEdgeCurvesList = GetUniqueEdgeCurvesOfObject(geoElement)
            For Each tempcurve In myEdgeCurvesList
                ' Coordinates in the row are converted using the form's MyDoc, not the MyDoc
                ' parameter, which is used only for the family and type lookups. Those lookups are
                ' repeated for every curve. Unsupported curve types come back as an empty string
                ' and are still added to the list.
                MyCurveString = (GetCurveString(tempcurve, currentElement.Id.IntegerValue.ToString, GetFamilyStringFromElement(currentElement, MyDoc), GetTypeStringFromElement(currentElement, MyDoc), False))
                myCurveList.Add(MyCurveString)
            Next
        Catch ex As Exception
            ' The exception is caught and ignored, so a caller cannot tell a failed read from an
            ' element that has no edges.
            Dim MessageString = ex.Message
            Dim DebugMe = True

        End Try
        Return myCurveList

    End Function

    ''' <summary>
    ''' Writes the rows to a file, one per line, with the header as the first line when it is not
    ''' empty.
    ''' </summary>
    Private Sub WriteTextFileFromStringList(ByVal MyFileName As String, ByVal MyStringList As List(Of String), ByVal Header As String)
        Dim strArray As Array
        Dim OutStringList As New List(Of String)
        If Header <> "" Then
            OutStringList.Add(Header)
        End If
        For Each Tempstring As String In MyStringList
            OutStringList.Add(Tempstring)
        Next
        strArray = OutStringList.ToArray
        Try
            ' A String array implements IEnumerable(Of String), so this cast succeeds and contents
            ' holds the rows in their original order.
            Dim contents As IEnumerable(Of String) = TryCast(strArray, IEnumerable(Of String))
            ' WriteAllLines creates or overwrites the file and writes it as UTF-16 with a
            ' byte-order mark, so readers must expect that encoding.
            System.IO.File.WriteAllLines(MyFileName, contents, System.Text.Encoding.Unicode)

        Catch ex As Exception
            ' Any write failure, such as a bad path or a locked file, is shown in a dialog and not
            ' rethrown, so the caller continues as if the write succeeded.
            TaskDialog.Show("Unable to Write File", "Unable to Write File: " & MyFileName)
        End Try
    End Sub

    ''' <summary>
    ''' Gathers edge curves from a geometry element, recursing into geometry instances. A Nothing
    ''' input gives an empty list, so callers need no null check.
    ''' </summary>
    Private Function GetUniqueEdgeCurvesOfObject(ByVal geoElement As GeometryElement) As List(Of Curve)
        Dim UniqueCurves As New List(Of Curve)
        If geoElement Is Nothing Then Return UniqueCurves
        Try
            For Each geoObject As GeometryObject In geoElement
                Dim geoSolid As [Solid] = TryCast(geoObject, [Solid])
                If Not geoSolid Is Nothing Then

                    ' Output the edges. 
                    For Each currentEdge As Edge In geoSolid.Edges

                        ' Each solid edge is turned into a curve so that it can be compared with,
                        ' and stored alongside, free curves.
                        Dim MyCurve = currentEdge.AsCurve
                        Dim MatchCurveFound As Boolean = False
                        For Each prevcurve In UniqueCurves
                            ' Intersect returning Equal means the two curves coincide, so an edge
                            ' shared by two faces is stored only once. Each new curve is compared
                            ' with every stored curve, so the cost grows with the square of the
                            ' edge count.
                            Dim MyComparison = MyCurve.Intersect(prevcurve)
                            If MyComparison = SetComparisonResult.Equal Then
                                MatchCurveFound = True
                                Exit For
                            End If
                        Next
                        If MatchCurveFound = False Then
                            UniqueCurves.Add(MyCurve)
                        End If

                    Next
                End If
                ' ** Geometry Curves
                Dim geoCurve As Curve = TryCast(geoObject, Curve)
                If Not geoCurve Is Nothing Then
                    Dim MatchCurveFound As Boolean = False
                    For Each prevcurve In UniqueCurves
                        Dim MyComparison = geoCurve.Intersect(prevcurve)
                        If MyComparison = SetComparisonResult.Equal Then
                            MatchCurveFound = True
                            Exit For
                        End If
                    Next
                    If MatchCurveFound = False Then
                        UniqueCurves.Add(geoCurve)
                    End If
                End If

                Dim geoInstance As GeometryInstance = TryCast(geoObject, GeometryInstance)
                If Not geoInstance Is Nothing Then
                    ' Nested instance geometry is deduplicated only within its own recursive call.
                    ' Its curves are appended without being compared to curves already in this
                    ' list.
                    UniqueCurves.AddRange(GetUniqueEdgeCurvesOfObject(geoInstance.GetInstanceGeometry()))
                End If

            Next
        Catch ex As Exception
            ' An exception stops the walk, and the curves collected before it are still returned.
            Dim MessageString = ex.Message
            Dim DebugMe As String = MessageString
        End Try
        Return UniqueCurves
    End Function

    ''' <summary>
    ''' Formats one curve as text according to its runtime type. With UseAbbreviated, the row starts
    ''' with the type label and uses semicolons. Otherwise it starts with element id, family and
    ''' type and uses tabs. Point coordinates are converted to project units, but radius and length
    ''' values stay in internal feet. Doubles become strings through Visual Basic's implicit
    ''' conversion, which follows the current culture.
    ''' </summary>
    Private Function GetCurveString(ByVal geoCurve As Curve, ByVal ElementIDString As String, ByVal FamilyString As String, ByVal TypeString As String, ByVal UseAbbreviated As Boolean) As String

        Dim myDelim As String = ";"
        If TypeOf geoCurve Is Line Then
            Dim LineString As String = ""
            Dim MyLineTypeString As String = ""
            Dim Xstart1 As String = ""
            Dim Ystart1 As String = ""
            Dim Zstart1 As String = ""
            Dim Xend1 As String = ""
            Dim Yend1 As String = ""
            Dim Zend1 As String = ""
            Dim Xcenter As String = ""
            Dim Ycenter As String = ""
            Dim Zcenter As String = ""
            Dim MyRadiusString As String = ""
            Dim MyLengthString As String = ""
            Dim MyX1AxisString As String = ""
            Dim MyY1AxisString As String = ""

            Dim geoLine As Line = TryCast(geoCurve, Line)
            MyLineTypeString = "LINE"

            Try
                ' Each coordinate group has its own Try, so a failure leaves only that group's
                ' fields empty while the row keeps its column count.
                Xstart1 = ConvertFeetToProjectUnits(geoLine.GetEndPoint(0).X)
                Ystart1 = ConvertFeetToProjectUnits(geoLine.GetEndPoint(0).Y)
                Zstart1 = ConvertFeetToProjectUnits(geoLine.GetEndPoint(0).Z)
            Catch ex As Exception
                Dim NoPointMsg As String = ""
            End Try
            Try
                Xend1 = ConvertFeetToProjectUnits(geoLine.GetEndPoint(1).X)
                Yend1 = ConvertFeetToProjectUnits(geoLine.GetEndPoint(1).Y)
                Zend1 = ConvertFeetToProjectUnits(geoLine.GetEndPoint(1).Z)
            Catch ex As Exception
                Dim NoPointMsg As String = ""
            End Try

            ' The short line row has seven fields: the label followed by the start and end points.
            If UseAbbreviated Then
                LineString = MyLineTypeString & myDelim & Xstart1 & myDelim & Ystart1 & myDelim & Zstart1 _
                    & myDelim & Xend1 & myDelim & Yend1 & myDelim & Zend1
            Else
                ' The full row has 17 tab-separated fields. For lines, the center, radius, length
                ' and axis columns are left empty so the columns match the arc rows.
                LineString = ElementIDString & vbTab & FamilyString & vbTab & TypeString & vbTab _
                    & MyLineTypeString & vbTab & Xstart1 & vbTab & Ystart1 & vbTab & Zstart1 & vbTab _
                    & Xend1 & vbTab & Yend1 & vbTab & Zend1 & vbTab & Xcenter & vbTab & Ycenter _
                    & vbTab & Zcenter & vbTab & MyRadiusString & vbTab & MyLengthString & vbTab _
                    & MyX1AxisString & vbTab & MyY1AxisString
            End If
            Return LineString

        ElseIf TypeOf geoCurve Is Arc Then

            ' Arcs are handled before ellipses, so an Arc never reaches the Ellipse branch.
            Dim geoArc As Arc = TryCast(geoCurve, Arc)

            Dim ArcString As String = ""
            Dim MyArcTypeString As String = ""
            Dim Xstart1 As String = ""
            Dim Ystart1 As String = ""
            Dim Zstart1 As String = ""
            Dim Xend1 As String = ""
            Dim Yend1 As String = ""
            Dim Zend1 As String = ""
            Dim Xcenter As String = ""
            Dim Ycenter As String = ""
            Dim Zcenter As String = ""
            Dim MyRadiusString As String = ""
            Dim MyLengthString As String = ""
            Dim MyX1AxisString As String = ""
            Dim MyY1AxisString As String = ""
            ' A bound arc has end points and is labelled ARC. An unbound arc is a full circle,
            ' which has no end points, so only its center is filled in and it is labelled CIRCLE.
            If geoArc.IsBound Then
                MyArcTypeString = "ARC"
                Try
                    Xstart1 = ConvertFeetToProjectUnits(geoArc.GetEndPoint(0).X)
                    Ystart1 = ConvertFeetToProjectUnits(geoArc.GetEndPoint(0).Y)
                    Zstart1 = ConvertFeetToProjectUnits(geoArc.GetEndPoint(0).Z)
                Catch ex As Exception
                    Dim NoPointMsg As String = ""
                End Try
                Try
                    Xend1 = ConvertFeetToProjectUnits(geoArc.GetEndPoint(1).X)
                    Yend1 = ConvertFeetToProjectUnits(geoArc.GetEndPoint(1).Y)
                    Zend1 = ConvertFeetToProjectUnits(geoArc.GetEndPoint(1).Z)
                Catch ex As Exception
                    Dim NoPointMsg As String = ""
                End Try
                Try
                    Xcenter = ConvertFeetToProjectUnits(geoArc.Center.X)
                    Ycenter = ConvertFeetToProjectUnits(geoArc.Center.Y)
                    Zcenter = ConvertFeetToProjectUnits(geoArc.Center.Z)
                Catch ex As Exception
                    Dim NoPointMsg As String = ""
                End Try

            Else
                MyArcTypeString = "CIRCLE"
                Try
                    Xcenter = ConvertFeetToProjectUnits(geoArc.Center.X)
                    Ycenter = ConvertFeetToProjectUnits(geoArc.Center.Y)
                    Zcenter = ConvertFeetToProjectUnits(geoArc.Center.Z)
                Catch ex As Exception
                    Dim NoPointMsg As String = ""
                End Try
            End If

            Try
                ' Radius and length are written in internal feet. For example, a 500 mm radius in
                ' a millimeter project appears as about 1.64, not 500.
                MyRadiusString = geoArc.Radius.ToString
            Catch ex As Exception
                Dim NoPointMsg As String = ""
            End Try
            Try
                MyLengthString = geoArc.Length.ToString
            Catch ex As Exception
                Dim NoPointMsg As String = ""
            End Try

            If UseAbbreviated Then
                ArcString = MyArcTypeString & myDelim & Xstart1 & myDelim & Ystart1 & myDelim & Zstart1 _
                    & myDelim & Xend1 & myDelim & Yend1 & myDelim & Zend1 & myDelim & Xcenter & myDelim & Ycenter _
                    & myDelim & Zcenter & myDelim & MyRadiusString & myDelim & MyLengthString

            Else
                ' This uses the same 17-column layout as lines. The last two axis columns are
                ' never filled for arcs.
                ArcString = ElementIDString & vbTab & FamilyString & vbTab & TypeString & vbTab _
                    & MyArcTypeString & vbTab & Xstart1 & vbTab & Ystart1 & vbTab & Zstart1 & vbTab _
                    & Xend1 & vbTab & Yend1 & vbTab & Zend1 & vbTab & Xcenter & vbTab & Ycenter _
                    & vbTab & Zcenter & vbTab & MyRadiusString & vbTab & MyLengthString & vbTab _
                    & MyX1AxisString & vbTab & MyY1AxisString
            End If
            Return ArcString
        ElseIf TypeOf geoCurve Is Ellipse Then

            Dim geoEllipse As Ellipse = TryCast(geoCurve, Ellipse)

            Dim EllipseString As String = ""
            Dim MyEllipseTypeString As String = ""
            Dim Xstart1 As String = ""
            Dim Ystart1 As String = ""
            Dim Zstart1 As String = ""
            Dim Xend1 As String = ""
            Dim Yend1 As String = ""
            Dim Zend1 As String = ""
            Dim Xcenter As String = ""
            Dim Ycenter As String = ""
            Dim Zcenter As String = ""
            Dim MyX1AxisString As String = ""
            Dim MyLengthString As String = ""
            Dim MyRadiusXString As String = ""
            Dim MyRadiusYString As String = ""
            ' Same bound and unbound split as for arcs. A closed ellipse is labelled ELLIPSE and
            ' keeps only its center.
            If geoEllipse.IsBound Then
                MyEllipseTypeString = "ELLIPTICAL ARC"
                Try
                    Xstart1 = ConvertFeetToProjectUnits(geoEllipse.GetEndPoint(0).X)
                    Ystart1 = ConvertFeetToProjectUnits(geoEllipse.GetEndPoint(0).Y)
                    Zstart1 = ConvertFeetToProjectUnits(geoEllipse.GetEndPoint(0).Z)
                Catch ex As Exception
                    Dim NoPointMsg As String = ""
                End Try
                Try
                    Xend1 = ConvertFeetToProjectUnits(geoEllipse.GetEndPoint(1).X)
                    Yend1 = ConvertFeetToProjectUnits(geoEllipse.GetEndPoint(1).Y)
                    Zend1 = ConvertFeetToProjectUnits(geoEllipse.GetEndPoint(1).Z)
                Catch ex As Exception
                    Dim NoPointMsg As String = ""
                End Try

                Try
                    Xcenter = ConvertFeetToProjectUnits(geoEllipse.Center.X)
                    Ycenter = ConvertFeetToProjectUnits(geoEllipse.Center.Y)
                    Zcenter = ConvertFeetToProjectUnits(geoEllipse.Center.Z)
                Catch ex As Exception
                    Dim NoPointMsg As String = ""
                End Try
            Else
                MyEllipseTypeString = "ELLIPSE"

                Try
                    Xcenter = ConvertFeetToProjectUnits(geoEllipse.Center.X)
                    Ycenter = ConvertFeetToProjectUnits(geoEllipse.Center.Y)
                    Zcenter = ConvertFeetToProjectUnits(geoEllipse.Center.Z)
                Catch ex As Exception
                    Dim NoPointMsg As String = ""
                End Try
            End If

            ' Length and both radii are written unconverted, in internal feet.
            Try
                MyLengthString = geoEllipse.Length.ToString
            Catch ex As Exception
                Dim NoPointMsg As String = ""
            End Try
            Try
                MyRadiusXString = geoEllipse.RadiusX.ToString
            Catch ex As Exception
                Dim NoPointMsg As String = ""
            End Try
            Try
                MyRadiusYString = geoEllipse.RadiusY.ToString
            Catch ex As Exception
                Dim NoPointMsg As String = ""
            End Try

            ' The ellipse columns after the center are axis, length, X radius and Y radius, while
            ' arc rows have radius, length and two axis columns there. The same column position
            ' therefore means different values depending on the curve type.
            If UseAbbreviated Then
                EllipseString = MyEllipseTypeString & myDelim & Xstart1 & myDelim & Ystart1 & myDelim & Zstart1 _
                    & myDelim & Xend1 & myDelim & Yend1 & myDelim & Zend1 & myDelim & Xcenter & myDelim & Ycenter _
                    & myDelim & Zcenter & myDelim & MyX1AxisString & myDelim & MyLengthString & myDelim & MyRadiusXString & myDelim & MyRadiusYString
            Else
                EllipseString = ElementIDString & vbTab & FamilyString & vbTab & TypeString & vbTab _
                    & MyEllipseTypeString & vbTab & Xstart1 & vbTab & Ystart1 & vbTab & Zstart1 & vbTab _
                    & Xend1 & vbTab & Yend1 & vbTab & Zend1 & vbTab & Xcenter & vbTab & Ycenter _
                    & vbTab & Zcenter & vbTab & MyX1AxisString & vbTab & MyLengthString & vbTab & MyRadiusXString & vbTab & MyRadiusYString
            End If
            Return EllipseString

        ElseIf TypeOf geoCurve Is NurbSpline Then

            ' Splines are reported only by their two end points. The center, radius, length and
            ' axis fields are always empty.
            Dim geoNurbSpline As NurbSpline = TryCast(geoCurve, NurbSpline)

            Dim NurbSplineString As String = ""
            Dim MyNurbSplineTypeString As String = ""
            Dim Xstart1 As String = ""
            Dim Ystart1 As String = ""
            Dim Zstart1 As String = ""
            Dim Xend1 As String = ""
            Dim Yend1 As String = ""
            Dim Zend1 As String = ""
            Dim Xcenter As String = ""
            Dim Ycenter As String = ""
            Dim Zcenter As String = ""
            Dim MyRadiusXString As String = ""
            Dim MyRadiusYString As String = ""
            Dim MyLengthString As String = ""
            Dim MyX1AxisString As String = ""
            MyNurbSplineTypeString = "NURB SPLINE (endpoints)"

            Try
                Xstart1 = ConvertFeetToProjectUnits(geoNurbSpline.GetEndPoint(0).X)
                Ystart1 = ConvertFeetToProjectUnits(geoNurbSpline.GetEndPoint(0).Y)
                Zstart1 = ConvertFeetToProjectUnits(geoNurbSpline.GetEndPoint(0).Z)
            Catch ex As Exception
                Dim NoPointMsg As String = ""
            End Try
            Try
                Xend1 = ConvertFeetToProjectUnits(geoNurbSpline.GetEndPoint(1).X)
                Yend1 = ConvertFeetToProjectUnits(geoNurbSpline.GetEndPoint(1).Y)
                Zend1 = ConvertFeetToProjectUnits(geoNurbSpline.GetEndPoint(1).Z)
            Catch ex As Exception
                Dim NoPointMsg As String = ""
            End Try

            If UseAbbreviated Then
                NurbSplineString = MyNurbSplineTypeString & myDelim & Xstart1 & myDelim & Ystart1 & myDelim & Zstart1 _
                    & myDelim & Xend1 & myDelim & Yend1 & myDelim & Zend1
            Else
                ' The spline full row keeps 17 columns, but the trailing empty fields are ordered
                ' as for ellipses rather than arcs.
                NurbSplineString = ElementIDString & vbTab & FamilyString & vbTab & TypeString & vbTab _
                    & MyNurbSplineTypeString & vbTab & Xstart1 & vbTab & Ystart1 & vbTab & Zstart1 & vbTab _
                    & Xend1 & vbTab & Yend1 & vbTab & Zend1 & vbTab & Xcenter & vbTab & Ycenter _
                    & vbTab & Zcenter & vbTab & MyRadiusXString & vbTab & MyRadiusYString & vbTab _
                    & MyLengthString & vbTab & MyX1AxisString
            End If
            Return NurbSplineString

        ElseIf TypeOf geoCurve Is HermiteSpline Then

            Dim geoHermiteSpline As HermiteSpline = TryCast(geoCurve, HermiteSpline)

            Dim HermiteSplineString As String = ""
            Dim MyHermiteSplineTypeString As String = ""
            Dim Xstart1 As String = ""
            Dim Ystart1 As String = ""
            Dim Zstart1 As String = ""
            Dim Xend1 As String = ""
            Dim Yend1 As String = ""
            Dim Zend1 As String = ""
            Dim Xcenter As String = ""
            Dim Ycenter As String = ""
            Dim Zcenter As String = ""
            Dim MyRadiusXString As String = ""
            Dim MyRadiusYString As String = ""
            Dim MyLengthString As String = ""
            Dim MyX1AxisString As String = ""
            ' Hermite splines are reported in the same endpoint-only way as NURB splines.
            MyHermiteSplineTypeString = "HERMITE SPLINE (endpoints)"

            Try
                Xstart1 = ConvertFeetToProjectUnits(geoHermiteSpline.GetEndPoint(0).X)
                Ystart1 = ConvertFeetToProjectUnits(geoHermiteSpline.GetEndPoint(0).Y)
                Zstart1 = ConvertFeetToProjectUnits(geoHermiteSpline.GetEndPoint(0).Z)
            Catch ex As Exception
                Dim NoPointMsg As String = ""
            End Try
            Try
                Xend1 = ConvertFeetToProjectUnits(geoHermiteSpline.GetEndPoint(1).X)
                Yend1 = ConvertFeetToProjectUnits(geoHermiteSpline.GetEndPoint(1).Y)
                Zend1 = ConvertFeetToProjectUnits(geoHermiteSpline.GetEndPoint(1).Z)
            Catch ex As Exception
                Dim NoPointMsg As String = ""
            End Try
            If UseAbbreviated Then
                HermiteSplineString = MyHermiteSplineTypeString & myDelim & Xstart1 & myDelim & Ystart1 & myDelim & Zstart1 _
                    & myDelim & Xend1 & myDelim & Yend1 & myDelim & Zend1
            Else
                HermiteSplineString = ElementIDString & vbTab & FamilyString & vbTab & TypeString & vbTab _
                    & MyHermiteSplineTypeString & vbTab & Xstart1 & vbTab & Ystart1 & vbTab & Zstart1 & vbTab _
                    & Xend1 & vbTab & Yend1 & vbTab & Zend1 & vbTab & Xcenter & vbTab & Ycenter _
                    & vbTab & Zcenter & vbTab & MyRadiusXString & vbTab & MyRadiusYString & vbTab _
                    & MyLengthString & vbTab & MyX1AxisString
            End If
            Return HermiteSplineString
        Else
            ' Other curve types, such as helixes, produce an empty string rather than a row.
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Averages every vertex returned by GetGeometryVertices. For example, vertices (0,0,0) and
    ''' (2,4,6) give (1,2,3). The result stays in internal feet. If there are no vertices or an
    ''' exception occurs, it is the origin (0,0,0).
    ''' </summary>
    Private Function GetCenterOfObjectGeometry(ByVal currentElement As Element, ByVal MyDoc As Autodesk.Revit.DB.Document) As XYZ
        'Return the average of all the geometry vertices of the element.
        Dim CenterXYZ As XYZ
        CenterXYZ = New XYZ(0, 0, 0)
        Try
            Dim Options As Options = MyDoc.Application.Create.NewGeometryOptions
            Options.ComputeReferences = True
            Options.DetailLevel = ViewDetailLevel.Fine
            Options.IncludeNonVisibleObjects = False
            Dim geoElement As GeometryElement = currentElement.get_Geometry(Options)
            Dim Allverticies As New List(Of XYZ)
            ' A vertex that appears more than once in the returned list is counted once per
            ' occurrence, which pulls the average toward it.
            Allverticies = GetGeometryVertices(geoElement)
            Dim XTotal As Double = 0
            Dim YTotal As Double = 0
            Dim ZTotal As Double = 0
            For Each tempVertex In Allverticies
                XTotal = XTotal + tempVertex.X
                YTotal = YTotal + tempVertex.Y
                ZTotal = ZTotal + tempVertex.Z
            Next
            ' This guard avoids dividing by zero when the element has no geometry, in which case
            ' the origin set above is returned.
            If Allverticies.Count > 0 Then
                CenterXYZ = New XYZ(XTotal / Allverticies.Count, YTotal / Allverticies.Count, ZTotal / Allverticies.Count)
            End If

        Catch ex As Exception
            Dim MessageString = ex.Message
            Dim DebugMe = True

        End Try
        Return CenterXYZ

    End Function

End Class
