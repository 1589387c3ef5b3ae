' Converts a Revit curve into the fields of a GeneralTools.LocationInformation object. It first
' gets an offset from the origin of the transform returned by GetLinkTransform for the two
' documents. It then branches on the concrete curve type (line, arc or circle, elliptical arc or
' ellipse, NURBS spline, Hermite spline), fills the type label and the offset points plus any
' radius and length data, and finally derives a plan rotation angle from the start and end points.
' The same object that is passed in is edited and returned, so any fields a branch does not set
' keep the values the caller gave them.
Imports Autodesk.Revit.DB

Partial Public Class GeneralTools

    ''' <summary>
    ''' Point fields are assigned only when their coordinates were read, so a field that is not
    ''' reached keeps its incoming value. Curve types outside the five handled branches leave the
    ''' object unchanged apart from the rotation step at the end.
    ''' </summary>
    Private Function EditLocationInfoFromCurve(ByVal MyLocationInfoToSend As GeneralTools.LocationInformation, ByVal geoCurve As Autodesk.Revit.DB.Curve, ByVal MyGeneralTools As GeneralTools, ByVal UnitsDoc As Autodesk.Revit.DB.Document, ByVal MyDoc As Autodesk.Revit.DB.Document) As GeneralTools.LocationInformation
        ' Only the Origin of this transform is used, so points are shifted by a pure translation;
        ' any rotation or scaling held in the transform is not applied to the curve geometry.
        Dim myTranform = GetLinkTransform(UnitsDoc, MyDoc)
        Dim pt = New XYZ(myTranform.Origin.X, myTranform.Origin.Y, myTranform.Origin.Z)
        Dim IncX As Double = pt.X
        Dim IncY As Double = pt.Y
        Dim IncZ As Double = pt.Z

        ' Each branch holds coordinates in String locals that start empty and are filled by
        ' implicit Double-to-String conversion. The XYZ constructors later convert them back to
        ' Double, and an empty x1 or x2 means that point's read did not finish.
        If TypeOf (geoCurve) Is Autodesk.Revit.DB.Line Then
            Dim x1 As String, y1 As String, z1 As String, x2 As String, y2 As String, z2 As String
            Dim LeftX As String, LeftY As String, LeftZ As String
            Dim RightX As String, RightY As String, RightZ As String
            Dim CenterX As String, CenterY As String, CenterZ As String
            Dim RadiusX As String, RadiusY As String, LocationType As String, Radius As String, Length As String
            x1 = "" : y1 = "" : z1 = "" : x2 = "" : y2 = "" : z2 = "" : LocationType = ""
            Dim MyLine As Autodesk.Revit.DB.Line = TryCast(geoCurve, Autodesk.Revit.DB.Line)
            LocationType = "LINE"

            ' Each endpoint is read in its own Try, so a failure on one end still lets the other
            ' end be stored.
            Try
                x1 = (MyLine.GetEndPoint(0).X + IncX)
                y1 = (MyLine.GetEndPoint(0).Y + IncY)
                z1 = (MyLine.GetEndPoint(0).Z + IncZ)
            Catch ex As Exception
            End Try
            Try
                x2 = (MyLine.GetEndPoint(1).X + IncX)
                y2 = (MyLine.GetEndPoint(1).Y + IncY)
                z2 = (MyLine.GetEndPoint(1).Z + IncZ)
            Catch ex As Exception
            End Try
            ' Only x1 and x2 are tested before building the XYZ; y and z are assumed to have been
            ' filled in the same Try block.
            MyLocationInfoToSend.LocationType = LocationType
            If x1 <> "" Then
                MyLocationInfoToSend.StartPoint = New Autodesk.Revit.DB.XYZ(x1, y1, z1)
            End If
            If x2 <> "" Then
                MyLocationInfoToSend.EndPoint = New Autodesk.Revit.DB.XYZ(x2, y2, z2)
            End If

        ElseIf TypeOf (geoCurve) Is Autodesk.Revit.DB.Arc Then
            Dim MyArc As Autodesk.Revit.DB.Arc
            MyArc = TryCast(geoCurve, Autodesk.Revit.DB.Arc)
            Dim x1 As String, y1 As String, z1 As String, x2 As String, y2 As String, z2 As String
            Dim LeftX As String, LeftY As String, LeftZ As String
            Dim RightX As String, RightY As String, RightZ As String
            Dim CenterX As String, CenterY As String, CenterZ As String
            Dim RadiusX As String, RadiusY As String, LocationType As String, Radius As String, Length As String
            x1 = "" : y1 = "" : z1 = "" : x2 = "" : y2 = "" : z2 = "" : LocationType = "" : Radius = "" : CenterX = "" : CenterY = "" : CenterZ = "" : Length = ""

            ' A bound arc keeps its real endpoints and also records its center. An unbound arc is
            ' a full circle, which has no endpoints, so the other branch builds a representative
            ' start point instead.
            If MyArc.IsBound Then
                LocationType = "ARC"
                Try
                    x1 = (MyArc.GetEndPoint(0).X + IncX)
                    y1 = (MyArc.GetEndPoint(0).Y + IncY)
                    z1 = (MyArc.GetEndPoint(0).Z + IncZ)
                Catch ex As Exception
                End Try
                Try
                    x2 = (MyArc.GetEndPoint(1).X + IncX)
                    y2 = (MyArc.GetEndPoint(1).Y + IncY)
                    z2 = (MyArc.GetEndPoint(1).Z + IncZ)
                Catch ex As Exception
                End Try

                Try
                    CenterX = ((MyArc.Center.X) + IncX)
                    CenterY = ((MyArc.Center.Y) + IncY)
                    CenterZ = (MyArc.Center.Z + IncZ)
                Catch ex As Exception
                End Try
            Else
                LocationType = "CIRCLE"
                Try
                    CenterX = ((MyArc.Center.X) + IncX)
                    CenterY = ((MyArc.Center.Y) + IncY)
                    CenterZ = ((MyArc.Center.Z) + IncZ)
                    ' The circle's start and end are both set to the center moved by Radius along
                    ' world Y, not along the arc's own axes. For example, with center (10,5,0),
                    ' radius 2 and offset (100,0,0), StartPoint = EndPoint = (110,7,0), and
                    ' CenterPoint = (110,5,0).
                    x1 = ((MyArc.Center.X) + IncX)
                    y1 = ((MyArc.Center.Y + MyArc.Radius) + IncY)
                    z1 = ((MyArc.Center.Z) + IncZ)
                    x2 = x1
                    y2 = y1
                    z2 = z1
                Catch ex As Exception
                End Try
            End If
            ' Radius and Length are read for bound and unbound arcs alike and are stored as
            ' strings. Each is left empty if its read throws.
            Try
                Radius = MyArc.Radius.ToString
            Catch ex As Exception
            End Try
            Try
                Length = MyArc.Length.ToString
            Catch ex As Exception
            End Try
            MyLocationInfoToSend.LocationType = LocationType
            If x1 <> "" Then
                MyLocationInfoToSend.StartPoint = New Autodesk.Revit.DB.XYZ(x1, y1, z1)
            End If
            If x2 <> "" Then
                MyLocationInfoToSend.EndPoint = New Autodesk.Revit.DB.XYZ(x2, y2, z2)
            End If
            If CenterX <> "" Then
                MyLocationInfoToSend.CenterPoint = New Autodesk.Revit.DB.XYZ(CenterX, CenterY, CenterZ)
            End If
            ' Normal is copied without the offset, because a translation does not change a
            ' direction vector.
            MyLocationInfoToSend.Normal = MyArc.Normal
            MyLocationInfoToSend.Radius = Radius
            MyLocationInfoToSend.Length = Length
        ElseIf TypeOf (geoCurve) Is Autodesk.Revit.DB.Ellipse Then
            Dim MyEllipse As Autodesk.Revit.DB.Ellipse
            MyEllipse = TryCast(geoCurve, Autodesk.Revit.DB.Ellipse)
            Dim x1 As String, y1 As String, z1 As String, x2 As String, y2 As String, z2 As String
            Dim LeftX As String, LeftY As String, LeftZ As String
            Dim RightX As String, RightY As String, RightZ As String
            Dim CenterX As String, CenterY As String, CenterZ As String
            Dim RadiusX As String, RadiusY As String, LocationType As String, Radius As String, Length As String
            x1 = "" : y1 = "" : z1 = "" : x2 = "" : y2 = "" : z2 = "" : LocationType = "" : Radius = "" : CenterX = "" : CenterY = "" : CenterZ = "" : Length = ""
            RadiusX = "" : RadiusY = ""
            ' A bound ellipse is stored like a bound arc, with both endpoints and its center. An
            ' unbound full ellipse gets only a start point and a center.
            If MyEllipse.IsBound Then
                LocationType = "ELLIPTICAL ARC"
                Try
                    x1 = (MyEllipse.GetEndPoint(0).X + IncX)
                    y1 = (MyEllipse.GetEndPoint(0).Y + IncY)
                    z1 = (MyEllipse.GetEndPoint(0).Z + IncZ)
                Catch ex As Exception
                End Try
                Try
                    x2 = (MyEllipse.GetEndPoint(1).X + IncX)
                    y2 = (MyEllipse.GetEndPoint(1).Y + IncY)
                    z2 = (MyEllipse.GetEndPoint(1).Z + IncZ)
                Catch ex As Exception
                End Try
                Try
                    CenterX = ((MyEllipse.Center.X) + IncX)
                    CenterY = ((MyEllipse.Center.Y) + IncY)
                    CenterZ = (MyEllipse.Center.Z + IncZ)
                Catch ex As Exception
                End Try
            Else
                LocationType = "ELLIPSE"
                Try
                    CenterX = ((MyEllipse.Center.X) + IncX)
                    CenterY = ((MyEllipse.Center.Y) + IncY)
                    CenterZ = ((MyEllipse.Center.Z) + IncZ)
                    ' The start point of a full ellipse is its offset center. x2 stays empty here,
                    ' so EndPoint is not assigned and keeps whatever the passed-in object already
                    ' held.
                    x1 = ((MyEllipse.Center.X) + IncX)
                    y1 = ((MyEllipse.Center.Y) + IncY)
                    z1 = ((MyEllipse.Center.Z) + IncZ)
                Catch ex As Exception
                End Try
            End If

            ' Length, RadiusX and RadiusY are each read in a separate Try, so one failure leaves
            ' only that value empty. Unlike the arc branch, this branch does not copy Normal.
            Try
                Length = MyEllipse.Length.ToString
            Catch ex As Exception
            End Try
            Try
                RadiusX = MyEllipse.RadiusX.ToString
            Catch ex As Exception
            End Try
            Try
                RadiusY = MyEllipse.RadiusY.ToString
            Catch ex As Exception
            End Try

            ' RadiusX, RadiusY and Length are always written, even when empty, which replaces
            ' earlier values on the object.
            MyLocationInfoToSend.LocationType = LocationType
            If x1 <> "" Then
                MyLocationInfoToSend.StartPoint = New Autodesk.Revit.DB.XYZ(x1, y1, z1)
            End If
            If x2 <> "" Then
                MyLocationInfoToSend.EndPoint = New Autodesk.Revit.DB.XYZ(x2, y2, z2)
            End If
            If CenterX <> "" Then
                MyLocationInfoToSend.CenterPoint = New Autodesk.Revit.DB.XYZ(CenterX, CenterY, CenterZ)
            End If
            MyLocationInfoToSend.RadiusX = RadiusX
            MyLocationInfoToSend.RadiusY = RadiusY
            MyLocationInfoToSend.Length = Length

        ElseIf TypeOf (geoCurve) Is Autodesk.Revit.DB.NurbSpline Then
            Dim MyNurbSpline As Autodesk.Revit.DB.NurbSpline
            MyNurbSpline = TryCast(geoCurve, Autodesk.Revit.DB.NurbSpline)
            Dim x1 As String, y1 As String, z1 As String, x2 As String, y2 As String, z2 As String
            Dim LeftX As String, LeftY As String, LeftZ As String
            Dim RightX As String, RightY As String, RightZ As String
            Dim CenterX As String, CenterY As String, CenterZ As String
            Dim RadiusX As String, RadiusY As String, LocationType As String, Radius As String, Length As String
            x1 = "" : y1 = "" : z1 = "" : x2 = "" : y2 = "" : z2 = "" : LocationType = "" : Radius = "" : CenterX = "" : CenterY = "" : CenterZ = "" : Length = ""
            RadiusX = "" : RadiusY = ""
            ' A NURBS spline records only its two offset endpoints. No center, radius or length is
            ' set for it.
            LocationType = "NURB SPLINE"
            Try
                x1 = (MyNurbSpline.GetEndPoint(0).X + IncX)
                y1 = (MyNurbSpline.GetEndPoint(0).Y + IncY)
                z1 = (MyNurbSpline.GetEndPoint(0).Z + IncZ)
            Catch ex As Exception
            End Try
            Try
                x2 = (MyNurbSpline.GetEndPoint(1).X + IncX)
                y2 = (MyNurbSpline.GetEndPoint(1).Y + IncY)
                z2 = (MyNurbSpline.GetEndPoint(1).Z + IncZ)
            Catch ex As Exception
            End Try

            MyLocationInfoToSend.LocationType = LocationType
            If x1 <> "" Then
                MyLocationInfoToSend.StartPoint = New Autodesk.Revit.DB.XYZ(x1, y1, z1)
            End If
            If x2 <> "" Then
                MyLocationInfoToSend.EndPoint = New Autodesk.Revit.DB.XYZ(x2, y2, z2)
            End If

        ElseIf TypeOf (geoCurve) Is Autodesk.Revit.DB.HermiteSpline Then
            Dim MyHermiteSpline As Autodesk.Revit.DB.HermiteSpline
            MyHermiteSpline = TryCast(geoCurve, Autodesk.Revit.DB.HermiteSpline)
            Dim x1 As String, y1 As String, z1 As String, x2 As String, y2 As String, z2 As String
            Dim LeftX As String, LeftY As String, LeftZ As String
            Dim RightX As String, RightY As String, RightZ As String
            Dim CenterX As String, CenterY As String, CenterZ As String
            Dim RadiusX As String, RadiusY As String, LocationType As String, Radius As String, Length As String
            x1 = "" : y1 = "" : z1 = "" : x2 = "" : y2 = "" : z2 = "" : LocationType = "" : Radius = "" : CenterX = "" : CenterY = "" : CenterZ = "" : Length = ""
            RadiusX = "" : RadiusY = ""

            ' A Hermite spline is handled the same way as the NURBS spline: label plus offset
            ' endpoints only.
            LocationType = "HERMITE SPLINE"
            Try
                x1 = (MyHermiteSpline.GetEndPoint(0).X + IncX)
                y1 = (MyHermiteSpline.GetEndPoint(0).Y + IncY)
                z1 = (MyHermiteSpline.GetEndPoint(0).Z + IncZ)
            Catch ex As Exception
            End Try
            Try
                x2 = (MyHermiteSpline.GetEndPoint(1).X + IncX)
                y2 = (MyHermiteSpline.GetEndPoint(1).Y + IncY)
                z2 = (MyHermiteSpline.GetEndPoint(1).Z + IncZ)
            Catch ex As Exception
            End Try

            MyLocationInfoToSend.LocationType = LocationType
            If x1 <> "" Then
                MyLocationInfoToSend.StartPoint = New Autodesk.Revit.DB.XYZ(x1, y1, z1)
            End If
            If x2 <> "" Then
                MyLocationInfoToSend.EndPoint = New Autodesk.Revit.DB.XYZ(x2, y2, z2)
            End If
        Else
        End If
        ' Rotation is computed whenever both points are present on the object, including points
        ' that came in with the object rather than from this call. The non-short-circuit And
        ' evaluates both checks, which is harmless here because each is only a null test.
        If Not MyLocationInfoToSend.StartPoint Is Nothing And Not MyLocationInfoToSend.EndPoint Is Nothing Then
            Dim V1x As Double, V1y As Double, V1M As Double, MyCos As Double, MySin As Double, Angle As Double
            ' Only X and Y differences are used, so the angle is measured in plan and the Z
            ' difference is ignored.
            V1x = MyLocationInfoToSend.EndPoint.X - MyLocationInfoToSend.StartPoint.X
            V1y = MyLocationInfoToSend.EndPoint.Y - MyLocationInfoToSend.StartPoint.Y
            ' Atan2 gives radians in the range -pi to pi, which is converted to degrees and
            ' rounded to three decimals. For example, start (0,0) and end (1,1) give 45, and end
            ' (-1,0) gives 180. For a full circle, start equals end, so Atan2(0,0) returns 0 and
            ' the rotation is 0.
            Angle = Math.Round(Math.Atan2(V1y, V1x) * 180 / Math.PI, 3)
            MyLocationInfoToSend.Rotation = Angle
        End If

        ' The returned reference is the same object the caller passed in, so the caller's instance
        ' already reflects every change.
        Return MyLocationInfoToSend
    End Function

End Class
