' Turns one Revit geometry curve into a single text record, and reads single fields back out of
' such records. GetCurveString picks a branch by the curve's runtime type (line, arc, ellipse,
' NURBS spline or Hermite spline). Each branch passes endpoint, center and size values through
' ConvertFeetToProjectUnits with the document, then joins them in one of two layouts. The short
' layout is separated by semicolons. The full layout is a tab-separated row that starts with the
' element id, family and type text. GetSpecificValueFromString splits a record on a delimiter and
' returns one field by zero-based position, so a caller that passes the same semicolon can pull a
' single coordinate back out of a short record.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Architecture

Partial Public Class GeneralTools

    ''' <summary>
    ''' Returns one record for the curve. ElementIDString, FamilyString and TypeString are used only
    ''' when UseAbbreviated is False, and MyDoc is used only for unit conversion. Every branch
    ''' starts its fields as empty strings and swallows conversion exceptions. A value that is never
    ''' filled, or whose conversion throws, therefore shows up as an empty field and does not stop
    ''' the record from being built. A curve of any type not tested below yields an empty string.
    ''' </summary>
    Private Function GetCurveString(ByVal geoCurve As Autodesk.Revit.DB.Curve, ByVal ElementIDString As String, ByVal FamilyString As String, ByVal TypeString As String, ByVal UseAbbreviated As Boolean, ByVal MyDoc As Autodesk.Revit.DB.Document) As String
        ' Separator for the short layout only; the full layout always uses tabs.
        ' GetSpecificValueFromString must be given this same semicolon to index short records
        ' correctly.
        Dim MyDelimiter As String = ";"

        ' Each branch is chosen by the curve's runtime type, so the TryCast inside it always
        ' succeeds and never returns Nothing.
        If TypeOf (geoCurve) Is Autodesk.Revit.DB.Line Then

            ' Fields that this branch never assigns are still concatenated into the full row,
            ' where they appear as empty columns.
            Dim MyFormattedString As String = ""
            Dim LineType As String = ""
            Dim XStartPoint As String = ""
            Dim YStartPoint As String = ""
            Dim ZStartPoint As String = ""
            Dim XEndPoint As String = ""
            Dim YEndPoint As String = ""
            Dim ZEndPoint As String = ""
            Dim StartTangentX As String = ""
            Dim StartTangentY As String = ""
            Dim StartTangentZ As String = ""
            Dim EndTangentX As String = ""
            Dim EndTangentY As String = ""
            Dim EndTangentZ As String = ""
            Dim XCenter As String = ""
            Dim YCenter As String = ""
            Dim ZCenter As String = ""
            Dim MyRadius As String = ""
            Dim Diameter As String = ""
            Dim Circumference As String = ""
            Dim xAxisVector As String = ""
            Dim yAxisVector As String = ""
            Dim zAxisVector As String = ""
            Dim StartAngleInRadians As String = ""
            Dim EndAngleInRadians As String = ""
            Dim TotalNumberOfPoints As String = ""

            Dim MyLine As Autodesk.Revit.DB.Line = TryCast(geoCurve, Autodesk.Revit.DB.Line)

            ' The label is field 0 of the short record and the fourth column of the full row, so a
            ' reader can tell which field layout follows.
            LineType = "LINE"
            ' The three start coordinates share one Try block. If converting Y throws, X has
            ' already been set while Y and Z stay empty. The end point is still attempted in its
            ' own block below.
            Try
                ' GetEndPoint(0) is the start of the curve; GetEndPoint(1) below is its end.
                XStartPoint = ConvertFeetToProjectUnits(MyLine.GetEndPoint(0).X, MyDoc)
                YStartPoint = ConvertFeetToProjectUnits(MyLine.GetEndPoint(0).Y, MyDoc)
                ZStartPoint = ConvertFeetToProjectUnits(MyLine.GetEndPoint(0).Z, MyDoc)
            Catch ex As Exception
                Dim stop1 As String = ""
            End Try

            Try
                XEndPoint = ConvertFeetToProjectUnits(MyLine.GetEndPoint(1).X, MyDoc)
                YEndPoint = ConvertFeetToProjectUnits(MyLine.GetEndPoint(1).Y, MyDoc)
                ZEndPoint = ConvertFeetToProjectUnits(MyLine.GetEndPoint(1).Z, MyDoc)
            Catch ex As Exception
                Dim stop1 As String = ""
            End Try

            ' The short line record has seven fields: index 0 is the label, 1 to 3 are the start
            ' X, Y and Z, and 4 to 6 are the end X, Y and Z. It reads as LINE;x0;y0;z0;x1;y1;z1.
            If UseAbbreviated = True Then
                MyFormattedString = LineType & MyDelimiter &
                                    XStartPoint & MyDelimiter &
                                    YStartPoint & MyDelimiter &
                                    ZStartPoint & MyDelimiter &
                                    XEndPoint & MyDelimiter &
                                    YEndPoint & MyDelimiter &
                                    ZEndPoint
            Else
                ' The full line row holds id, family, type and label, then the six endpoint
                ' values, then seven more columns built from fields this branch never sets. That
                ' gives seventeen tab-separated columns, the same count as every other full row in
                ' this function.
                MyFormattedString = ElementIDString & vbTab &
                                FamilyString & vbTab &
                                TypeString & vbTab &
                                LineType & vbTab &
                                XStartPoint & vbTab &
                                YStartPoint & vbTab &
                                ZStartPoint & vbTab &
                                XEndPoint & vbTab &
                                YEndPoint & vbTab &
                                ZEndPoint & vbTab &
                                StartTangentX & vbTab &
                                StartTangentY & vbTab &
                                StartTangentZ & vbTab &
                                EndTangentX & vbTab &
                                EndTangentY & vbTab &
                                EndTangentZ & vbTab &
                                XCenter
            End If

            Return MyFormattedString

        ElseIf TypeOf (geoCurve) Is Autodesk.Revit.DB.Arc Then

            ' Arc covers both bounded arcs and full circles, and IsBound below tells them apart.
            Dim MyArc As Autodesk.Revit.DB.Arc
            MyArc = TryCast(geoCurve, Autodesk.Revit.DB.Arc)

            Dim MyFormattedString As String = ""

            Dim ArcType As String = ""
            Dim LineType As String = ""
            Dim XStartPoint As String = ""
            Dim YStartPoint As String = ""
            Dim ZStartPoint As String = ""
            Dim XEndPoint As String = ""
            Dim YEndPoint As String = ""
            Dim ZEndPoint As String = ""
            Dim StartTangentX As String = ""
            Dim StartTangentY As String = ""
            Dim StartTangentZ As String = ""
            Dim EndTangentX As String = ""
            Dim EndTangentY As String = ""
            Dim EndTangentZ As String = ""
            Dim XCenter As String = ""
            Dim YCenter As String = ""
            Dim ZCenter As String = ""
            Dim MyRadius As String = ""
            Dim Diameter As String = ""
            Dim Circumference As String = ""
            Dim xAxisVector As String = ""
            Dim yAxisVector As String = ""
            Dim zAxisVector As String = ""
            Dim StartAngleInRadians As String = ""
            Dim EndAngleInRadians As String = ""
            Dim CurveLength As String = ""

            ' A bound arc has two endpoints, so start, end and center are all read. An unbound arc
            ' is a full circle, so only its center is read and the six endpoint fields stay empty.
            If MyArc.IsBound = True Then
                ArcType = "ARC"

                Try
                    XStartPoint = ConvertFeetToProjectUnits(MyArc.GetEndPoint(0).X, MyDoc)
                    YStartPoint = ConvertFeetToProjectUnits(MyArc.GetEndPoint(0).Y, MyDoc)
                    ZStartPoint = ConvertFeetToProjectUnits(MyArc.GetEndPoint(0).Z, MyDoc)
                Catch ex As Exception
                    Dim stop1 As String = ""
                End Try

                Try
                    XEndPoint = ConvertFeetToProjectUnits(MyArc.GetEndPoint(1).X, MyDoc)
                    YEndPoint = ConvertFeetToProjectUnits(MyArc.GetEndPoint(1).Y, MyDoc)
                    ZEndPoint = ConvertFeetToProjectUnits(MyArc.GetEndPoint(1).Z, MyDoc)
                Catch ex As Exception
                    Dim stop1 As String = ""
                End Try

                ' The center gets its own Try, so a failure here leaves only the three center
                ' fields empty and keeps the endpoints.
                Try
                    XCenter = ConvertFeetToProjectUnits(MyArc.Center.X, MyDoc)
                    YCenter = ConvertFeetToProjectUnits(MyArc.Center.Y, MyDoc)
                    ZCenter = ConvertFeetToProjectUnits(MyArc.Center.Z, MyDoc)
                Catch ex As Exception
                    Dim stop1 As String = ""
                End Try

            Else
                ' A CIRCLE record keeps its empty start and end fields in place. The center,
                ' radius and length therefore sit at the same positions as in an ARC record, and
                ' one index reads either.
                ArcType = "CIRCLE"

                Try
                    XCenter = ConvertFeetToProjectUnits(MyArc.Center.X, MyDoc)
                    YCenter = ConvertFeetToProjectUnits(MyArc.Center.Y, MyDoc)
                    ZCenter = ConvertFeetToProjectUnits(MyArc.Center.Z, MyDoc)
                Catch ex As Exception
                    Dim stop1 As String = ""
                End Try

            End If

            ' Radius and Length go through ConvertFeetToProjectUnits, so these two columns use
            ' the same project units as the coordinates.
            Try : MyRadius = ConvertFeetToProjectUnits(MyArc.Radius, MyDoc) : Catch ex As Exception : Dim stop1 As String = "" : End Try
            ' Radius and length are read for both arcs and circles. Each has its own Try, so a
            ' failure blanks only that one field.
            Try : CurveLength = ConvertFeetToProjectUnits(MyArc.Length, MyDoc) : Catch ex As Exception : Dim stop1 As String = "" : End Try

            ' The short arc record has twelve fields: 0 label, 1 to 3 start, 4 to 6 end, 7 to 9
            ' center, 10 radius, 11 length. For a circle it reads CIRCLE;;;;;;;cx;cy;cz;r;len, so
            ' index 7 is still the center X.
            If UseAbbreviated = True Then
                MyFormattedString = ArcType & MyDelimiter &
                                    XStartPoint & MyDelimiter &
                                    YStartPoint & MyDelimiter &
                                    ZStartPoint & MyDelimiter &
                                    XEndPoint & MyDelimiter &
                                    YEndPoint & MyDelimiter &
                                    ZEndPoint & MyDelimiter &
                                    XCenter & MyDelimiter &
                                    YCenter & MyDelimiter &
                                    ZCenter & MyDelimiter &
                                    MyRadius & MyDelimiter &
                                    CurveLength
            Else
                ' The full arc row holds id, family, type and label, then start, end, center,
                ' radius and length, then two columns from fields never set in this branch. That
                ' makes seventeen columns in all.
                MyFormattedString = ElementIDString & vbTab &
                                FamilyString & vbTab &
                                TypeString & vbTab &
                                ArcType & vbTab &
                                XStartPoint & vbTab &
                                YStartPoint & vbTab &
                                ZStartPoint & vbTab &
                                XEndPoint & vbTab &
                                YEndPoint & vbTab &
                                ZEndPoint & vbTab &
                                XCenter & vbTab &
                                YCenter & vbTab &
                                ZCenter & vbTab &
                                MyRadius & vbTab &
                                CurveLength & vbTab &
                                StartTangentZ & vbTab &
                                EndTangentZ
            End If

            Return MyFormattedString

        ElseIf TypeOf (geoCurve) Is Autodesk.Revit.DB.Ellipse Then

            ' Ellipse likewise covers bound elliptical arcs and closed, unbound ellipses.
            Dim MyEllipse As Autodesk.Revit.DB.Ellipse
            MyEllipse = TryCast(geoCurve, Autodesk.Revit.DB.Ellipse)

            Dim MyFormattedString As String = ""

            Dim EllipseType As String = ""
            Dim LineType As String = ""
            Dim XStartPoint As String = ""
            Dim YStartPoint As String = ""
            Dim ZStartPoint As String = ""
            Dim XEndPoint As String = ""
            Dim YEndPoint As String = ""
            Dim ZEndPoint As String = ""
            Dim StartTangentX As String = ""
            Dim StartTangentY As String = ""
            Dim StartTangentZ As String = ""
            Dim EndTangentX As String = ""
            Dim EndTangentY As String = ""
            Dim EndTangentZ As String = ""
            Dim XCenter As String = ""
            Dim YCenter As String = ""
            Dim ZCenter As String = ""
            Dim MyRadius As String = ""
            Dim Diameter As String = ""
            Dim Circumference As String = ""
            Dim xAxisVector As String = ""
            Dim yAxisVector As String = ""
            Dim zAxisVector As String = ""
            Dim StartAngleInRadians As String = ""
            Dim EndAngleInRadians As String = ""
            Dim CurveLength As String = ""
            Dim RadiusX As String = ""
            Dim RadiusY As String = ""

            ' Same split as the arc branch. ELLIPTICAL ARC reads endpoints and center, while
            ' ELLIPSE reads only the center and leaves the endpoint fields empty.
            If MyEllipse.IsBound = True Then
                EllipseType = "ELLIPTICAL ARC"

                Try
                    XStartPoint = ConvertFeetToProjectUnits(MyEllipse.GetEndPoint(0).X, MyDoc)
                    YStartPoint = ConvertFeetToProjectUnits(MyEllipse.GetEndPoint(0).Y, MyDoc)
                    ZStartPoint = ConvertFeetToProjectUnits(MyEllipse.GetEndPoint(0).Z, MyDoc)
                Catch ex As Exception
                    Dim stop1 As String = ""
                End Try

                Try
                    XEndPoint = ConvertFeetToProjectUnits(MyEllipse.GetEndPoint(1).X, MyDoc)
                    YEndPoint = ConvertFeetToProjectUnits(MyEllipse.GetEndPoint(1).Y, MyDoc)
                    ZEndPoint = ConvertFeetToProjectUnits(MyEllipse.GetEndPoint(1).Z, MyDoc)
                Catch ex As Exception
                    Dim stop1 As String = ""
                End Try

                Try
                    ' The center is converted in a separate block from the endpoints, so either
                    ' group can fail without blanking the other.
                    XCenter = ConvertFeetToProjectUnits(MyEllipse.Center.X, MyDoc)
                    YCenter = ConvertFeetToProjectUnits(MyEllipse.Center.Y, MyDoc)
                    ZCenter = ConvertFeetToProjectUnits(MyEllipse.Center.Z, MyDoc)
                Catch ex As Exception
                    Dim stop1 As String = ""
                End Try

            Else
                EllipseType = "ELLIPSE"

                Try
                    XCenter = ConvertFeetToProjectUnits(MyEllipse.Center.X, MyDoc)
                    YCenter = ConvertFeetToProjectUnits(MyEllipse.Center.Y, MyDoc)
                    ZCenter = ConvertFeetToProjectUnits(MyEllipse.Center.Z, MyDoc)
                Catch ex As Exception
                    Dim stop1 As String = ""
                End Try

            End If

            ' Length, RadiusX and RadiusY are converted to project units, the same way as the arc
            ' radius.
            Try : CurveLength = ConvertFeetToProjectUnits(MyEllipse.Length, MyDoc) : Catch ex As Exception : Dim stop1 As String = "" : End Try
            ' RadiusX and RadiusY are the ellipse's radii along its two axes. Each is converted in
            ' its own Try, so one failing leaves the other intact.
            Try : RadiusX = ConvertFeetToProjectUnits(MyEllipse.RadiusX, MyDoc) : Catch ex As Exception : Dim stop1 As String = "" : End Try
            Try : RadiusY = ConvertFeetToProjectUnits(MyEllipse.RadiusY, MyDoc) : Catch ex As Exception : Dim stop1 As String = "" : End Try

            ' The short ellipse record has fourteen fields: 0 label, 1 to 3 start, 4 to 6 end, 7
            ' to 9 center, 10 MyRadius, 11 length, 12 RadiusX, 13 RadiusY. No ellipse code assigns
            ' MyRadius, so field 10 is always empty. With it in place, indexes 7 to 11 line up
            ' with the arc record's positions.
            If UseAbbreviated = True Then
                MyFormattedString = EllipseType & MyDelimiter &
                                    XStartPoint & MyDelimiter &
                                    YStartPoint & MyDelimiter &
                                    ZStartPoint & MyDelimiter &
                                    XEndPoint & MyDelimiter &
                                    YEndPoint & MyDelimiter &
                                    ZEndPoint & MyDelimiter &
                                    XCenter & MyDelimiter &
                                    YCenter & MyDelimiter &
                                    ZCenter & MyDelimiter &
                                    MyRadius & MyDelimiter &
                                    CurveLength & MyDelimiter &
                                    RadiusX & MyDelimiter &
                                    RadiusY


            Else
                ' The full ellipse row holds id, family, type and label, then start, end and
                ' center, an empty radius column, then length, RadiusX and RadiusY. That makes
                ' seventeen columns, matching the line and arc rows.
                MyFormattedString = ElementIDString & vbTab &
                                FamilyString & vbTab &
                                TypeString & vbTab &
                                EllipseType & vbTab &
                                XStartPoint & vbTab &
                                YStartPoint & vbTab &
                                ZStartPoint & vbTab &
                                XEndPoint & vbTab &
                                YEndPoint & vbTab &
                                ZEndPoint & vbTab &
                                XCenter & vbTab &
                                YCenter & vbTab &
                                ZCenter & vbTab &
                                MyRadius & vbTab &
                                CurveLength & vbTab &
                                RadiusX & vbTab &
                                RadiusY
            End If

            Return MyFormattedString

        ElseIf TypeOf (geoCurve) Is Autodesk.Revit.DB.NurbSpline Then

            Dim MyFormattedString As String = ""

            Dim NurbSplineType As String = ""
            Dim LineType As String = ""
            Dim XStartPoint As String = ""
            Dim YStartPoint As String = ""
            Dim ZStartPoint As String = ""
            Dim XEndPoint As String = ""
            Dim YEndPoint As String = ""
            Dim ZEndPoint As String = ""
            Dim StartTangentZ As String = ""
            Dim StartTangentY As String = ""
            Dim ControlPoints As String = ""
            Dim NumberOfPoints As String = ""
            Dim Multiplicities As String = ""
            Dim Grip1Z As String = ""
            Dim Grip2Y As String = ""
            Dim TotalNumberOfPoints As String = ""

            Dim MyNurbSpline As Autodesk.Revit.DB.NurbSpline

            MyNurbSpline = TryCast(geoCurve, Autodesk.Revit.DB.NurbSpline)
            ' Splines are written from their two endpoints only, as the "(endpoints)" suffix in
            ' the label states. Control points, knots and weights are never read here.
            NurbSplineType = "NURB SPLINE (endpoints)"

            ' Start and end are converted in separate Try blocks, so a failure in one keeps the
            ' other's values.
            Try
                XStartPoint = ConvertFeetToProjectUnits(MyNurbSpline.GetEndPoint(0).X, MyDoc)
                YStartPoint = ConvertFeetToProjectUnits(MyNurbSpline.GetEndPoint(0).Y, MyDoc)
                ZStartPoint = ConvertFeetToProjectUnits(MyNurbSpline.GetEndPoint(0).Z, MyDoc)
            Catch ex As Exception
                Dim stop1 As String = ""
            End Try

            Try
                XEndPoint = ConvertFeetToProjectUnits(MyNurbSpline.GetEndPoint(1).X, MyDoc)
                YEndPoint = ConvertFeetToProjectUnits(MyNurbSpline.GetEndPoint(1).Y, MyDoc)
                ZEndPoint = ConvertFeetToProjectUnits(MyNurbSpline.GetEndPoint(1).Z, MyDoc)
            Catch ex As Exception
                Dim stop1 As String = ""
            End Try

            ' The short spline record uses the line layout: seven fields, with the label at index
            ' 0 and start and end coordinates at indexes 1 to 6.
            If UseAbbreviated = True Then
                MyFormattedString = NurbSplineType & MyDelimiter &
                                    XStartPoint & MyDelimiter &
                                    YStartPoint & MyDelimiter &
                                    ZStartPoint & MyDelimiter &
                                    XEndPoint & MyDelimiter &
                                    YEndPoint & MyDelimiter &
                                    ZEndPoint
            Else
                ' The full spline row holds id, family, type and label, the six endpoint values,
                ' then seven columns from fields this branch never sets. That keeps the row at
                ' seventeen columns.
                MyFormattedString = ElementIDString & vbTab &
                                FamilyString & vbTab &
                                TypeString & vbTab &
                                NurbSplineType & vbTab &
                                XStartPoint & vbTab &
                                YStartPoint & vbTab &
                                ZStartPoint & vbTab &
                                XEndPoint & vbTab &
                                YEndPoint & vbTab &
                                ZEndPoint & vbTab &
                                StartTangentZ & vbTab &
                                StartTangentY & vbTab &
                                ControlPoints & vbTab &
                                NumberOfPoints & vbTab &
                                Multiplicities & vbTab &
                                Grip1Z & vbTab &
                                Grip2Y
            End If

            Return MyFormattedString
        ElseIf TypeOf (geoCurve) Is Autodesk.Revit.DB.HermiteSpline Then

            ' The Hermite branch mirrors the NURBS branch: only endpoints are exported, in the
            ' same short and full layouts.
            Dim MyHermiteSpline As Autodesk.Revit.DB.HermiteSpline = TryCast(geoCurve, Autodesk.Revit.DB.HermiteSpline)

            Dim MyFormattedString As String = ""

            Dim HermiteSplineType As String = ""
            Dim LineType As String = ""
            Dim XStartPoint As String = ""
            Dim YStartPoint As String = ""
            Dim ZStartPoint As String = ""
            Dim XEndPoint As String = ""
            Dim YEndPoint As String = ""
            Dim ZEndPoint As String = ""
            Dim StartTangentZ As String = ""
            Dim StartTangentY As String = ""
            Dim ControlPoints As String = ""
            Dim NumberOfPoints As String = ""
            Dim Multiplicities As String = ""
            Dim Grip1Z As String = ""
            Dim Grip2Y As String = ""
            Dim TotalNumberOfPoints As String = ""

            ' Only the label differs from the NURBS record, so a reader tells the two spline kinds
            ' apart by field 0 alone.
            HermiteSplineType = "HERMITE SPLINE (endpoints)"

            Try
                XStartPoint = ConvertFeetToProjectUnits(MyHermiteSpline.GetEndPoint(0).X, MyDoc)
                YStartPoint = ConvertFeetToProjectUnits(MyHermiteSpline.GetEndPoint(0).Y, MyDoc)
                ZStartPoint = ConvertFeetToProjectUnits(MyHermiteSpline.GetEndPoint(0).Z, MyDoc)
            Catch ex As Exception
                Dim stop1 As String = ""
            End Try

            Try
                XEndPoint = ConvertFeetToProjectUnits(MyHermiteSpline.GetEndPoint(1).X, MyDoc)
                YEndPoint = ConvertFeetToProjectUnits(MyHermiteSpline.GetEndPoint(1).Y, MyDoc)
                ZEndPoint = ConvertFeetToProjectUnits(MyHermiteSpline.GetEndPoint(1).Z, MyDoc)
            Catch ex As Exception
                Dim stop1 As String = ""
            End Try

            ' Seven short fields, the same positions as the LINE and NURBS records.
            If UseAbbreviated = True Then
                MyFormattedString = HermiteSplineType & MyDelimiter &
                                    XStartPoint & MyDelimiter &
                                    YStartPoint & MyDelimiter &
                                    ZStartPoint & MyDelimiter &
                                    XEndPoint & MyDelimiter &
                                    YEndPoint & MyDelimiter &
                                    ZEndPoint
            Else
                ' Seventeen columns: identifiers, label and six endpoint values, then seven
                ' columns that stay empty because this branch never fills them.
                MyFormattedString = ElementIDString & vbTab &
                                FamilyString & vbTab &
                                TypeString & vbTab &
                                HermiteSplineType & vbTab &
                                XStartPoint & vbTab &
                                YStartPoint & vbTab &
                                ZStartPoint & vbTab &
                                XEndPoint & vbTab &
                                YEndPoint & vbTab &
                                ZEndPoint & vbTab &
                                StartTangentZ & vbTab &
                                StartTangentY & vbTab &
                                ControlPoints & vbTab &
                                NumberOfPoints & vbTab &
                                Multiplicities & vbTab &
                                Grip1Z & vbTab &
                                Grip2Y
            End If

            Return MyFormattedString
        Else
            'Nothing here yet.
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Returns the field at zero-based MyIndex after splitting StringToParse on Delimiter, or an
    ''' empty string when there is no such field. Empty fields are kept, and the record layouts
    ''' above rely on that. In CIRCLE;;;;;;;cx;cy;cz;r;len, index 7 gives cx; if empty entries were
    ''' dropped, cx would move to index 1.
    ''' </summary>
    Public Function GetSpecificValueFromString(ByVal StringToParse As String, ByVal MyIndex As Integer, ByVal Delimiter As String) As Object
        Dim MyReturn As String = ""
        Dim ParsedDataArray() As String

        ' Split sits outside the Try, so StringToParse must not be Nothing. An empty input splits
        ' into one empty field, so every index then returns "".
        ParsedDataArray = StringToParse.Split(New String() {Delimiter}, StringSplitOptions.None)

        ' Any index outside zero to the field count minus one, negatives included, raises an
        ' exception that is swallowed, leaving MyReturn empty. For example, with
        ' "LINE;a;b;c;d;e;f", index 4 gives "d" and index 7 gives "".
        Try : MyReturn = ParsedDataArray(MyIndex) : Catch ex As Exception : End Try

        ' Declared As Object, but the value handed back is always a String, possibly empty.
        Return MyReturn
    End Function

End Class
