' Joins two, three or four straight ducts, conduits, cable trays or pipes of one kind in the
' active Revit document by building a fitting between their nearest connectors. The list size
' picks the fitting: two gives a transition or an elbow, three a tee and four a cross, while any
' other count returns an empty string with nothing changed. Each element's connectors are copied
' into a list, and GetClosestConnectors pairs the first element with each of the others. The
' chosen connectors are then checked for being free and for their directions before MyDoc.Create
' builds the fitting. When a duct or pipe in the set is a placeholder, the first element's curve
' is first moved to meet the second, and the first two connectors are joined directly instead of
' through a fitting; every change goes straight into the document, so the caller must already hold
' an open transaction.
Imports System.IO
Imports System.Runtime.ConstrainedExecution
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Button
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.Events
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.Exceptions
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Events
Imports Autodesk.Revit.UI.Selection

Partial Public Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The result is an empty string in most outcomes, the exception message when a fitting call
    ''' throws, and Nothing when placeholder curves do not meet, because Exit Function then returns
    ''' the unassigned function value. Exceptions from reading locations, replacing the curve or
    ''' calling GetClosestConnectors are not caught and reach the caller. Element order matters:
    ''' element 1 is the hub that every connector search starts from, and it is the only element
    ''' whose curve may be changed.
    ''' </summary>
    Private Function CreateFittingForLinearElements(ByVal MyElementsToConnect As List(Of Element)) As String
        Dim xMsg As String = ""
        ' Becomes True only after the first element's curve has been moved to the intersection;
        ' from then on the method joins connectors with ConnectTo and builds no fitting.
        Dim xBool As Boolean = False 'Graphically useful for fittings placeholders can  be manipulated


        ' Each count branch repeats the same kind cascade. Elements of mixed kinds, such as a duct
        ' with a pipe, fail every test, leave the iterators Nothing and fall through to the
        ' empty-string return at the end.
        If MyElementsToConnect.Count = 2 Then
            Dim MyElm1 As Element = MyElementsToConnect(0)
            Dim MyElm2 As Element = MyElementsToConnect(1)
            Dim MyElm1Connector1 As Connector
            Dim MyElm1Connector2 As Connector
            Dim MyElm2Connector1 As Connector
            Dim MyElm2Connector2 As Connector
            Dim ClosestConnector1 As Connector
            Dim ClosestConnector2 As Connector
            Dim MyElm1ConnectorIterator As ConnectorSetIterator
            Dim MyElm2ConnectorIterator As ConnectorSetIterator
            ' TryCast gives Nothing for any element that is not a Duct, so the test below passes
            ' only when both elements are ducts.
            Dim MyElm1Duct As Mechanical.Duct = TryCast(MyElm1, Mechanical.Duct)
            Dim MyElm2Duct As Mechanical.Duct = TryCast(MyElm2, Mechanical.Duct)
            If MyElm1Duct IsNot Nothing And MyElm2Duct IsNot Nothing Then
                MyElm1ConnectorIterator = MyElm1Duct.ConnectorManager.Connectors.ForwardIterator
                MyElm2ConnectorIterator = MyElm2Duct.ConnectorManager.Connectors.ForwardIterator

                ' One placeholder in the pair is enough to switch to the curve-moving path; both
                ' flags are read because Or does not short-circuit.
                If MyElm1Duct.IsPlaceholder Or MyElm2Duct.IsPlaceholder Then
                    Dim lCurve1 As LocationCurve = TryCast(MyElm1Duct.Location, LocationCurve)
                    Dim lCurve2 As LocationCurve = TryCast(MyElm2Duct.Location, LocationCurve)
                    ' End points 0 and 1 are the start and end of each location line; these four
                    ' points describe the two segments handed to the intersection routine.
                    Dim StartPointE1 As XYZ = lCurve1.Curve.GetEndPoint(0)
                    Dim EndPointE1 As XYZ = lCurve1.Curve.GetEndPoint(1)
                    Dim StartPointE2 As XYZ = lCurve2.Curve.GetEndPoint(0)
                    Dim EndPointE2 As XYZ = lCurve2.Curve.GetEndPoint(1)
                    ' The code below relies only on this returning Nothing when the segments have
                    ' no meeting point.
                    Dim xPoint As XYZ = Get3DIntersectionFromTwoSegments(StartPointE1, EndPointE1, StartPointE2, EndPointE2)
                    If xPoint IsNot Nothing Then
                        Dim xNewEndPoint As XYZ
                        ' The end farther from the intersection is kept and the nearer end is
                        ' replaced by the intersection, so element 1 runs right up to the meeting
                        ' point. Example: element 1 from (0,0,0) to (10,0,0) with intersection
                        ' (12,0,0) gives distances 12 and 2, so the new line is (0,0,0)-(12,0,0),
                        ' an extension. With intersection (4,0,0) the distances 4 and 6 pick the
                        ' Else branch and give (4,0,0)-(10,0,0), a shortening.
                        If lCurve1.Curve.GetEndPoint(0).DistanceTo(xPoint) > lCurve1.Curve.GetEndPoint(1).DistanceTo(xPoint) Then
                            xNewEndPoint = lCurve1.Curve.GetEndPoint(0)
                            Dim xLine As Line = Autodesk.Revit.DB.Line.CreateBound(xNewEndPoint, xPoint)
                            ' Assigning Curve moves the element in the document at once. This
                            ' needs the caller's open transaction, and the move is not undone if a
                            ' later step fails or returns early.
                            lCurve1.Curve = xLine
                        Else
                            xNewEndPoint = lCurve1.Curve.GetEndPoint(1)
                            ' The intersection takes the place of end point 1 here, so the line
                            ' keeps running from the old start toward the new end and its
                            ' direction is unchanged.
                            Dim xLine As Line = Autodesk.Revit.DB.Line.CreateBound(xPoint, xNewEndPoint)
                            lCurve1.Curve = xLine
                        End If
                        ' This is one of the few places xBool is set, so once a curve has been
                        ' moved no fitting is ever created in this call.
                        xBool = True
                    Else
                        ' Segments that do not meet stop the whole method with a Nothing result.
                        ' Element 2 is never moved, whether or not an intersection is found.
                        Exit Function
                    End If
                End If
            Else
                ' Conduits are tried only after the duct test fails. Conduits and cable trays get
                ' no placeholder handling, so xBool stays False for them.
                Dim MyElm1Conduit As Electrical.Conduit = TryCast(MyElm1, Electrical.Conduit)
                Dim MyElm2Conduit As Electrical.Conduit = TryCast(MyElm2, Electrical.Conduit)
                If MyElm1Conduit IsNot Nothing And MyElm2Conduit IsNot Nothing Then
                    MyElm1ConnectorIterator = MyElm1Conduit.ConnectorManager.Connectors.ForwardIterator
                    MyElm2ConnectorIterator = MyElm2Conduit.ConnectorManager.Connectors.ForwardIterator
                Else
                    ' Cable trays are tested only when the pair is not all ducts and not all
                    ' conduits.
                    Dim MyElm1CableTray As Electrical.CableTray = TryCast(MyElm1, Electrical.CableTray)
                    Dim MyElm2CableTray As Electrical.CableTray = TryCast(MyElm2, Electrical.CableTray)
                    If MyElm1CableTray IsNot Nothing And MyElm2CableTray IsNot Nothing Then
                        MyElm1ConnectorIterator = MyElm1CableTray.ConnectorManager.Connectors.ForwardIterator
                        MyElm2ConnectorIterator = MyElm2CableTray.ConnectorManager.Connectors.ForwardIterator
                    Else
                        Dim MyElm1Pipe As Plumbing.Pipe = TryCast(MyElm1, Plumbing.Pipe)
                        Dim MyElm2Pipe As Plumbing.Pipe = TryCast(MyElm2, Plumbing.Pipe)
                        ' Pipes are the last kind tested; any other element type leaves both
                        ' iterators unset.
                        If MyElm1Pipe IsNot Nothing And MyElm2Pipe IsNot Nothing Then
                            MyElm1ConnectorIterator = MyElm1Pipe.ConnectorManager.Connectors.ForwardIterator
                            MyElm2ConnectorIterator = MyElm2Pipe.ConnectorManager.Connectors.ForwardIterator
                            ' Same curve move as for ducts: the first pipe is moved to its
                            ' intersection with the second pipe.
                            If MyElm1Pipe.IsPlaceholder Or MyElm2Pipe.IsPlaceholder Then
                                Dim lCurve1 As LocationCurve = TryCast(MyElm1Pipe.Location, LocationCurve)
                                Dim lCurve2 As LocationCurve = TryCast(MyElm2Pipe.Location, LocationCurve)
                                Dim StartPointE1 As XYZ = lCurve1.Curve.GetEndPoint(0)
                                Dim EndPointE1 As XYZ = lCurve1.Curve.GetEndPoint(1)
                                Dim StartPointE2 As XYZ = lCurve2.Curve.GetEndPoint(0)
                                Dim EndPointE2 As XYZ = lCurve2.Curve.GetEndPoint(1)
                                Dim xPoint As XYZ = Get3DIntersectionFromTwoSegments(StartPointE1, EndPointE1, StartPointE2, EndPointE2)
                                If xPoint IsNot Nothing Then
                                    Dim xNewEndPoint As XYZ
                                    If lCurve1.Curve.GetEndPoint(0).DistanceTo(xPoint) > lCurve1.Curve.GetEndPoint(1).DistanceTo(xPoint) Then
                                        xNewEndPoint = lCurve1.Curve.GetEndPoint(0)
                                        Dim xLine As Line = Autodesk.Revit.DB.Line.CreateBound(xNewEndPoint, xPoint)
                                        lCurve1.Curve = xLine
                                    Else
                                        xNewEndPoint = lCurve1.Curve.GetEndPoint(1)
                                        Dim xLine As Line = Autodesk.Revit.DB.Line.CreateBound(xPoint, xNewEndPoint)
                                        lCurve1.Curve = xLine
                                    End If
                                    xBool = True
                                Else
                                    ' As with ducts, a missing intersection returns Nothing before
                                    ' any connector is touched.
                                    Exit Function
                                End If
                            End If
                        Else
                        End If
                    End If
                End If
            End If

            ' Both iterators are set only when one of the four kind tests matched.
            If MyElm1ConnectorIterator IsNot Nothing And MyElm2ConnectorIterator IsNot Nothing Then
                Dim ConnectorsOfElement1List As New List(Of Connector)
                ' ForwardIterator starts before the first connector, so MoveNext has to run before
                ' Current is read. The loop copies every connector of the element, not only its
                ' two ends.
                While MyElm1ConnectorIterator.MoveNext
                    ConnectorsOfElement1List.Add(MyElm1ConnectorIterator.Current)
                End While
                If ConnectorsOfElement1List.Count > 1 Then
                    MyElm1Connector1 = ConnectorsOfElement1List(0)
                    MyElm1Connector2 = ConnectorsOfElement1List(1)
                End If
                Dim ConnectorsOfElement2List As New List(Of Connector)
                While MyElm2ConnectorIterator.MoveNext
                    ConnectorsOfElement2List.Add(MyElm2ConnectorIterator.Current)
                End While
                If ConnectorsOfElement2List.Count > 1 Then
                    MyElm2Connector1 = ConnectorsOfElement2List(0)
                    MyElm2Connector2 = ConnectorsOfElement2List(1)
                End If
                Dim ClosestConnectors As New List(Of Connector)
                ' GetClosestConnectors receives both full lists. The code treats the first two
                ' entries of its result as the pair to join: index 0 becomes ClosestConnector1 and
                ' index 1 becomes ClosestConnector2.
                ClosestConnectors = GetClosestConnectors(ConnectorsOfElement1List, ConnectorsOfElement2List)
                ' Fewer than two entries leave both connectors Nothing, and the check below then
                ' falls through to the empty-string return.
                If ClosestConnectors.Count > 1 Then
                    ClosestConnector1 = ClosestConnectors(0)
                    ClosestConnector2 = ClosestConnectors(1)
                End If

                If ClosestConnector1 IsNot Nothing And ClosestConnector2 IsNot Nothing Then
                    ' An occupied connector means the pair counts as already joined. The method
                    ' returns an empty string and creates nothing, but a curve move made above
                    ' stays in place.
                    If ClosestConnector1.IsConnected Or ClosestConnector2.IsConnected Then
                        CreateFittingForLinearElements = xMsg
                        Exit Function
                    Else

                        ' After a placeholder curve move, the connectors are joined directly
                        ' rather than through a fitting.
                        If xBool = True Then
                            Try
                                ' A ConnectTo failure is caught and dropped, so the caller still
                                ' gets an empty string and cannot tell whether the join happened.
                                ClosestConnector1.ConnectTo(ClosestConnector2)
                            Catch ex As Exception
                                Dim x As String = ""
                            End Try
                            CreateFittingForLinearElements = xMsg
                            Exit Function
                        Else
                            Dim IsGraphicallyFine As Boolean = False
                            ' If either connector has no coordinate system, the pair counts as not
                            ' aligned and gets an elbow.
                            If ClosestConnector1.CoordinateSystem IsNot Nothing And ClosestConnector2.CoordinateSystem IsNot Nothing Then
                                ' IsAlmostEqualTo compares within Revit's default tolerance, and
                                ' the negated test covers connectors that face each other.
                                ' Example: BasisZ (1,0,0) and (-1,0,0) match the second test, so
                                ' the in-line pair gets a transition; (1,0,0) and (0,1,0) match
                                ' neither test, so the right-angle pair gets an elbow.
                                If ClosestConnector1.CoordinateSystem.BasisZ.IsAlmostEqualTo(ClosestConnector2.CoordinateSystem.BasisZ) Or ClosestConnector1.CoordinateSystem.BasisZ.IsAlmostEqualTo(-ClosestConnector2.CoordinateSystem.BasisZ) Then
                                    IsGraphicallyFine = True
                                End If
                            End If

                            If IsGraphicallyFine = True Then
                                Try
                                    ' A transition joins the two ends along one straight line.
                                    MyDoc.Create.NewTransitionFitting(ClosestConnector1, ClosestConnector2)
                                Catch ex As Exception
                                    ' Revit's message becomes the result, and no elbow is tried
                                    ' after a failed transition.
                                    CreateFittingForLinearElements = ex.Message.ToString
                                    Exit Function
                                End Try
                            Else
                                Try
                                    ' The elbow is the fallback for every pair whose directions
                                    ' are not parallel, including pairs with a missing coordinate
                                    ' system.
                                    MyDoc.Create.NewElbowFitting(ClosestConnector1, ClosestConnector2)
                                Catch ex As Exception
                                    CreateFittingForLinearElements = ex.Message.ToString
                                    Exit Function
                                End Try
                            End If
                            ' Reached only after the fitting call succeeded.
                            CreateFittingForLinearElements = xMsg
                            Exit Function
                        End If
                    End If
                End If
            End If


        ElseIf MyElementsToConnect.Count = 3 Then
            ' The three-element branch builds a tee: elements 1 and 2 are paired as in the
            ' two-element case, and element 3 supplies the third connector.
            Dim MyElm1 As Element = MyElementsToConnect(0)
            Dim MyElm2 As Element = MyElementsToConnect(1)
            Dim MyElm3 As Element = MyElementsToConnect(2)

            Dim MyElm1Connector1 As Connector
            Dim MyElm1Connector2 As Connector
            Dim MyElm2Connector1 As Connector
            Dim MyElm2Connector2 As Connector
            Dim MyElm3Connector1 As Connector
            Dim MyElm3Connector2 As Connector
            Dim ClosestConnector1 As Connector
            Dim ClosestConnector2 As Connector
            Dim ClosestConnector3 As Connector
            Dim MyElm1ConnectorIterator As ConnectorSetIterator
            Dim MyElm2ConnectorIterator As ConnectorSetIterator
            Dim MyElm3ConnectorIterator As ConnectorSetIterator
            Dim MyElm1Duct As Mechanical.Duct = TryCast(MyElm1, Mechanical.Duct)
            Dim MyElm2Duct As Mechanical.Duct = TryCast(MyElm2, Mechanical.Duct)
            Dim MyElm3Duct As Mechanical.Duct = TryCast(MyElm3, Mechanical.Duct)
            If MyElm1Duct IsNot Nothing And MyElm2Duct IsNot Nothing And MyElm3Duct IsNot Nothing Then
                MyElm1ConnectorIterator = MyElm1Duct.ConnectorManager.Connectors.ForwardIterator
                MyElm2ConnectorIterator = MyElm2Duct.ConnectorManager.Connectors.ForwardIterator
                MyElm3ConnectorIterator = MyElm3Duct.ConnectorManager.Connectors.ForwardIterator

                ' One placeholder among the three is enough, but only elements 1 and 2 are
                ' intersected and only element 1 is moved; element 3 keeps its geometry.
                If MyElm1Duct.IsPlaceholder Or MyElm2Duct.IsPlaceholder Or MyElm3Duct.IsPlaceholder Then
                    Dim lCurve1 As LocationCurve = TryCast(MyElm1Duct.Location, LocationCurve)
                    Dim lCurve2 As LocationCurve = TryCast(MyElm2Duct.Location, LocationCurve)
                    Dim StartPointE1 As XYZ = lCurve1.Curve.GetEndPoint(0)
                    Dim EndPointE1 As XYZ = lCurve1.Curve.GetEndPoint(1)
                    Dim StartPointE2 As XYZ = lCurve2.Curve.GetEndPoint(0)
                    Dim EndPointE2 As XYZ = lCurve2.Curve.GetEndPoint(1)
                    Dim xPoint As XYZ = Get3DIntersectionFromTwoSegments(StartPointE1, EndPointE1, StartPointE2, EndPointE2)
                    If xPoint IsNot Nothing Then
                        Dim xNewEndPoint As XYZ
                        If lCurve1.Curve.GetEndPoint(0).DistanceTo(xPoint) > lCurve1.Curve.GetEndPoint(1).DistanceTo(xPoint) Then
                            xNewEndPoint = lCurve1.Curve.GetEndPoint(0)
                            Dim xLine As Line = Autodesk.Revit.DB.Line.CreateBound(xNewEndPoint, xPoint)
                            lCurve1.Curve = xLine
                        Else
                            xNewEndPoint = lCurve1.Curve.GetEndPoint(1)
                            Dim xLine As Line = Autodesk.Revit.DB.Line.CreateBound(xPoint, xNewEndPoint)
                            lCurve1.Curve = xLine
                        End If
                        xBool = True
                    Else
                        ' Returning here also leaves element 3 untouched.
                        Exit Function
                    End If
                End If
            Else
                ' The same kind cascade as above, now requiring all three elements to share one
                ' kind.
                Dim MyElm1Conduit As Electrical.Conduit = TryCast(MyElm1, Electrical.Conduit)
                Dim MyElm2Conduit As Electrical.Conduit = TryCast(MyElm2, Electrical.Conduit)
                Dim MyElm3Conduit As Electrical.Conduit = TryCast(MyElm3, Electrical.Conduit)
                If MyElm1Conduit IsNot Nothing And MyElm2Conduit IsNot Nothing And MyElm3Conduit IsNot Nothing Then
                    MyElm1ConnectorIterator = MyElm1Conduit.ConnectorManager.Connectors.ForwardIterator
                    MyElm2ConnectorIterator = MyElm2Conduit.ConnectorManager.Connectors.ForwardIterator
                    MyElm3ConnectorIterator = MyElm3Conduit.ConnectorManager.Connectors.ForwardIterator
                Else
                    Dim MyElm1CableTray As Electrical.CableTray = TryCast(MyElm1, Electrical.CableTray)
                    Dim MyElm2CableTray As Electrical.CableTray = TryCast(MyElm2, Electrical.CableTray)
                    Dim MyElm3CableTray As Electrical.CableTray = TryCast(MyElm3, Electrical.CableTray)
                    If MyElm1CableTray IsNot Nothing And MyElm2CableTray IsNot Nothing And MyElm3CableTray IsNot Nothing Then
                        MyElm1ConnectorIterator = MyElm1CableTray.ConnectorManager.Connectors.ForwardIterator
                        MyElm2ConnectorIterator = MyElm2CableTray.ConnectorManager.Connectors.ForwardIterator
                        MyElm3ConnectorIterator = MyElm3CableTray.ConnectorManager.Connectors.ForwardIterator
                    Else
                        Dim MyElm1Pipe As Plumbing.Pipe = TryCast(MyElm1, Plumbing.Pipe)
                        Dim MyElm2Pipe As Plumbing.Pipe = TryCast(MyElm2, Plumbing.Pipe)
                        Dim MyElm3Pipe As Plumbing.Pipe = TryCast(MyElm3, Plumbing.Pipe)
                        If MyElm1Pipe IsNot Nothing And MyElm2Pipe IsNot Nothing And MyElm3Pipe IsNot Nothing Then
                            MyElm1ConnectorIterator = MyElm1Pipe.ConnectorManager.Connectors.ForwardIterator
                            MyElm2ConnectorIterator = MyElm2Pipe.ConnectorManager.Connectors.ForwardIterator
                            MyElm3ConnectorIterator = MyElm3Pipe.ConnectorManager.Connectors.ForwardIterator
                            ' Pipe placeholders use the far-end rule shown for ducts; for example,
                            ' a first pipe (0,0,0)-(10,0,0) that meets the second at (12,0,0)
                            ' becomes (0,0,0)-(12,0,0).
                            If MyElm1Pipe.IsPlaceholder Or MyElm2Pipe.IsPlaceholder Or MyElm3Pipe.IsPlaceholder Then
                                Dim lCurve1 As LocationCurve = TryCast(MyElm1Pipe.Location, LocationCurve)
                                Dim lCurve2 As LocationCurve = TryCast(MyElm2Pipe.Location, LocationCurve)
                                Dim StartPointE1 As XYZ = lCurve1.Curve.GetEndPoint(0)
                                Dim EndPointE1 As XYZ = lCurve1.Curve.GetEndPoint(1)
                                Dim StartPointE2 As XYZ = lCurve2.Curve.GetEndPoint(0)
                                Dim EndPointE2 As XYZ = lCurve2.Curve.GetEndPoint(1)
                                Dim xPoint As XYZ = Get3DIntersectionFromTwoSegments(StartPointE1, EndPointE1, StartPointE2, EndPointE2)
                                If xPoint IsNot Nothing Then
                                    Dim xNewEndPoint As XYZ
                                    If lCurve1.Curve.GetEndPoint(0).DistanceTo(xPoint) > lCurve1.Curve.GetEndPoint(1).DistanceTo(xPoint) Then
                                        xNewEndPoint = lCurve1.Curve.GetEndPoint(0)
                                        Dim xLine As Line = Autodesk.Revit.DB.Line.CreateBound(xNewEndPoint, xPoint)
                                        lCurve1.Curve = xLine
                                    Else
                                        xNewEndPoint = lCurve1.Curve.GetEndPoint(1)
                                        Dim xLine As Line = Autodesk.Revit.DB.Line.CreateBound(xPoint, xNewEndPoint)
                                        lCurve1.Curve = xLine
                                    End If
                                    xBool = True
                                Else
                                    Exit Function
                                End If
                            End If
                        Else
                        End If
                    End If
                End If
            End If

            ' All three iterators are set only when the three elements share one of the four
            ' kinds.
            If MyElm1ConnectorIterator IsNot Nothing And MyElm2ConnectorIterator IsNot Nothing And MyElm3ConnectorIterator IsNot Nothing Then
                Dim ConnectorsOfElement1List As New List(Of Connector)
                While MyElm1ConnectorIterator.MoveNext
                    ConnectorsOfElement1List.Add(MyElm1ConnectorIterator.Current)
                End While
                If ConnectorsOfElement1List.Count > 1 Then MyElm1Connector1 = ConnectorsOfElement1List(0) : MyElm1Connector2 = ConnectorsOfElement1List(1)
                Dim ConnectorsOfElement2List As New List(Of Connector)
                While MyElm2ConnectorIterator.MoveNext
                    ConnectorsOfElement2List.Add(MyElm2ConnectorIterator.Current)
                End While
                If ConnectorsOfElement2List.Count > 1 Then MyElm2Connector1 = ConnectorsOfElement2List(0) : MyElm2Connector2 = ConnectorsOfElement2List(1)
                Dim ClosestConnectors As New List(Of Connector)
                ' The first pair comes from elements 1 and 2, exactly as for two elements.
                ClosestConnectors = GetClosestConnectors(ConnectorsOfElement1List, ConnectorsOfElement2List)
                ' If this search yields fewer than two entries, connectors 1 and 2 stay Nothing;
                ' the third search still runs, but the null check further down then returns an
                ' empty string.
                If ClosestConnectors.Count > 1 Then ClosestConnector1 = ClosestConnectors(0) : ClosestConnector2 = ClosestConnectors(1)
                Dim ConnectorsOfElement3List As New List(Of Connector)
                While MyElm3ConnectorIterator.MoveNext
                    ConnectorsOfElement3List.Add(MyElm3ConnectorIterator.Current)
                End While
                If ConnectorsOfElement3List.Count > 1 Then MyElm3Connector1 = ConnectorsOfElement3List(0) : MyElm3Connector2 = ConnectorsOfElement3List(1)
                Dim ClosestConnectors2 As New List(Of Connector)
                ' The third connector is searched against element 1 again, not against element 2,
                ' so element 1 is the hub for every pairing.
                ClosestConnectors2 = GetClosestConnectors(ConnectorsOfElement1List, ConnectorsOfElement3List)
                ' The first connector in this second result that is neither of the chosen pair
                ' becomes the third. If every entry matches one of them, ClosestConnector3 stays
                ' Nothing and the method returns an empty string.
                For Each oConnector As Connector In ClosestConnectors2
                    If oConnector.Equals(ClosestConnector1) = False And oConnector.Equals(ClosestConnector2) = False Then
                        ClosestConnector3 = oConnector
                        Exit For
                    End If
                Next
                If ClosestConnector1 IsNot Nothing And ClosestConnector2 IsNot Nothing And ClosestConnector3 IsNot Nothing Then
                    ' If any one of the three connectors is already in use, the tee is skipped and
                    ' the method returns an empty string.
                    If ClosestConnector1.IsConnected Or ClosestConnector2.IsConnected Or ClosestConnector3.IsConnected Then
                        CreateFittingForLinearElements = xMsg
                        Exit Function
                    Else
                        If xBool = True Then
                            Try
                                ' On the placeholder path only connectors 1 and 2 are joined, and
                                ' connector 3 is left free.
                                ClosestConnector1.ConnectTo(ClosestConnector2)
                            Catch ex As Exception
                                Dim x As String = ""
                            End Try
                            CreateFittingForLinearElements = xMsg
                            Exit Function
                        Else
                            ' The swaps move a parallel or opposite pair into positions 1 and 2,
                            ' because NewTeeFitting takes its first two connectors as the straight
                            ' run and the third as the branch. If any coordinate system is
                            ' missing, the search order is used as it stands.
                            If ClosestConnector1.CoordinateSystem IsNot Nothing And ClosestConnector2.CoordinateSystem IsNot Nothing And ClosestConnector3.CoordinateSystem IsNot Nothing Then
                                ' Example: ClosestConnector1 points (1,0,0), ClosestConnector2
                                ' points (0,1,0) and ClosestConnector3 points (-1,0,0). This test
                                ' matches, connectors 2 and 3 swap, and the (0,1,0) connector
                                ' becomes the branch.
                                If ClosestConnector1.CoordinateSystem.BasisZ.IsAlmostEqualTo(ClosestConnector3.CoordinateSystem.BasisZ) Or ClosestConnector1.CoordinateSystem.BasisZ.IsAlmostEqualTo(-ClosestConnector3.CoordinateSystem.BasisZ) Then
                                    Dim x As Connector = ClosestConnector3
                                    ClosestConnector3 = ClosestConnector2 : ClosestConnector2 = x
                                Else
                                    ' This is checked only when connector 3 is not parallel to
                                    ' connector 1. If connector 3 is parallel to neither, no swap
                                    ' happens, which already suits the case where 1 and 2 form the
                                    ' run.
                                    If ClosestConnector2.CoordinateSystem.BasisZ.IsAlmostEqualTo(ClosestConnector3.CoordinateSystem.BasisZ) Or ClosestConnector2.CoordinateSystem.BasisZ.IsAlmostEqualTo(-ClosestConnector3.CoordinateSystem.BasisZ) Then
                                        Dim x As Connector = ClosestConnector3
                                        ClosestConnector3 = ClosestConnector1 : ClosestConnector1 = x
                                    End If
                                End If
                            End If
                            Try
                                ' Revit's exception text becomes the result; on success the method
                                ' returns an empty string.
                                MyDoc.Create.NewTeeFitting(ClosestConnector1, ClosestConnector2, ClosestConnector3)
                            Catch ex As Exception
                                CreateFittingForLinearElements = ex.Message.ToString
                                Exit Function
                            End Try
                            CreateFittingForLinearElements = xMsg
                            Exit Function
                        End If
                    End If
                End If
            End If
        ElseIf MyElementsToConnect.Count = 4 Then
            ' The four-element branch builds a cross, with elements 3 and 4 each paired against
            ' element 1 to find their connectors.
            Dim MyElm1 As Element = MyElementsToConnect(0)
            Dim MyElm2 As Element = MyElementsToConnect(1)
            Dim MyElm3 As Element = MyElementsToConnect(2)
            Dim MyElm4 As Element = MyElementsToConnect(3)

            Dim MyElm1Connector1 As Connector
            Dim MyElm1Connector2 As Connector
            Dim MyElm2Connector1 As Connector
            Dim MyElm2Connector2 As Connector
            Dim MyElm3Connector1 As Connector
            Dim MyElm3Connector2 As Connector
            Dim MyElm4Connector1 As Connector
            Dim MyElm4Connector2 As Connector
            Dim ClosestConnector1 As Connector
            Dim ClosestConnector2 As Connector
            Dim ClosestConnector3 As Connector
            Dim ClosestConnector4 As Connector
            Dim MyElm1ConnectorIterator As ConnectorSetIterator
            Dim MyElm2ConnectorIterator As ConnectorSetIterator
            Dim MyElm3ConnectorIterator As ConnectorSetIterator
            Dim MyElm4ConnectorIterator As ConnectorSetIterator
            Dim MyElm1Duct As Mechanical.Duct = TryCast(MyElm1, Mechanical.Duct)
            Dim MyElm2Duct As Mechanical.Duct = TryCast(MyElm2, Mechanical.Duct)
            Dim MyElm3Duct As Mechanical.Duct = TryCast(MyElm3, Mechanical.Duct)
            Dim MyElm4Duct As Mechanical.Duct = TryCast(MyElm4, Mechanical.Duct)
            If MyElm1Duct IsNot Nothing And MyElm2Duct IsNot Nothing And MyElm3Duct IsNot Nothing And MyElm4Duct IsNot Nothing Then
                MyElm1ConnectorIterator = MyElm1Duct.ConnectorManager.Connectors.ForwardIterator
                MyElm2ConnectorIterator = MyElm2Duct.ConnectorManager.Connectors.ForwardIterator
                MyElm3ConnectorIterator = MyElm3Duct.ConnectorManager.Connectors.ForwardIterator
                MyElm4ConnectorIterator = MyElm4Duct.ConnectorManager.Connectors.ForwardIterator

                ' As for the tee, only elements 1 and 2 take part in the intersection, and only
                ' element 1 is moved.
                If MyElm1Duct.IsPlaceholder Or MyElm2Duct.IsPlaceholder Or MyElm3Duct.IsPlaceholder Or MyElm4Duct.IsPlaceholder Then
                    Dim lCurve1 As LocationCurve = TryCast(MyElm1Duct.Location, LocationCurve)
                    Dim lCurve2 As LocationCurve = TryCast(MyElm2Duct.Location, LocationCurve)
                    Dim StartPointE1 As XYZ = lCurve1.Curve.GetEndPoint(0)
                    Dim EndPointE1 As XYZ = lCurve1.Curve.GetEndPoint(1)
                    Dim StartPointE2 As XYZ = lCurve2.Curve.GetEndPoint(0)
                    Dim EndPointE2 As XYZ = lCurve2.Curve.GetEndPoint(1)
                    Dim xPoint As XYZ = Get3DIntersectionFromTwoSegments(StartPointE1, EndPointE1, StartPointE2, EndPointE2)
                    If xPoint IsNot Nothing Then
                        Dim xNewEndPoint As XYZ
                        If lCurve1.Curve.GetEndPoint(0).DistanceTo(xPoint) > lCurve1.Curve.GetEndPoint(1).DistanceTo(xPoint) Then
                            xNewEndPoint = lCurve1.Curve.GetEndPoint(0)
                            Dim xLine As Line = Autodesk.Revit.DB.Line.CreateBound(xNewEndPoint, xPoint)
                            lCurve1.Curve = xLine
                        Else
                            xNewEndPoint = lCurve1.Curve.GetEndPoint(1)
                            Dim xLine As Line = Autodesk.Revit.DB.Line.CreateBound(xPoint, xNewEndPoint)
                            lCurve1.Curve = xLine
                        End If
                        xBool = True
                    Else
                        ' A missing intersection returns Nothing before elements 3 and 4 are
                        ' looked at.
                        Exit Function
                    End If
                End If
            Else
                Dim MyElm1Conduit As Electrical.Conduit = TryCast(MyElm1, Electrical.Conduit)
                Dim MyElm2Conduit As Electrical.Conduit = TryCast(MyElm2, Electrical.Conduit)
                Dim MyElm3Conduit As Electrical.Conduit = TryCast(MyElm3, Electrical.Conduit)
                Dim MyElm4Conduit As Electrical.Conduit = TryCast(MyElm4, Electrical.Conduit)

                ' All four must be conduits; a partial match goes on to the cable tray test.
                If MyElm1Conduit IsNot Nothing And MyElm2Conduit IsNot Nothing And MyElm3Conduit IsNot Nothing And MyElm4Conduit IsNot Nothing Then
                    MyElm1ConnectorIterator = MyElm1Conduit.ConnectorManager.Connectors.ForwardIterator
                    MyElm2ConnectorIterator = MyElm2Conduit.ConnectorManager.Connectors.ForwardIterator
                    MyElm3ConnectorIterator = MyElm3Conduit.ConnectorManager.Connectors.ForwardIterator
                    MyElm4ConnectorIterator = MyElm4Conduit.ConnectorManager.Connectors.ForwardIterator
                Else
                    Dim MyElm1CableTray As Electrical.CableTray = TryCast(MyElm1, Electrical.CableTray)
                    Dim MyElm2CableTray As Electrical.CableTray = TryCast(MyElm2, Electrical.CableTray)
                    Dim MyElm3CableTray As Electrical.CableTray = TryCast(MyElm3, Electrical.CableTray)
                    Dim MyElm4CableTray As Electrical.CableTray = TryCast(MyElm4, Electrical.CableTray)

                    If MyElm1CableTray IsNot Nothing And MyElm2CableTray IsNot Nothing And MyElm3CableTray IsNot Nothing And MyElm4CableTray IsNot Nothing Then
                        MyElm1ConnectorIterator = MyElm1CableTray.ConnectorManager.Connectors.ForwardIterator
                        MyElm2ConnectorIterator = MyElm2CableTray.ConnectorManager.Connectors.ForwardIterator
                        MyElm3ConnectorIterator = MyElm3CableTray.ConnectorManager.Connectors.ForwardIterator
                        MyElm4ConnectorIterator = MyElm4CableTray.ConnectorManager.Connectors.ForwardIterator
                    Else
                        Dim MyElm1Pipe As Plumbing.Pipe = TryCast(MyElm1, Plumbing.Pipe)
                        Dim MyElm2Pipe As Plumbing.Pipe = TryCast(MyElm2, Plumbing.Pipe)
                        Dim MyElm3Pipe As Plumbing.Pipe = TryCast(MyElm3, Plumbing.Pipe)
                        Dim MyElm4Pipe As Plumbing.Pipe = TryCast(MyElm4, Plumbing.Pipe)

                        If MyElm1Pipe IsNot Nothing And MyElm2Pipe IsNot Nothing And MyElm3Pipe IsNot Nothing And MyElm4Pipe IsNot Nothing Then
                            MyElm1ConnectorIterator = MyElm1Pipe.ConnectorManager.Connectors.ForwardIterator
                            MyElm2ConnectorIterator = MyElm2Pipe.ConnectorManager.Connectors.ForwardIterator
                            MyElm3ConnectorIterator = MyElm3Pipe.ConnectorManager.Connectors.ForwardIterator
                            MyElm4ConnectorIterator = MyElm4Pipe.ConnectorManager.Connectors.ForwardIterator

                            ' One placeholder among the four pipes triggers the move of the first
                            ' pipe toward the second.
                            If MyElm1Pipe.IsPlaceholder Or MyElm2Pipe.IsPlaceholder Or MyElm3Pipe.IsPlaceholder Or MyElm4Pipe.IsPlaceholder Then
                                Dim lCurve1 As LocationCurve = TryCast(MyElm1Pipe.Location, LocationCurve)
                                Dim lCurve2 As LocationCurve = TryCast(MyElm2Pipe.Location, LocationCurve)
                                Dim StartPointE1 As XYZ = lCurve1.Curve.GetEndPoint(0)
                                Dim EndPointE1 As XYZ = lCurve1.Curve.GetEndPoint(1)
                                Dim StartPointE2 As XYZ = lCurve2.Curve.GetEndPoint(0)
                                Dim EndPointE2 As XYZ = lCurve2.Curve.GetEndPoint(1)
                                Dim xPoint As XYZ = Get3DIntersectionFromTwoSegments(StartPointE1, EndPointE1, StartPointE2, EndPointE2)

                                If xPoint IsNot Nothing Then
                                    Dim xNewEndPoint As XYZ
                                    If lCurve1.Curve.GetEndPoint(0).DistanceTo(xPoint) > lCurve1.Curve.GetEndPoint(1).DistanceTo(xPoint) Then
                                        xNewEndPoint = lCurve1.Curve.GetEndPoint(0)
                                        Dim xLine As Line = Autodesk.Revit.DB.Line.CreateBound(xNewEndPoint, xPoint)
                                        lCurve1.Curve = xLine
                                    Else
                                        xNewEndPoint = lCurve1.Curve.GetEndPoint(1)
                                        Dim xLine As Line = Autodesk.Revit.DB.Line.CreateBound(xPoint, xNewEndPoint)
                                        lCurve1.Curve = xLine
                                    End If
                                    xBool = True
                                Else
                                    Exit Function
                                End If
                            End If
                        Else
                        End If
                    End If
                End If
            End If

            ' All four iterators are set only when the four elements share one kind.
            If MyElm1ConnectorIterator IsNot Nothing And MyElm2ConnectorIterator IsNot Nothing And MyElm3ConnectorIterator IsNot Nothing And MyElm4ConnectorIterator IsNot Nothing Then
                Dim ConnectorsOfElement1List As New List(Of Connector)
                While MyElm1ConnectorIterator.MoveNext
                    ConnectorsOfElement1List.Add(MyElm1ConnectorIterator.Current)
                End While
                If ConnectorsOfElement1List.Count > 1 Then MyElm1Connector1 = ConnectorsOfElement1List(0) : MyElm1Connector2 = ConnectorsOfElement1List(1)
                Dim ConnectorsOfElement2List As New List(Of Connector)
                While MyElm2ConnectorIterator.MoveNext
                    ConnectorsOfElement2List.Add(MyElm2ConnectorIterator.Current)
                End While
                If ConnectorsOfElement2List.Count > 1 Then MyElm2Connector1 = ConnectorsOfElement2List(0) : MyElm2Connector2 = ConnectorsOfElement2List(1)
                Dim ClosestConnectors As New List(Of Connector)
                ClosestConnectors = GetClosestConnectors(ConnectorsOfElement1List, ConnectorsOfElement2List)
                ' Positions 1 and 2 come from the element 1 and element 2 search, as in the other
                ' branches.
                If ClosestConnectors.Count > 1 Then ClosestConnector1 = ClosestConnectors(0) : ClosestConnector2 = ClosestConnectors(1)
                Dim ConnectorsOfElement3List As New List(Of Connector)
                While MyElm3ConnectorIterator.MoveNext
                    ConnectorsOfElement3List.Add(MyElm3ConnectorIterator.Current)
                End While
                If ConnectorsOfElement3List.Count > 1 Then MyElm3Connector1 = ConnectorsOfElement3List(0) : MyElm3Connector2 = ConnectorsOfElement3List(1)
                Dim ClosestConnectors2 As New List(Of Connector)
                ClosestConnectors2 = GetClosestConnectors(ConnectorsOfElement1List, ConnectorsOfElement3List)
                For Each oConnector As Connector In ClosestConnectors2
                    ' The third connector is the first entry from the element 1 and element 3
                    ' search that is not already in position 1 or 2.
                    If oConnector.Equals(ClosestConnector1) = False And oConnector.Equals(ClosestConnector2) = False Then
                        ClosestConnector3 = oConnector
                        Exit For
                    End If
                Next
                Dim ConnectorsOfElement4List As New List(Of Connector)
                While MyElm4ConnectorIterator.MoveNext
                    ConnectorsOfElement4List.Add(MyElm4ConnectorIterator.Current)
                End While
                If ConnectorsOfElement4List.Count > 1 Then MyElm4Connector1 = ConnectorsOfElement4List(0) : MyElm4Connector2 = ConnectorsOfElement4List(1)
                Dim ClosestConnectors3 As New List(Of Connector)
                ' Connector 4 comes from the element 1 and element 4 search, skipping any
                ' connector already chosen for positions 1 to 3.
                ClosestConnectors3 = GetClosestConnectors(ConnectorsOfElement1List, ConnectorsOfElement4List)
                For Each oConnector As Connector In ClosestConnectors3
                    ' If every entry is already taken, ClosestConnector4 stays Nothing, and the
                    ' check below returns an empty string without a fitting.
                    If oConnector.Equals(ClosestConnector1) = False And oConnector.Equals(ClosestConnector2) = False And oConnector.Equals(ClosestConnector3) = False Then
                        ClosestConnector4 = oConnector
                        Exit For
                    End If
                Next
                If ClosestConnector1 IsNot Nothing And ClosestConnector2 IsNot Nothing And ClosestConnector3 IsNot Nothing And ClosestConnector4 IsNot Nothing Then
                    ' If any of the four connectors is already in use, the cross is skipped and
                    ' the method returns an empty string.
                    If ClosestConnector1.IsConnected Or ClosestConnector2.IsConnected Or ClosestConnector3.IsConnected Or ClosestConnector4.IsConnected Then
                        CreateFittingForLinearElements = xMsg
                        Exit Function
                    Else
                        If xBool = True Then
                            Try
                                ' The placeholder path joins only connectors 1 and 2 and leaves
                                ' connectors 3 and 4 free.
                                ClosestConnector1.ConnectTo(ClosestConnector2)
                            Catch ex As Exception
                                Dim x As String = ""
                            End Try
                            CreateFittingForLinearElements = xMsg
                            Exit Function
                        Else
                            ' The swaps aim to put a parallel or opposite pair into positions 1
                            ' and 2 for NewCrossFitting, leaving 3 and 4 as the other pair.
                            ' Connector 4 is tested against connector 1 first, then connector 3
                            ' is; when neither matches, the search order is used unchanged.
                            If ClosestConnector1.CoordinateSystem IsNot Nothing And ClosestConnector2.CoordinateSystem IsNot Nothing And ClosestConnector3.CoordinateSystem IsNot Nothing And ClosestConnector4.CoordinateSystem IsNot Nothing Then
                                ' Example: C1 (1,0,0), C2 (0,1,0), C3 (0,-1,0), C4 (-1,0,0). This
                                ' test matches, C2 and C4 swap, and the run becomes (1,0,0) with
                                ' (-1,0,0), leaving the (0,-1,0) and (0,1,0) pair in positions 3
                                ' and 4.
                                If ClosestConnector1.CoordinateSystem.BasisZ.IsAlmostEqualTo(ClosestConnector4.CoordinateSystem.BasisZ) Or ClosestConnector1.CoordinateSystem.BasisZ.IsAlmostEqualTo(-ClosestConnector4.CoordinateSystem.BasisZ) Then
                                    Dim x As Connector = ClosestConnector4
                                    ClosestConnector4 = ClosestConnector2 : ClosestConnector2 = x
                                Else
                                    ' This is reached only when connector 4 is not parallel to
                                    ' connector 1; a match here swaps connector 3 into position 2
                                    ' instead.
                                    If ClosestConnector1.CoordinateSystem.BasisZ.IsAlmostEqualTo(ClosestConnector3.CoordinateSystem.BasisZ) Or ClosestConnector1.CoordinateSystem.BasisZ.IsAlmostEqualTo(-ClosestConnector3.CoordinateSystem.BasisZ) Then
                                        Dim x As Connector = ClosestConnector3
                                        ClosestConnector3 = ClosestConnector2 : ClosestConnector2 = x
                                    End If
                                End If
                            End If
                            Try
                                ' On failure, Revit's exception text is returned and nothing else
                                ' is tried.
                                MyDoc.Create.NewCrossFitting(ClosestConnector1, ClosestConnector2, ClosestConnector3, ClosestConnector4)
                            Catch ex As Exception
                                CreateFittingForLinearElements = ex.Message.ToString
                                Exit Function
                            End Try
                            CreateFittingForLinearElements = xMsg
                            Exit Function
                        End If
                    End If
                End If
            End If
        End If
        ' Reached when the count is not 2, 3 or 4, when the elements are of mixed or unsupported
        ' kinds, or when too few connectors were found for the fitting.
        CreateFittingForLinearElements = xMsg
    End Function

End Class
