' Collects the UniqueIds of MEP elements that share a type with a source element and are reached
' through its connectors, and turns a Revit curve into the point, radius and angle fields of a
' LocationInformation object. GetGUIDsFromConnector walks one connector's references and, when a
' neighbour has a different type, passes that neighbour to GetAllGUIDsConnectedToElement to look
' one hop further. EditLocationInfoFromCurve reads the origin of the transform returned by
' GetLinkTransform and adds it to every point it writes. It then branches on the curve subclass
' and finishes by deriving a plan rotation from the stored start and end points.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Events
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.Win32
Imports Lucifer
Imports System.Windows.Forms.DataGridView
Imports System.Runtime.Remoting.Messaging
Imports System.Net.NetworkInformation
Imports System.Security.Cryptography.Pkcs
Imports System.Security.Cryptography
Imports Autodesk.Revit.UI.Selection
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Window
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.TextBox
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports System.Math
Imports System.DirectoryServices

Partial Public Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns UniqueIds of elements of type SourceTypeID that are joined to ConnectorToUse, either
    ''' directly or through one intermediate element of another type. The source element, identified
    ''' by SourceGUID, is left out, and repeated ids are not removed.
    ''' </summary>
    Private Function GetGUIDsFromConnector(ConnectorToUse As Connector, SourceGUID As String, SourceTypeID As ElementId) As List(Of String)

        'enumerate throug the connectors
        'each connector has a connectionmanager

        Dim ReturnList As New List(Of String)

        ' AllRefs gives the connectors that this connector is joined to, so each entry's Owner is
        ' a neighbouring element.
        Dim AllrefConnectors = ConnectorToUse.AllRefs

        For Each OtherConnector As Connector In AllrefConnectors

            ' The connector's own element can appear among the references; the empty Then branch
            ' skips it so the source never reports itself.
            If OtherConnector.Owner.UniqueId.ToString = SourceGUID Then
            Else

                ' A neighbour of the same type is kept as is; any other neighbour, such as a
                ' fitting, is searched one level deeper instead.
                If OtherConnector.Owner.GetTypeId.Equals(SourceTypeID) Then
                    ReturnList.Add(OtherConnector.Owner.UniqueId.ToString)
                Else
                    'call a new function
                    Dim MyNewList = GetAllGUIDsConnectedToElement(OtherConnector.Owner, SourceTypeID)
                    ' The deeper search looks at every connector of the intermediate element, so
                    ' it can lead back to the source; those ids are filtered out here.
                    For Each ThisGUID In MyNewList
                        If ThisGUID = SourceGUID Then
                        Else
                            ReturnList.Add(ThisGUID)
                        End If
                    Next
                End If
            End If
        Next

        ' An empty list means nothing of the matching type was found within two hops.
        Return ReturnList
    End Function

    ''' <summary>
    ''' Looks one hop out from ConnectedElement and collects the UniqueId of every connected owner
    ''' whose type is SourceTypeID. Only family instances with an MEP model are searched; any other
    ''' element yields an empty list. If reading the connector manager throws, an empty list is
    ''' returned as well.
    ''' </summary>
    Private Function GetAllGUIDsConnectedToElement(ConnectedElement As Element, SourceTypeID As ElementId) As List(Of String)


        ' Created up front so that each early exit and each non-matching path returns an empty
        ' list rather than Nothing.
        Dim ReturnList As New List(Of String)


        ' Only family instances expose MEPModel; pipes, ducts and other non-family elements fail
        ' this cast and give an empty result.
        Dim MyFamilyInstance = TryCast(ConnectedElement, FamilyInstance)

        If MyFamilyInstance IsNot Nothing Then

            Dim MyMEPModel = MyFamilyInstance.MEPModel
            If MyMEPModel IsNot Nothing Then

                Dim MyConnector As ConnectorManager

                Try
                    ' Reading ConnectorManager is wrapped because it can throw for some MEP
                    ' models; the whole search is then abandoned.
                    MyConnector = MyMEPModel.ConnectorManager

                Catch ex As Exception
                    Return ReturnList

                End Try


                ' Each connector of the element is visited, and the search goes only one level
                ' deep here; it does not recurse further.
                For Each ThisConnector As Connector In MyConnector.Connectors

                    Dim AllrefConnectors = ThisConnector.AllRefs
                    For Each OtherConnector As Connector In AllrefConnectors

                        ' Matches are made by type id alone, so the element's own connectors'
                        ' partners, including the original source, can be included.
                        If OtherConnector.Owner.GetTypeId.Equals(SourceTypeID) Then

                            ReturnList.Add(OtherConnector.Owner.UniqueId.ToString)

                        End If
                    Next
                Next
            Else

            End If
        End If

        Return ReturnList

    End Function

    ''' <summary>
    ''' Fills MyLocationInfoToSend from geoCurve and returns the same object. Fields are overwritten
    ''' only when a value was read, so values already on the object survive for parts that are not
    ''' set. Curve types other than Line, Arc, Ellipse, NurbSpline and HermiteSpline change no
    ''' geometry fields.
    ''' </summary>
    Private Function EditLocationInfoFromCurve(MyLocationInfoToSend As LocationInformation, geoCurve As Curve, MyGeneralTools As GeneralTools, UnitsDoc As Document) As LocationInformation

        ' Only the transform's Origin is used below, so points are shifted by a translation; any
        ' rotation in the transform is not applied.
        Dim MyTransform As Transform = GetLinkTransform(UnitsDoc)

        Dim MyLocationPoint As XYZ = New XYZ(MyTransform.Origin.X, MyTransform.Origin.Y, MyTransform.Origin.Z)
        ' Offsets added to every coordinate. For example, with origin (100, 50, 0), a line start
        ' at (2, 3, 0) is stored as (102, 53, 0).
        Dim NewX = MyLocationPoint.X
        Dim NewY = MyLocationPoint.Y
        Dim NewZ = MyLocationPoint.Z


        If TypeOf geoCurve Is Line Then

#Region "Lines"

            ' Coordinates are held as strings so that an empty string can mark a read that failed;
            ' several of these locals are declared but never filled for lines.
            Dim StartPointX As String = ""
            Dim StartPointY As String = ""
            Dim StartPointZ As String = ""
            Dim EndPointX As String = ""
            Dim EndPointY As String = ""
            Dim EndPointZ As String = ""
            Dim CenterPointX As String = ""
            Dim CenterPointY As String = ""
            Dim CenterPointZ As String = ""
            Dim RadiusX As String = ""
            Dim RadiusY As String = ""
            Dim Length As String = ""
            Dim LocationType As String = ""

            Dim MyLine As Line = TryCast(geoCurve, Line)

            LocationType = "LINE"
            ' A failure while reading the start point leaves the start strings empty, and
            ' StartPoint is then left unchanged.
            Try
                StartPointX = CStr(MyLine.GetEndPoint(0).X + NewX)
                StartPointY = CStr(MyLine.GetEndPoint(0).Y + NewY)
                StartPointZ = CStr(MyLine.GetEndPoint(0).Z + NewZ)

            Catch ex As Exception

            End Try

            Try
                EndPointX = CStr(MyLine.GetEndPoint(1).X + NewX)
                EndPointY = CStr(MyLine.GetEndPoint(1).Y + NewY)
                EndPointZ = CStr(MyLine.GetEndPoint(1).Z + NewZ)

            Catch ex As Exception

            End Try


            MyLocationInfoToSend.LocationType = LocationType

            ' Only the X string is checked. A point is built only when its X coordinate was read.
            If StartPointX <> "" Then
                MyLocationInfoToSend.StartPoint = New XYZ(CDbl(StartPointX), CDbl(StartPointY), CDbl(StartPointZ))
            End If
            If EndPointX <> "" Then
                MyLocationInfoToSend.EndPoint = New XYZ(CDbl(EndPointX), CDbl(EndPointY), CDbl(EndPointZ))
            End If

#End Region

        ElseIf TypeOf geoCurve Is Arc Then

#Region "Arcs"
            Dim MyArc As Arc = TryCast(geoCurve, Arc)

            Dim StartPointX As String = ""
            Dim StartPointY As String = ""
            Dim StartPointZ As String = ""
            Dim EndPointX As String = ""
            Dim EndPointY As String = ""
            Dim EndPointZ As String = ""
            Dim CenterPointX As String = ""
            Dim CenterPointY As String = ""
            Dim CenterPointZ As String = ""
            Dim Radius As String = ""
            Dim RadiusX As String = ""
            Dim RadiusY As String = ""
            Dim Length As String = ""
            Dim LocationType As String = ""

            ' An unbound arc is a full circle, which has no real end points, so the else branch
            ' makes up a start point instead.
            If MyArc.IsBound Then
                LocationType = "ARC"
                Try
                    StartPointX = CStr(MyArc.GetEndPoint(0).X + NewX)
                    StartPointY = CStr(MyArc.GetEndPoint(0).Y + NewY)
                    StartPointZ = CStr(MyArc.GetEndPoint(0).Z + NewZ)

                Catch ex As Exception

                End Try


                Try
                    EndPointX = CStr(MyArc.GetEndPoint(1).X + NewX)
                    EndPointY = CStr(MyArc.GetEndPoint(1).Y + NewY)
                    EndPointZ = CStr(MyArc.GetEndPoint(1).Z + NewZ)

                Catch ex As Exception

                End Try

                Try
                    CenterPointX = CStr(MyArc.Center.X + NewX)
                    CenterPointY = CStr(MyArc.Center.Y + NewY)
                    CenterPointZ = CStr(MyArc.Center.Z + NewZ)


                Catch ex As Exception

                End Try

            Else
                ' Start and end are both placed at the top of the circle, at Center plus Radius in
                ' Y. For example, center (10, 5, 0) with radius 2 and no offset gives start = end
                ' = (10, 7, 0), and the rotation below becomes 0.
                LocationType = "CIRCLE"

                Try
                    CenterPointX = CStr(MyArc.Center.X + NewX)
                    CenterPointY = CStr(MyArc.Center.Y + NewY)
                    CenterPointZ = CStr(MyArc.Center.Z + NewZ)
                    StartPointX = CStr(MyArc.Center.X + NewX)
                    StartPointY = CStr(MyArc.Center.Y + MyArc.Radius + NewY)
                    StartPointZ = CStr(MyArc.Center.Z + NewZ)
                    EndPointX = StartPointX
                    EndPointY = StartPointY
                    EndPointZ = StartPointZ

                Catch ex As Exception

                End Try

            End If

            Try
                ' The radius and length are stored as strings in the object, not as doubles, and
                ' stay empty if reading them throws.
                Radius = MyArc.Radius.ToString()
            Catch ex As Exception

            End Try

            Try
                Length = MyArc.Length.ToString()
            Catch ex As Exception

            End Try

            MyLocationInfoToSend.LocationType = LocationType

            If StartPointX <> "" Then
                MyLocationInfoToSend.StartPoint = New XYZ(CDbl(StartPointX), CDbl(StartPointY), CDbl(StartPointZ))
            End If
            If EndPointX <> "" Then
                MyLocationInfoToSend.EndPoint = New XYZ(CDbl(EndPointX), CDbl(EndPointY), CDbl(EndPointZ))
            End If

            If CenterPointX <> "" Then
                MyLocationInfoToSend.CenterPoint = New XYZ(CDbl(CenterPointX), CDbl(CenterPointY), CDbl(CenterPointZ))

            End If


            ' Normal is copied directly and is not shifted, because it is a direction rather than
            ' a position.
            MyLocationInfoToSend.Normal = MyArc.Normal
            MyLocationInfoToSend.Radius = Radius
            MyLocationInfoToSend.Length = Length

#End Region

        ElseIf TypeOf geoCurve Is Ellipse Then

#Region "Ellipses"

            Dim MyEllipse As Ellipse = TryCast(geoCurve, Ellipse)

            Dim StartPointX As String = ""
            Dim StartPointY As String = ""
            Dim StartPointZ As String = ""
            Dim EndPointX As String = ""
            Dim EndPointY As String = ""
            Dim EndPointZ As String = ""
            Dim CenterPointX As String = ""
            Dim CenterPointY As String = ""
            Dim CenterPointZ As String = ""
            Dim Radius As String = ""
            Dim RadiusX As String = ""
            Dim RadiusY As String = ""
            Dim Length As String = ""
            Dim LocationType As String = ""

            ' A bound ellipse is an elliptical arc with real end points; an unbound one is a
            ' closed ellipse.
            If MyEllipse.IsBound Then
                LocationType = "ELLIPTICAL ARC"
                Try
                    StartPointX = CStr(MyEllipse.GetEndPoint(0).X + NewX)
                    StartPointY = CStr(MyEllipse.GetEndPoint(0).Y + NewY)
                    StartPointZ = CStr(MyEllipse.GetEndPoint(0).Z + NewZ)

                Catch ex As Exception

                End Try


                Try
                    EndPointX = CStr(MyEllipse.GetEndPoint(1).X + NewX)
                    EndPointY = CStr(MyEllipse.GetEndPoint(1).Y + NewY)
                    EndPointZ = CStr(MyEllipse.GetEndPoint(1).Z + NewZ)

                Catch ex As Exception

                End Try

                Try
                    CenterPointX = CStr(MyEllipse.Center.X + NewX)
                    CenterPointY = CStr(MyEllipse.Center.Y + NewY)
                    CenterPointZ = CStr(MyEllipse.Center.Z + NewZ)

                Catch ex As Exception

                End Try

            Else
                LocationType = "ELLIPSE"
                Try
                    CenterPointX = CStr(MyEllipse.Center.X + NewX)
                    CenterPointY = CStr(MyEllipse.Center.Y + NewY)
                    CenterPointZ = CStr(MyEllipse.Center.Z + NewZ)
                    ' For a closed ellipse the start point is set to the center. EndPoint is not
                    ' written, so any earlier EndPoint stays in place and is used in the rotation
                    ' below.
                    StartPointX = CStr(MyEllipse.Center.X + NewX)
                    StartPointY = CStr(MyEllipse.Center.Y + NewY)
                    StartPointZ = CStr(MyEllipse.Center.Z + NewZ)

                Catch ex As Exception

                End Try

            End If

            Try
                Length = MyEllipse.Length.ToString()
            Catch ex As Exception

            End Try
            Try
                ' Both semi-axis lengths are kept as strings; the Radius field is not written for
                ' ellipses.
                RadiusX = MyEllipse.RadiusX.ToString()
            Catch ex As Exception

            End Try
            Try
                RadiusY = MyEllipse.RadiusY.ToString()
            Catch ex As Exception

            End Try

            MyLocationInfoToSend.LocationType = LocationType

            If StartPointX <> "" Then
                MyLocationInfoToSend.StartPoint = New XYZ(CDbl(StartPointX), CDbl(StartPointY), CDbl(StartPointZ))
            End If
            If EndPointX <> "" Then
                MyLocationInfoToSend.EndPoint = New XYZ(CDbl(EndPointX), CDbl(EndPointY), CDbl(EndPointZ))
            End If
            If CenterPointX <> "" Then
                MyLocationInfoToSend.CenterPoint = New XYZ(CDbl(CenterPointX), CDbl(CenterPointY), CDbl(CenterPointZ))
            End If
            MyLocationInfoToSend.RadiusX = RadiusX
            MyLocationInfoToSend.RadiusY = RadiusY
            MyLocationInfoToSend.Length = Length

#End Region
        ElseIf TypeOf geoCurve Is NurbSpline Then

#Region "Nurbs"
            Dim MyNurbSPline As NurbSpline = TryCast(geoCurve, NurbSpline)

            Dim StartPointX As String = ""
            Dim StartPointY As String = ""
            Dim StartPointZ As String = ""
            Dim EndPointX As String = ""
            Dim EndPointY As String = ""
            Dim EndPointZ As String = ""
            Dim CenterPointX As String = ""
            Dim CenterPointY As String = ""
            Dim CenterPointZ As String = ""
            Dim Radius As String = ""
            Dim RadiusX As String = ""
            Dim RadiusY As String = ""
            Dim Length As String = ""
            Dim LocationType As String = ""


            ' For splines, only the end points are recorded; center, radius and length are not
            ' set.
            LocationType = "NURB SPLINE"
            Try
                StartPointX = CStr(MyNurbSPline.GetEndPoint(0).X + NewX)
                StartPointY = CStr(MyNurbSPline.GetEndPoint(0).Y + NewY)
                StartPointZ = CStr(MyNurbSPline.GetEndPoint(0).Z + NewZ)

            Catch ex As Exception

            End Try


            Try
                EndPointX = CStr(MyNurbSPline.GetEndPoint(1).X + NewX)
                EndPointY = CStr(MyNurbSPline.GetEndPoint(1).Y + NewY)
                EndPointZ = CStr(MyNurbSPline.GetEndPoint(1).Z + NewZ)

            Catch ex As Exception

            End Try

            MyLocationInfoToSend.LocationType = LocationType

            If StartPointX <> "" Then
                MyLocationInfoToSend.StartPoint = New XYZ(CDbl(StartPointX), CDbl(StartPointY), CDbl(StartPointZ))
            End If
            If EndPointX <> "" Then
                MyLocationInfoToSend.EndPoint = New XYZ(CDbl(EndPointX), CDbl(EndPointY), CDbl(EndPointZ))
            End If

#End Region
        ElseIf TypeOf geoCurve Is HermiteSpline Then

#Region "Hermite"
            Dim MyHermiteSpline As HermiteSpline = TryCast(geoCurve, HermiteSpline)

            Dim StartPointX As String = ""
            Dim StartPointY As String = ""
            Dim StartPointZ As String = ""
            Dim EndPointX As String = ""
            Dim EndPointY As String = ""
            Dim EndPointZ As String = ""
            Dim CenterPointX As String = ""
            Dim CenterPointY As String = ""
            Dim CenterPointZ As String = ""
            Dim Radius As String = ""
            Dim RadiusX As String = ""
            Dim RadiusY As String = ""
            Dim Length As String = ""
            Dim LocationType As String = ""


            ' Handled the same way as NURB splines: a type tag plus shifted end points only.
            LocationType = "HERMITE SPLINE"
            Try
                StartPointX = CStr(MyHermiteSpline.GetEndPoint(0).X + NewX)
                StartPointY = CStr(MyHermiteSpline.GetEndPoint(0).Y + NewY)
                StartPointZ = CStr(MyHermiteSpline.GetEndPoint(0).Z + NewZ)

            Catch ex As Exception

            End Try

            Try
                EndPointX = CStr(MyHermiteSpline.GetEndPoint(1).X + NewX)
                EndPointY = CStr(MyHermiteSpline.GetEndPoint(1).Y + NewY)
                EndPointZ = CStr(MyHermiteSpline.GetEndPoint(1).Z + NewZ)

            Catch ex As Exception

            End Try


            MyLocationInfoToSend.LocationType = LocationType

            If StartPointX <> "" Then
                MyLocationInfoToSend.StartPoint = New XYZ(CDbl(StartPointX), CDbl(StartPointY), CDbl(StartPointZ))
            End If
            If EndPointX <> "" Then
                MyLocationInfoToSend.EndPoint = New XYZ(CDbl(EndPointX), CDbl(EndPointY), CDbl(EndPointZ))
            End If

#End Region

        Else

        End If

        ' Rotation is updated only when both points exist. It may use points left from an earlier
        ' call if this curve did not supply them.
        If MyLocationInfoToSend.StartPoint IsNot Nothing And MyLocationInfoToSend.EndPoint IsNot Nothing Then
            Dim deltaX As Double = MyLocationInfoToSend.EndPoint.X - MyLocationInfoToSend.StartPoint.X
            Dim deltaY As Double = MyLocationInfoToSend.EndPoint.Y - MyLocationInfoToSend.StartPoint.Y
            ' Atan2 of the XY difference gives the plan-view angle, between -180 and 180 degrees.
            ' For example, start (0, 0) and end (1, 1) give 0.7854 rad, which becomes 45. Z is
            ' ignored.
            Dim angleRadians As Double = Math.Atan2(deltaY, deltaX)
            ' The angle is rounded to three decimals. Coincident points, as for a full circle,
            ' give Atan2(0, 0) = 0, so the rotation is 0.
            Dim angleDegrees As Double = Math.Round(angleRadians * 180 / Math.PI, 3)
            MyLocationInfoToSend.Rotation = angleDegrees
        End If

        ' The object that was passed in is the one returned, already changed in place.
        Return MyLocationInfoToSend

    End Function

End Class
