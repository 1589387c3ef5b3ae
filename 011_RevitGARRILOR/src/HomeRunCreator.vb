' Creates arc wiring for every electrical circuit and switch system in the active view, then
' rebuilds the free end of each three-vertex wire into a short leg snapped to 15-degree steps, all
' in one transaction. The HomerunOptions dialog supplies a length multiplier, a homeruns-only flag
' and optional X/Y offsets. When it is cancelled, the multiplier stays 1 and homeruns-only stays
' on. For each wire with an unconnected connector, the element on its connected end gives a
' reference angle and, with the override on, a new end point near that element. In homeruns-only
' mode, wires with no free end are deleted.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports System
Imports System.IO
Imports System.Runtime.InteropServices
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.Attributes

<Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class HomeRunCreator
        Implements IExternalCommand

        Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute

        Dim rvtapp As UIApplication = revit.Application
        Dim rvtdoc As Document = rvtapp.ActiveUIDocument.Document

        Dim trans As New Transaction(rvtdoc, "Create Wiring and Homeruns")

        'find all circuits in the current view
        Dim UIdoc As UIDocument = revit.Application.ActiveUIDocument
        Dim currentView As View = UIdoc.Document.ActiveView

        ' NewWires changes the document, so the transaction opens before the circuits are
        ' collected. It stays open through the dialog until the single Commit.
        trans.Start()

        Dim collector0 As New FilteredElementCollector(rvtdoc, currentView.Id)
        Dim qfilter As New ElementCategoryFilter(BuiltInCategory.OST_ElectricalCircuit)
        Dim qfilter2 As New ElementCategoryFilter(BuiltInCategory.OST_SwitchSystem)
        Dim LogicOR As New LogicalOrFilter(qfilter, qfilter2)
        ' Circuits and switch systems are collected together. Each one is cast to ElectricalSystem
        ' below and wired with arcs in the active view.
        Dim lights = collector0.WherePasses(LogicOR).ToElements()

        'go through each circuit and create its wiring as arcs
        For Each fixture As Element In lights
            Dim elecsystem As Electrical.ElectricalSystem = TryCast(fixture, Electrical.ElectricalSystem)
            elecsystem.NewWires(currentView, WiringType.Arc)
        Next

        'get all wires in the current view
        Dim collector1 As New FilteredElementCollector(rvtdoc, currentView.Id)
        Dim qfilter3 As New ElementCategoryFilter(BuiltInCategory.OST_Wire)
        ' This collection runs after NewWires, so it holds the wires just created as well as any
        ' wires already in the view.
        Dim fixtures = collector1.WherePasses(qfilter3).ToElements()

        Dim Multiplier As String = "1"

        Dim ho As New HomerunOptions
        Dim boolHomeRunsOnly As Boolean = True
        ho.ShowDialog()

        Dim boolOverride As Boolean = ho.OverrideOffset
        Dim xoffset As Double = 0
        Dim yoffset As Double = 0

        ' Offsets are used only when the dialog's override is set. Blank or unparsable text leaves
        ' an offset at 0.
        If boolOverride Then
            If ho.OffsetX <> "" Then
                Double.TryParse(ho.OffsetX, xoffset)
            End If

            If ho.OffsetY <> "" Then
                Double.TryParse(ho.OffsetY, yoffset)
            End If

        End If


        If ho.SelectedCancel = False Then
            Multiplier = ho.SelectedMultiplier
            boolHomeRunsOnly = ho.SelectedHomerunsOnly
        End If

        ' An empty multiplier becomes 1.
        If Multiplier = "" Then
            Multiplier = 1
        End If

        Dim MultiplierFormat As Double

        ' The implicit String-to-Double conversion falls back to 1 when the text is not a number.
        ' For example, "2.5" gives 2.5 and "abc" gives 1.
        Try
            MultiplierFormat = Multiplier
        Catch ex As Exception
            MultiplierFormat = 1
        End Try


        Dim scaleFactor As Integer = currentView.Scale

        ' Leg lengths and offsets grow with the view scale. At scale 96 the factor is 1 and at 48
        ' it is 0.5, so model lengths are halved in a view drawn at half the scale number.
        Dim FeetToInchesFactor As Double = scaleFactor / 96

        'loop through each wire
        For Each fixture As Element In fixtures

            Dim wire As Electrical.Wire = TryCast(fixture, Electrical.Wire)

            If Not wire Is Nothing Then
                Dim oCM As ConnectorManager = wire.ConnectorManager
                Dim oCSet As ConnectorSet = Nothing

                If Not oCM Is Nothing Then
                    ' If reading Connectors throws, the error is swallowed and oCSet stays
                    ' Nothing. The wire then counts as having no free end, so in homeruns-only
                    ' mode it is deleted.
                    Try
                        oCSet = oCM.Connectors
                    Catch
                    End Try
                End If

                Dim boolWireHasFreeEnd As Boolean = False
                If Not oCSet Is Nothing Then
                    For Each item As Connector In oCSet
                        ' An unconnected connector marks the wire's free end. boolWireHasFreeEnd
                        ' records that the wire has one, and wires without one are deleted below
                        ' in homeruns-only mode.
                        If Not item.IsConnected Then
                            boolWireHasFreeEnd = True

                            'connected the fixture (connect to another device, not wire)
                            Dim ConnectFixture As Element = Nothing
                            ' Searches the wire's connected connectors for a reference whose owner
                            ' is not the wire itself. If several match, the last one found wins.
                            ' ConnectFixture stays Nothing when nothing else is connected.
                            For Each ct As Connector In oCSet
                                If ct.IsConnected Then
                                    Dim ctSet As ConnectorSet = ct.AllRefs
                                    For Each cs As Connector In ctSet
                                        If cs.Owner.UniqueId.ToString <> wire.UniqueId.ToString Then
                                            ConnectFixture = rvtdoc.GetElement(cs.Owner.UniqueId)
                                        Else

                                            Dim nothing2 As String = ""
                                        End If

                                    Next


                                End If
                            Next

                            Dim newfixturelocation As XYZ = Nothing
                            Dim bolconnected As Boolean = False
                            Dim wirerotation As Double = 0

                            ' The reference element's position is read from its Location.X/Y/Z
                            ' values and converted from project units to feet. That position is
                            ' the base for the offset and the centre of the rotation below.
                            If ConnectFixture IsNot Nothing And boolOverride = True Then
                                ''''start
                                'homeruns only are supported for good geomotry right now...
                                'try to connect to the electrical panel
                                ''get the location of the fixture
                                Dim GenToolsF As GeneralTools = New GeneralTools
                                ''get the parameters of the fixture, source and target (given in project units, taken back to feet)
                                Dim Fx As Double = GenToolsF.ConvertProjectUnitsToFeet(GenToolsF.GetParameterOrPropertyValue(ConnectFixture, "Location.X", rvtdoc, "Either", rvtdoc), rvtdoc)
                                Dim Fy As Double = GenToolsF.ConvertProjectUnitsToFeet(GenToolsF.GetParameterOrPropertyValue(ConnectFixture, "Location.Y", rvtdoc, "Either", rvtdoc), rvtdoc)
                                Dim Fz As Double = GenToolsF.ConvertProjectUnitsToFeet(GenToolsF.GetParameterOrPropertyValue(ConnectFixture, "Location.Z", rvtdoc, "Either", rvtdoc), rvtdoc)
                                Dim GenLoc As XYZ = New XYZ(Fx, Fy, Fz)
                                Dim LocationPnt As LocationPoint = TryCast(ConnectFixture.Location, LocationPoint)

                                ' For a curve-based element, the reference angle is the direction
                                ' from its start point to its end point. A point-based element
                                ' keeps angle 0 unless it is a family instance.
                                If LocationPnt Is Nothing Then
                                    Dim locCurve As LocationCurve = TryCast(ConnectFixture.Location, LocationCurve)
                                    If locCurve Is Nothing Then
                                    Else
                                        If locCurve.Curve.IsBound Then
                                            If Not locCurve.Curve.GetEndPoint(1) Is Nothing Then
                                                wirerotation = Math.Atan2(locCurve.Curve.GetEndPoint(1).Y - locCurve.Curve.GetEndPoint(0).Y, locCurve.Curve.GetEndPoint(1).X - locCurve.Curve.GetEndPoint(0).X)
                                            End If
                                        Else
                                            'accepted as is
                                        End If
                                    End If
                                Else
                                    'accepted
                                End If

                                Dim ShiftDirection As XYZ = New XYZ
                                Dim TestDirection As XYZ = New XYZ
                                Dim R As Transform = Nothing

                                Dim fm As Options = rvtdoc.Application.Create.NewGeometryOptions()
                                Dim famfix As FamilyInstance = TryCast(ConnectFixture, FamilyInstance)

                                Try
                                    ' For a family instance, the hand orientation sets the angle.
                                    ' When the facing vector has no plan component (X and Y both
                                    ' under 0.0001), the hand vector is turned a quarter turn
                                    ' clockwise in plan, then reversed for a flipped work plane
                                    ' and again for flipped facing. Any error here leaves
                                    ' wirerotation unchanged.
                                    If Not famfix Is Nothing Then
                                        ShiftDirection = famfix.FacingOrientation
                                        TestDirection = famfix.HandOrientation

                                        If Math.Abs(ShiftDirection.X) < 0.0001 And Math.Abs(ShiftDirection.Y) < 0.0001 Then
                                            TestDirection = New XYZ(TestDirection.Y, -TestDirection.X, TestDirection.Z)
                                            ShiftDirection = New XYZ(TestDirection.Y, -TestDirection.X, TestDirection.Z)
                                            Dim boolFlip As Boolean = True

                                            If famfix.CanFlipWorkPlane Then
                                                If famfix.IsWorkPlaneFlipped Then
                                                    TestDirection = New XYZ(-TestDirection.X, -TestDirection.Y, TestDirection.Z)
                                                    ShiftDirection = New XYZ(-TestDirection.X, -TestDirection.Y, TestDirection.Z)
                                                End If
                                            End If
                                            Try
                                                If famfix.FacingFlipped Then
                                                    TestDirection = New XYZ(-TestDirection.X, -TestDirection.Y, TestDirection.Z)
                                                    ShiftDirection = New XYZ(-TestDirection.X, -TestDirection.Y, TestDirection.Z)
                                                End If
                                            Catch ex As Exception
                                                Dim Nothing3 As String = ""
                                            End Try

                                        End If

                                        wirerotation = Math.Atan2(TestDirection.Y, TestDirection.X)


                                    End If
                                Catch ex As Exception
                                    Dim Nothing2 As String = ""
                                End Try

                                ' The scaled offset is added in the element's unrotated frame and
                                ' then turned about the element by wirerotation. For example,
                                ' offset X of 2 at scale 48 adds 1 foot in X, and a rotation of
                                ' PI/2 turns that into 1 foot in +Y.
                                newfixturelocation = New XYZ(Fx + (xoffset * FeetToInchesFactor), Fy + (yoffset * FeetToInchesFactor), Fz)
                                R = Transform.CreateRotationAtPoint(XYZ.BasisZ, wirerotation, GenLoc)
                                newfixturelocation = R.OfPoint(newfixturelocation)


                                ''''end


                            End If

                            ' Only wires with exactly three vertices are rebuilt. Other wires keep
                            ' their shape, but only the first free connector is still considered.
                            If wire.NumberOfVertices = 3 Then
                                Try

                                    ' The direction from vertex 2 to vertex 0 is the vector that
                                    ' is snapped.
                                    Dim finaldirvector As XYZ = wire.GetVertex(0) - wire.GetVertex(2)
                                    finaldirvector = finaldirvector.Normalize

                                    Dim SnapAngleObj As Object = Math.PI / 12
                                    Dim VectorAngle = Math.Atan2(finaldirvector.Y, finaldirvector.X)

                                    Dim newvector As XYZ

                                    Dim RotAngle As Double = 0
                                    ' Snaps to the nearest 15 degrees. For example, 0.5 rad (28.6
                                    ' degrees) / (PI/12) = 1.91, which rounds to 2 and gives PI/6.
                                    ' An exact multiple keeps its own angle and the original
                                    ' direction.
                                    If VectorAngle Mod SnapAngleObj <> 0 Then
                                        RotAngle = Math.Round(VectorAngle / SnapAngleObj) * SnapAngleObj
                                        newvector = New XYZ(Math.Cos(RotAngle), Math.Sin(RotAngle), 0)
                                    Else
                                        RotAngle = VectorAngle
                                        newvector = New XYZ(finaldirvector.X, finaldirvector.Y, 0).Normalize
                                    End If

                                    finaldirvector = newvector


                                    'do I need to adjust the angle
                                    Dim difangle As Double = RotAngle - wirerotation
                                    ' The gap between the snapped angle and the reference angle is
                                    ' wrapped into the range -PI to PI, and its sign picks the
                                    ' side that vertex 1 bends toward. For example, RotAngle PI/6
                                    ' with wirerotation -3 gives 3.52, which wraps to -2.76, so
                                    ' rotationfactor is -1.
                                    If difangle < -Math.PI Then
                                        difangle = difangle + 2 * Math.PI
                                    ElseIf difangle > Math.PI Then
                                        difangle = difangle - 2 * Math.PI
                                    End If

                                    Dim rotationfactor As Double = 1
                                    If difangle < 0 Then
                                        rotationfactor = -1

                                    End If

                                    ' Leg sizes are WireFactor times fixed ratios. Vertex 0 sits
                                    ' 3.2 out along the snapped direction. Vertex 1 sits 1.6 out
                                    ' and 1.3 to the side chosen by rotationfactor. With
                                    ' multiplier 1 at scale 96, these are 3.2, 1.6 and 1.3 feet.
                                    Dim WireFactor As Double = MultiplierFormat * FeetToInchesFactor

                                    If Not newfixturelocation Is Nothing Then
                                        ' Vertex 2 is replaced first, because vertices 1 and 0 are
                                        ' computed from its new position.
                                        wire.SetVertex(2, newfixturelocation)
                                    End If

                                    wire.SetVertex(1, (wire.GetVertex(2) + (WireFactor * 1.6 * finaldirvector)) - (WireFactor * 1.3 * rotationfactor * New XYZ(-finaldirvector.Y, finaldirvector.X, 0)))

                                    wire.SetVertex(0, (wire.GetVertex(2) + (WireFactor * 3.2 * finaldirvector)))
                                Catch ex As Exception
                                    ' Any failure while rebuilding is ignored, and the wire keeps
                                    ' whatever vertices were already set.
                                    Dim jfdsaj As String = ""
                                End Try

                            Else
                                Dim jfdsa As String = ""
                            End If
                            ' Only the first unconnected connector of each wire is handled.
                            Exit For
                        End If
                    Next

                    ' Deleting inside the same transaction means wires that NewWires created with
                    ' both ends connected are removed again before the commit.
                    If boolHomeRunsOnly Then
                        If boolWireHasFreeEnd = False Then
                            rvtdoc.Delete(fixture.Id)
                        End If
                    End If

                End If
            End If
        Next

        ' The new wiring, the rebuilt wires and the deletions all commit together.
        trans.Commit()

        MsgBox("Done creating homeruns", vbOKOnly, "Home Run Creator")

        Return Result.Succeeded
    End Function

    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As Long) As Long

End Class
