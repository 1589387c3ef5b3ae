' Works out a model point for placing an element's tag in a view, and holds the form's handlers
' and helpers for that setting. GetPointForTagInsertion first finds an anchor on the element and
' measures an element-aligned geometry box. It then shifts everything by any link transform and
' picks the anchor or a box point named by the tag settings. Finally it adds offsets converted to
' feet, and it may turn the result by the element's angle. ConvertSelectedUnitsToFeet supplies
' those offsets in feet, GetCategoryFromString resolves category names across open documents, and
' the checkbox handlers keep dependent controls enabled in step with their checkbox.
Imports Autodesk.Revit.DB

Partial Public Class ElementTagger
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the placement point in model coordinates, or Nothing when no anchor can be found on
    ''' the element. The anchor sources are tried in this order: location point, start of a bound
    ''' location curve, centre of an unbound arc, fabrication part origin, family instance transform
    ''' origin, and finally the view bounding box centre for floors, ceilings and revision clouds.
    ''' Blank offset and factor texts on the passed settings are overwritten, so the caller's object
    ''' changes.
    ''' </summary>
    Private Function GetPointForTagInsertion(CurrentElementViewPair As ElementViewPair, CurrentTagCreationProperty As TagCreationProperty) As XYZ
        Dim PointForTagInsertion As XYZ
        Dim PointOnElement As XYZ = Nothing
        ' TryCast yields Nothing for curve-based or location-less elements, which sends the search
        ' to the LocationCurve branch.
        Dim locPoint As LocationPoint = TryCast(CurrentElementViewPair.Elem.Location, LocationPoint)
        Dim ElemRotation As Double
        Dim PureElementRotation As Double
        Dim LinkInstanceTransform As Transform
        Dim BBoxSorted As BoundingBoxXYZ
        Dim MyOpt As Autodesk.Revit.DB.Options
        Dim MyFamEl As FamilyInstance
        Dim facingOrientation As XYZ
        Dim handOrientation As XYZ
        Dim ConfirmedFacing As Boolean
        Dim RotationTransform As Transform
        Dim MasterTrans As XYZ
        Dim LinkTransformRotation As Double
        Dim RotationPoint As XYZ
        Dim LinkRotationTransform As Transform

        Dim BoxTopLeft As XYZ
        Dim BoxTopCenter As XYZ
        Dim BoxTopRight As XYZ
        Dim BoxMiddleLeft As XYZ
        Dim BoxMiddleCenter As XYZ
        Dim BoxMiddleRight As XYZ
        Dim BoxBottomLeft As XYZ
        Dim BoxBottomCenter As XYZ
        Dim BoxBottomRight As XYZ

        Dim RefPtXSign As XYZ
        Dim RefPtYSign As XYZ
        Dim RotationCenterPoint As XYZ

        Dim MyBox As BoundingBoxXYZ

        ' If LocationPoint found, Get the Location Point
        If Not locPoint Is Nothing Then
            PointOnElement = New XYZ(locPoint.Point.X, locPoint.Point.Y, locPoint.Point.Z)
        Else ' LocationPoint not found, Look for LocationLine
            Dim locLine As LocationCurve = TryCast(CurrentElementViewPair.Elem.Location, LocationCurve)
            If locLine Is Nothing Then
            Else
                ' LocationLine Found

                Dim locLineCurve As Curve = locLine.Curve
                ' A bound curve anchors at its start point. An unbound curve is used only if it is
                ' an arc, and then its centre becomes the anchor.
                If locLineCurve.IsBound Then
                    PointOnElement = New XYZ(locLine.Curve.GetEndPoint(0).X, locLine.Curve.GetEndPoint(0).Y, locLine.Curve.GetEndPoint(0).Z)
                    If Not locLine.Curve.GetEndPoint(1) Is Nothing Then ' Find Rotation based on the Line Direction (when it does not have a facing orientation)
                        ' Atan2 gives the curve direction in radians, within -π to π; a line from
                        ' (0,0) to (0,5) gives π/2. For family instances this angle is replaced by
                        ' the hand orientation angle further down.
                        ElemRotation = System.Math.Atan2(locLine.Curve.GetEndPoint(1).Y - locLine.Curve.GetEndPoint(0).Y, locLine.Curve.GetEndPoint(1).X - locLine.Curve.GetEndPoint(0).X)
                    End If
                Else
                    Dim Arc_location As Arc = TryCast(locLine.Curve, Arc)
                    If Not Arc_location Is Nothing Then
                        PointOnElement = New XYZ(Arc_location.Center.X, Arc_location.Center.Y, Arc_location.Center.Z)
                    End If
                End If
            End If
        End If

        ' Each fallback below runs only while no anchor has been found, so earlier sources win.
        ' Exceptions are swallowed and leave the anchor empty for the next try.
        If PointOnElement Is Nothing Then
            Try
                Dim FabricationElem As FabricationPart = TryCast(CurrentElementViewPair.Elem, FabricationPart)
                If Not FabricationElem Is Nothing Then
                    PointOnElement = FabricationElem.Origin
                End If
            Catch ex As Exception
                Dim Something As String = ""
            End Try
        End If

        If PointOnElement Is Nothing Then
            Try
                Dim FamilyInstanceElem As FamilyInstance = TryCast(CurrentElementViewPair.Elem, FamilyInstance)
                If Not FamilyInstanceElem Is Nothing Then
                    PointOnElement = FamilyInstanceElem.GetTotalTransform.Origin
                End If
            Catch ex As Exception

            End Try
        End If


        If PointOnElement Is Nothing Then
            Try
                Dim FloorElem As Floor = TryCast(CurrentElementViewPair.Elem, Floor)
                Dim CeilingElem As Ceiling = TryCast(CurrentElementViewPair.Elem, Ceiling)
                Dim RevisionCloudElem As RevisionCloud = TryCast(CurrentElementViewPair.Elem, RevisionCloud)

                If Not FloorElem Is Nothing Then
                    ' These element types take the centre of their bounding box in this view; Min
                    ' (0,0,0) and Max (10,4,2) give (5,2,1). If the view has no box for the
                    ' element, the anchor stays empty.
                    Dim BBox As BoundingBoxXYZ = CurrentElementViewPair.Elem.get_BoundingBox(CurrentElementViewPair.View)
                    If Not BBox Is Nothing Then
                        Try
                            PointOnElement = (BBox.Min + BBox.Max) / 2
                        Catch ex As Exception
                            Dim SomeVar = ""
                        End Try


                    End If
                ElseIf Not CeilingElem Is Nothing Then
                    Dim BBox As BoundingBoxXYZ = CurrentElementViewPair.Elem.get_BoundingBox(CurrentElementViewPair.View)
                    If Not BBox Is Nothing Then
                        Try
                            PointOnElement = (BBox.Min + BBox.Max) / 2
                        Catch ex As Exception
                            Dim SomeVar = ""
                        End Try
                    End If
                ElseIf Not RevisionCloudElem Is Nothing Then
                    Dim BBox As BoundingBoxXYZ = CurrentElementViewPair.Elem.get_BoundingBox(CurrentElementViewPair.View)
                    If Not BBox Is Nothing Then
                        Try
                            PointOnElement = (BBox.Min + BBox.Max) / 2
                        Catch ex As Exception
                            Dim SomeVar = ""
                        End Try
                    End If
                End If
            Catch ex As Exception

            End Try
        End If

        ' Without an anchor there is nothing to offset from, so the caller receives Nothing and
        ' must handle it.
        If PointOnElement Is Nothing Then
            Return Nothing
        End If

        facingOrientation = New XYZ
        handOrientation = New XYZ
        RotationTransform = Nothing
        ' The geometry options are created here and get ComputeReferences set before the geometry
        ' is read below.
        MyOpt = MyDoc.Application.Create.NewGeometryOptions
        ' Only family instances have hand and facing vectors. Other elements keep the curve angle
        ' found above, or zero.
        MyFamEl = TryCast(CurrentElementViewPair.Elem, FamilyInstance)
        Try
            If Not MyFamEl Is Nothing Then
                facingOrientation = MyFamEl.FacingOrientation
                handOrientation = MyFamEl.HandOrientation
                ' only do this is can find rotation from the instance

                If System.Math.Abs(facingOrientation.X) < 0.0001 And System.Math.Abs(facingOrientation.Y) < 0.0001 Then ' Remove dependency on Z coordinate
                    ' When the facing vector has almost no X or Y part, the hand vector is turned
                    ' a quarter clockwise, (x, y) to (y, -x), so hand (1,0,0) becomes (0,-1,0). A
                    ' flipped work plane or facing then negates X and Y. Z is carried along
                    ' unchanged, since only X and Y feed the angle.
                    handOrientation = New XYZ(handOrientation.Y, -handOrientation.X, handOrientation.Z)
                    facingOrientation = New XYZ(handOrientation.Y, -handOrientation.X, handOrientation.Z)
                    ConfirmedFacing = True
                    If MyFamEl.CanFlipWorkPlane Then
                        If MyFamEl.IsWorkPlaneFlipped Then
                            handOrientation = New XYZ(-handOrientation.X, -handOrientation.Y, handOrientation.Z)
                            facingOrientation = New XYZ(-handOrientation.X, -handOrientation.Y, handOrientation.Z)
                        End If
                    End If
                    Try
                        If MyFamEl.FacingFlipped Then
                            handOrientation = New XYZ(-handOrientation.X, -handOrientation.Y, handOrientation.Z)
                            facingOrientation = New XYZ(-handOrientation.X, -handOrientation.Y, handOrientation.Z)
                        End If

                    Catch ex As Exception
                        Dim Something As String = ""
                    End Try
                End If

                ' The element angle comes from the hand vector's plan direction and replaces any
                ' curve angle; hand (0,1,0) gives π/2.
                ElemRotation = System.Math.Atan2(handOrientation.Y, handOrientation.X)
            End If

            ' PureElementRotation keeps the element's own angle, without any link rotation, for
            ' the same-side and relative-rotation steps at the end.
            PureElementRotation = ElemRotation

            ' Angles under one millionth of a radian count as unrotated, so the geometry is
            ' measured as it is and RotationTransform stays Nothing.
            If System.Math.Abs(ElemRotation) > 0.000001 Then
                ' Rotating by the negative angle about the anchor turns the element back onto the
                ' model axes, so the box measured below has its sides along the element's own
                ' axes.
                RotationTransform = Transform.CreateRotationAtPoint(XYZ.BasisZ, -(ElemRotation), PointOnElement)
            End If

            MyOpt.ComputeReferences = True
            Dim MyGeom As GeometryElement = CurrentElementViewPair.Elem.get_Geometry(MyOpt)


            ' With no geometry, or on any exception in this block, BBoxSorted stays Nothing and
            ' the box options later fall back to the anchor.
            If Not MyGeom Is Nothing Then
                If Not RotationTransform Is Nothing Then
                    ' GetTransformed returns the rotated geometry, and its bounding box is the
                    ' element-aligned box used for the nine box points.
                    Dim MyGeomRotated As GeometryElement = MyGeom.GetTransformed(RotationTransform)
                    BBoxSorted = MyGeomRotated.GetBoundingBox
                Else
                    BBoxSorted = MyGeom.GetBoundingBox
                End If
            End If

        Catch ex As Exception
            Dim Something As String = ""
        End Try

        ' Elements in the host document have no transform. The identity makes both the shift and
        ' the link angle below zero.
        If CurrentElementViewPair.MyDocTransform Is Nothing Then
            LinkInstanceTransform = Transform.Identity
        Else
            LinkInstanceTransform = CurrentElementViewPair.MyDocTransform
        End If

        ' Include the Transform From Link if going inside through a containing link
        MasterTrans = New XYZ(LinkInstanceTransform.Origin.X, LinkInstanceTransform.Origin.Y, LinkInstanceTransform.Origin.Z)

        'Update Pointonelement with Transform
        PointOnElement = New XYZ(PointOnElement.X + MasterTrans.X, PointOnElement.Y + MasterTrans.Y, PointOnElement.Z + MasterTrans.Z)

        ' Update: Need Rotation Too

        LinkTransformRotation = System.Math.Atan2(LinkInstanceTransform.BasisX.Y, LinkInstanceTransform.BasisX.X)
        ' The link angle comes from the link's X axis in plan. The anchor is first shifted by the
        ' link origin and then turned about that origin. Example: origin (100,0,0) with BasisX
        ' (0,1,0) gives π/2, so anchor (10,0,0) moves to (110,0,0) and then to (100,10,0).
        RotationPoint = LinkInstanceTransform.Origin

        LinkRotationTransform = Transform.CreateRotationAtPoint(XYZ.BasisZ, (LinkTransformRotation), RotationPoint)

        PointOnElement = LinkRotationTransform.OfPoint(PointOnElement)

        ' The anchor is the default insertion point. The box options replace it only when a box
        ' was measured.
        PointForTagInsertion = PointOnElement

        ' Every box point and both reference points start as the zero point, so none of them is
        ' Nothing before the selection below.
        RefPtXSign = New XYZ
        RefPtYSign = New XYZ
        BoxTopLeft = New XYZ
        BoxTopCenter = New XYZ
        BoxTopRight = New XYZ
        BoxMiddleLeft = New XYZ
        BoxMiddleCenter = New XYZ
        BoxMiddleRight = New XYZ
        BoxBottomLeft = New XYZ
        BoxBottomCenter = New XYZ
        BoxBottomRight = New XYZ
        RotationCenterPoint = New XYZ
        If Not BBoxSorted Is Nothing Then
            ' Top means Max.Y and Left means Min.X in the element-aligned box. The top row uses
            ' Max.Z, the middle row the mid Z and the bottom row Min.Z. Each corner is shifted by
            ' the link origin and turned by the link rotation. Without relative rotation the corners
            ' are also turned back by the element angle about the anchor.
            Dim CornerTransform As Transform = LinkRotationTransform
            ' Multiply applies the link rotation first and the element turn second. With relative
            ' rotation on, the corners are left in the element-aligned frame, because the whole
            ' result is turned by the element angle at the end.
            If Not CurrentTagCreationProperty.RelativeToRotation AndAlso Not RotationTransform Is Nothing Then
                CornerTransform = Transform.CreateRotationAtPoint(XYZ.BasisZ, PureElementRotation, PointOnElement).Multiply(LinkRotationTransform)
            End If
            ' The link origin is added to the box coordinates before CornerTransform is applied,
            ' the same way the anchor was shifted before its link rotation.
            BoxTopLeft = CornerTransform.OfPoint(New XYZ(BBoxSorted.Min.X + MasterTrans.X, BBoxSorted.Max.Y + MasterTrans.Y, BBoxSorted.Max.Z + MasterTrans.Z))
            BoxTopCenter = CornerTransform.OfPoint(New XYZ(((BBoxSorted.Min.X + BBoxSorted.Max.X) / 2) + MasterTrans.X, BBoxSorted.Max.Y + MasterTrans.Y, BBoxSorted.Max.Z + MasterTrans.Z))
            BoxTopRight = CornerTransform.OfPoint(New XYZ(BBoxSorted.Max.X + MasterTrans.X, BBoxSorted.Max.Y + MasterTrans.Y, BBoxSorted.Max.Z + MasterTrans.Z))
            BoxMiddleLeft = CornerTransform.OfPoint(New XYZ(BBoxSorted.Min.X + MasterTrans.X, ((BBoxSorted.Min.Y + BBoxSorted.Max.Y) / 2) + MasterTrans.Y, ((BBoxSorted.Min.Z + BBoxSorted.Max.Z) / 2) + MasterTrans.Z))
            BoxMiddleCenter = CornerTransform.OfPoint(New XYZ(((BBoxSorted.Min.X + BBoxSorted.Max.X) / 2) + MasterTrans.X, ((BBoxSorted.Min.Y + BBoxSorted.Max.Y) / 2) + MasterTrans.Y, ((BBoxSorted.Min.Z + BBoxSorted.Max.Z) / 2) + MasterTrans.Z))
            BoxMiddleRight = CornerTransform.OfPoint(New XYZ(BBoxSorted.Max.X + MasterTrans.X, ((BBoxSorted.Min.Y + BBoxSorted.Max.Y) / 2) + MasterTrans.Y, ((BBoxSorted.Min.Z + BBoxSorted.Max.Z) / 2) + MasterTrans.Z))
            BoxBottomLeft = CornerTransform.OfPoint(New XYZ(BBoxSorted.Min.X + MasterTrans.X, BBoxSorted.Min.Y + MasterTrans.Y, BBoxSorted.Min.Z + MasterTrans.Z))
            BoxBottomCenter = CornerTransform.OfPoint(New XYZ(((BBoxSorted.Min.X + BBoxSorted.Max.X) / 2) + MasterTrans.X, BBoxSorted.Min.Y + MasterTrans.Y, BBoxSorted.Min.Z + MasterTrans.Z))
            BoxBottomRight = CornerTransform.OfPoint(New XYZ(BBoxSorted.Max.X + MasterTrans.X, BBoxSorted.Min.Y + MasterTrans.Y, BBoxSorted.Min.Z + MasterTrans.Z))
        End If

        ' The centre of the element's box in this view is the pivot for the extra half turn
        ' applied at the end under the rotation limits. If the view has no box, the pivot stays
        ' the zero point.
        MyBox = CurrentElementViewPair.Elem.get_BoundingBox(CurrentElementViewPair.View)
        If Not MyBox Is Nothing Then
            RotationCenterPoint = New XYZ((MyBox.Max.X + MyBox.Min.X) / 2, (MyBox.Max.Y + MyBox.Min.Y) / 2, (MyBox.Max.Z + MyBox.Min.Z) / 2)
        End If

        ' OffsetFrom must match these texts exactly. Each box option also sets two reference
        ' points that are used when the same-side limit is on: RefPtXSign replaces the point for
        ' element angles between 45° and 135°, and RefPtYSign for angles between -135° and -45°.
        ' For Top Left these are Top Right and Bottom Left.
        If CurrentTagCreationProperty.OffsetFrom = "Bounding Box: Top Left" Then


            If Not BBoxSorted Is Nothing Then
                PointForTagInsertion = BoxTopLeft
                RefPtXSign = BoxTopRight
                RefPtYSign = BoxBottomLeft
            End If
        ElseIf CurrentTagCreationProperty.OffsetFrom = "Bounding Box: Top Center" Then
            If Not BBoxSorted Is Nothing Then
                PointForTagInsertion = BoxTopCenter
                RefPtXSign = BoxMiddleRight
                RefPtYSign = BoxMiddleLeft
            End If
        ElseIf CurrentTagCreationProperty.OffsetFrom = "Bounding Box: Top Right" Then
            If Not BBoxSorted Is Nothing Then
                PointForTagInsertion = BoxTopRight
                RefPtXSign = BoxBottomRight
                RefPtYSign = BoxTopLeft
            End If
        ElseIf CurrentTagCreationProperty.OffsetFrom = "Bounding Box: Middle Left" Then
            If Not BBoxSorted Is Nothing Then
                PointForTagInsertion = BoxMiddleLeft
                RefPtXSign = BoxTopCenter
                RefPtYSign = BoxBottomCenter
            End If
        ElseIf CurrentTagCreationProperty.OffsetFrom = "Bounding Box: Middle Center" Then
            If Not BBoxSorted Is Nothing Then
                PointForTagInsertion = BoxMiddleCenter
                ' Middle Center has no other side to move to, so both reference points are the
                ' centre itself.
                RefPtXSign = BoxMiddleCenter
                RefPtYSign = BoxMiddleCenter
            End If
        ElseIf CurrentTagCreationProperty.OffsetFrom = "Bounding Box: Middle Right" Then
            If Not BBoxSorted Is Nothing Then
                PointForTagInsertion = BoxMiddleRight
                RefPtXSign = BoxBottomCenter
                RefPtYSign = BoxTopCenter
            End If
        ElseIf CurrentTagCreationProperty.OffsetFrom = "Bounding Box: Bottom Left" Then
            If Not BBoxSorted Is Nothing Then
                PointForTagInsertion = BoxBottomLeft
                RefPtXSign = BoxTopLeft
                RefPtYSign = BoxBottomRight
            End If
        ElseIf CurrentTagCreationProperty.OffsetFrom = "Bounding Box: Bottom Center" Then
            If Not BBoxSorted Is Nothing Then
                PointForTagInsertion = BoxBottomCenter
                RefPtXSign = BoxMiddleLeft
                RefPtYSign = BoxMiddleRight
            End If
        ElseIf CurrentTagCreationProperty.OffsetFrom = "Bounding Box: Bottom Right" Then
            If Not BBoxSorted Is Nothing Then
                PointForTagInsertion = BoxBottomRight
                RefPtXSign = BoxBottomLeft
                RefPtYSign = BoxTopRight
            End If
        Else
            ' Any other OffsetFrom text anchors at the element point. With the reference points
            ' set to Nothing, the same-side step flips offset signs instead of moving the point.
            PointForTagInsertion = PointOnElement
            RefPtXSign = Nothing
            RefPtYSign = Nothing
        End If

        ' Get the Values with Units
        Dim gt As GeneralTools = New GeneralTools
        Dim OffsetVector As XYZ = New XYZ

        ' Blank texts become "0" and "1" on the settings object itself, so later calls see the
        ' filled-in values.
        If CurrentTagCreationProperty.OffsetX = "" Then
            CurrentTagCreationProperty.OffsetX = "0"
        End If

        If CurrentTagCreationProperty.XFactor = "" Then
            CurrentTagCreationProperty.XFactor = "1"
        End If

        Dim OffsetXvalue As Double
        Dim OffsetXvaluePropertyValue As String
        Try
            ' CDbl reads the text with the current culture. Text that is not a number lands in the
            ' outer catch and gives a zero offset.
            Dim OffsetXInput As Double = CDbl(CurrentTagCreationProperty.OffsetX)


            Try
                If CurrentTagCreationProperty.UseScaleFactor Then
                    Dim TagCreationBaseScaleFactor As Double = CDbl(CurrentTagCreationProperty.BaseScaleFactor)
                    Dim ScaleFactor As Double

                    ' A base scale of zero is treated as factor 1 to avoid dividing by zero.
                    ' Otherwise the offset grows with the view scale: view scale 100 and base 50
                    ' give factor 2, so 3 becomes 6. A base scale that is not a number leaves the
                    ' offset unscaled.
                    If TagCreationBaseScaleFactor = 0 Then
                        ScaleFactor = 1
                    Else
                        ScaleFactor = CurrentElementViewPair.View.Scale / TagCreationBaseScaleFactor
                    End If
                    OffsetXInput = OffsetXInput * ScaleFactor
                End If
            Catch ex As Exception
                Dim Something As String = ""
            End Try


            ' Without a driving parameter, the offset is just the typed value converted to feet.
            If CurrentTagCreationProperty.OffsetXParameter = "" Then

                OffsetXvalue = ConvertSelectedUnitsToFeet(CurrentTagCreationProperty.OffsetUnits, OffsetXInput)

            Else
                ' Get Parameter or property setting
                Try
                    ' The parameter is read as text. When ParametersAreDistanceType is set, it is
                    ' converted from project units to feet so it can be combined with the offset
                    ' in feet.
                    OffsetXvaluePropertyValue = gt.GetParameterOrPropertyValue(CurrentElementViewPair.Elem, CurrentTagCreationProperty.OffsetXParameter, MyDoc, "Either", MyDoc)

                    If CurrentTagCreationProperty.ParametersAreDistanceType Then
                        OffsetXvaluePropertyValue = CStr(gt.ConvertProjectUnitsToFeet(CDbl(OffsetXvaluePropertyValue), MyDoc))
                    End If

                    ' In each operand, XFactor scales the parameter value. Example: 304.8 typed in
                    ' mm with Plus, parameter 2 and XFactor 0.5 gives 1 + 1 = 2 feet. An operand
                    ' text other than these four leaves the offset at zero.
                    If CurrentTagCreationProperty.OffsetXOperand = "Plus" Then
                        OffsetXvalue = ConvertSelectedUnitsToFeet(CurrentTagCreationProperty.OffsetUnits, OffsetXInput) + (CDbl(OffsetXvaluePropertyValue) * CDbl(CurrentTagCreationProperty.XFactor))

                    ElseIf CurrentTagCreationProperty.OffsetXOperand = "Minus" Then
                        OffsetXvalue = ConvertSelectedUnitsToFeet(CurrentTagCreationProperty.OffsetUnits, OffsetXInput) - (CDbl(OffsetXvaluePropertyValue) * CDbl(CurrentTagCreationProperty.XFactor))

                    ElseIf CurrentTagCreationProperty.OffsetXOperand = "Times" Then
                        OffsetXvalue = ConvertSelectedUnitsToFeet(CurrentTagCreationProperty.OffsetUnits, OffsetXInput) * CDbl(OffsetXvaluePropertyValue) * CDbl(CurrentTagCreationProperty.XFactor)

                    ElseIf CurrentTagCreationProperty.OffsetXOperand = "Divided By" Then
                        OffsetXvalue = (ConvertSelectedUnitsToFeet(CurrentTagCreationProperty.OffsetUnits, OffsetXInput) / CDbl(OffsetXvaluePropertyValue)) * CDbl(CurrentTagCreationProperty.XFactor)

                    End If

                Catch ex As Exception
                    ' A parameter that cannot be read, or a value that is not a number, falls back
                    ' to the typed offset alone.
                    OffsetXvalue = ConvertSelectedUnitsToFeet(CurrentTagCreationProperty.OffsetUnits, OffsetXInput)

                End Try

            End If

        Catch ex As Exception
            OffsetXvalue = 0
        End Try

        If PointForTagInsertion Is Nothing Then
            ' Exit if not found
            Return Nothing
        End If

        ' The Y offset follows the same steps as X, using OffsetY, Yfactor, OffsetYParameter and
        ' OffsetYOperand, with the same units and scale factor.
        If CurrentTagCreationProperty.OffsetY = "" Then
            CurrentTagCreationProperty.OffsetY = "0"
        End If

        If CurrentTagCreationProperty.Yfactor = "" Then
            CurrentTagCreationProperty.Yfactor = "1"
        End If


        Dim OffsetYvalue As Double
        Dim OffsetYValuePropertyValue As String
        Try
            Dim OffsetYInput As Double = CDbl(CurrentTagCreationProperty.OffsetY)


            Try
                If CurrentTagCreationProperty.UseScaleFactor Then
                    Dim TagCreationBaseScaleFactor As Double = CDbl(CurrentTagCreationProperty.BaseScaleFactor)
                    Dim ScaleFactor As Double

                    If TagCreationBaseScaleFactor = 0 Then
                        ScaleFactor = 1
                    Else
                        ScaleFactor = CurrentElementViewPair.View.Scale / TagCreationBaseScaleFactor
                    End If
                    OffsetYInput = OffsetYInput * ScaleFactor
                End If
            Catch ex As Exception
                Dim Something As String = ""
            End Try

            If CurrentTagCreationProperty.OffsetYParameter = "" Then

                OffsetYvalue = ConvertSelectedUnitsToFeet(CurrentTagCreationProperty.OffsetUnits, OffsetYInput)

            Else
                ' Get Parameter or property setting
                Try
                    OffsetYValuePropertyValue = gt.GetParameterOrPropertyValue(CurrentElementViewPair.Elem, CurrentTagCreationProperty.OffsetYParameter, MyDoc, "Either", MyDoc)
                    If CurrentTagCreationProperty.ParametersAreDistanceType Then
                        OffsetYValuePropertyValue = CStr(gt.ConvertProjectUnitsToFeet(CDbl(OffsetYValuePropertyValue), MyDoc))
                    End If

                    If CurrentTagCreationProperty.OffsetYOperand = "Plus" Then
                        OffsetYvalue = ConvertSelectedUnitsToFeet(CurrentTagCreationProperty.OffsetUnits, OffsetYInput) + (CDbl(OffsetYValuePropertyValue) * CDbl(CurrentTagCreationProperty.Yfactor))

                    ElseIf CurrentTagCreationProperty.OffsetYOperand = "Minus" Then
                        OffsetYvalue = ConvertSelectedUnitsToFeet(CurrentTagCreationProperty.OffsetUnits, OffsetYInput) - (CDbl(OffsetYValuePropertyValue) * CDbl(CurrentTagCreationProperty.Yfactor))

                    ElseIf CurrentTagCreationProperty.OffsetYOperand = "Times" Then
                        OffsetYvalue = ConvertSelectedUnitsToFeet(CurrentTagCreationProperty.OffsetUnits, OffsetYInput) * CDbl(OffsetYValuePropertyValue) * CDbl(CurrentTagCreationProperty.Yfactor)

                    ElseIf CurrentTagCreationProperty.OffsetYOperand = "Divided By" Then
                        OffsetYvalue = (ConvertSelectedUnitsToFeet(CurrentTagCreationProperty.OffsetUnits, OffsetYInput) / CDbl(OffsetYValuePropertyValue)) * CDbl(CurrentTagCreationProperty.Yfactor)

                    End If


                Catch ex As Exception
                    OffsetYvalue = ConvertSelectedUnitsToFeet(CurrentTagCreationProperty.OffsetUnits, OffsetYInput)

                End Try

            End If

        Catch ex As Exception
            OffsetYvalue = 0
        End Try


        ' Check if Rotation is in Place.  If so, if can be primed to be Same Side as the "Bounding Box"
        ' Or move be 180 Degrees to Face the Same Direction

        ' Check if SameSideRotation is enabled, and if IsInPlace Rotation is available
        If CurrentTagCreationProperty.RotationSameSideLimit And (PureElementRotation > (Math.PI / 4) And PureElementRotation < (Math.PI * 0.75)) Then
            ' For element angles between 45° and 135°, the point moves to RefPtXSign and the
            ' offsets turn a quarter, (x, y) to (y, -x), so (2, 1) becomes (1, -2). In anchor mode
            ' only the X offset changes sign.
            If Not RefPtXSign Is Nothing Then
                PointForTagInsertion = RefPtXSign
                Dim TempX = OffsetXvalue
                OffsetXvalue = OffsetYvalue
                OffsetYvalue = -TempX
            Else
                OffsetXvalue = -OffsetXvalue
                OffsetYvalue = OffsetYvalue
            End If
        ElseIf CurrentTagCreationProperty.RotationSameSideLimit And (PureElementRotation < (-Math.PI / 4) And PureElementRotation > (-Math.PI * 0.75)) Then
            ' For angles between -135° and -45°, the point moves to RefPtYSign and the offsets
            ' turn the other way, (x, y) to (-y, x), so (2, 1) becomes (-1, 2). In anchor mode
            ' only the Y offset changes sign.
            If Not RefPtYSign Is Nothing Then
                PointForTagInsertion = RefPtYSign
                Dim TempX = OffsetXvalue
                OffsetXvalue = -OffsetYvalue
                OffsetYvalue = TempX
            Else
                OffsetXvalue = OffsetXvalue
                OffsetYvalue = -OffsetYvalue
            End If
        End If

        ' In views whose up direction is model Z, such as sections and elevations, the Y offset
        ' raises the point and the X offset runs along the view's right direction. In all other
        ' views both offsets are added along the model X and Y axes.
        If CurrentElementViewPair.View.UpDirection.IsAlmostEqualTo(XYZ.BasisZ) Then
            OffsetVector = New XYZ(PointForTagInsertion.X, PointForTagInsertion.Y, PointForTagInsertion.Z + OffsetYvalue) + OffsetXvalue * CurrentElementViewPair.View.RightDirection
        Else
            OffsetVector = New XYZ(PointForTagInsertion.X + OffsetXvalue, PointForTagInsertion.Y + OffsetYvalue, PointForTagInsertion.Z)
        End If

        ' With relative rotation, the offset point is turned by the element angle about the
        ' anchor. Under either limit, an angle beyond ±90° (compared at five decimals) also gets a
        ' half turn back, unless the same-side limit is on and the angle is within ±135°. Example:
        ' 150° with only the 180° limit turns +150° and then -180°; 100° with the same-side limit
        ' gets no extra turn.
        If CurrentTagCreationProperty.RelativeToRotation Then
            Dim ExcludeFromRotationRelative As Double = 0
            ' Exclude that part of the Rotation Already Covered in the "Same Side Limit"
            If CurrentTagCreationProperty.Rotation180DegreeLimit Or CurrentTagCreationProperty.RotationSameSideLimit Then
                If System.Math.Round(PureElementRotation, 5) > System.Math.Round((Math.PI / 2), 5) Then
                    If CurrentTagCreationProperty.RotationSameSideLimit And PureElementRotation < (Math.PI * 0.75) Then
                        ' Do nothing - no additional action required
                    Else
                        ExcludeFromRotationRelative = -Math.PI
                    End If
                ElseIf System.Math.Round(PureElementRotation, 5) < System.Math.Round((-Math.PI / 2), 5) Then
                    If CurrentTagCreationProperty.RotationSameSideLimit And PureElementRotation > (-Math.PI * 0.75) Then
                        ' Do nothing - no additional action required
                    Else
                        ExcludeFromRotationRelative = Math.PI
                    End If
                End If
            End If


            ' Rotate Tag Placement relative to Rotation Angle
            Dim RotateOriginToRotatedOrigin As Transform = Transform.CreateRotationAtPoint(XYZ.BasisZ, PureElementRotation, PointOnElement)
            ' The anchor here already carries the link shift and rotation, so the turn happens
            ' about the element's placed position. OffsetVector holds a position, so OfPoint moves
            ' it as a point.
            Dim AdjustedOffsetVector As XYZ = RotateOriginToRotatedOrigin.OfPoint(OffsetVector)
            OffsetVector = AdjustedOffsetVector

            ' Rotate again if required (if limiting the direction to the same side/direction)
            If Not ExcludeFromRotationRelative = 0 Then
                ' The half turn pivots on the view box centre rather than on the anchor, which
                ' sends the point to the opposite side of that centre.
                Dim RotateRotatedOriginToVirtualMirror As Transform = Transform.CreateRotationAtPoint(XYZ.BasisZ, ExcludeFromRotationRelative, RotationCenterPoint)
                AdjustedOffsetVector = RotateRotatedOriginToVirtualMirror.OfPoint(OffsetVector)
                OffsetVector = AdjustedOffsetVector
            End If

        End If

        ' The returned XYZ is a model position, not a displacement.
        Return OffsetVector

    End Function

    ''' <summary>
    ''' Searches the category settings of every open document in turn and returns the first category
    ''' whose name equals the text. A subcategory matches as "Parent: Sub". Returns Nothing when
    ''' nothing matches, and a category that throws while being read is skipped. When two documents
    ''' hold the same name, the earlier document in the collection wins.
    ''' </summary>
    Private Function GetCategoryFromString(CurrentCategory As String) As Category
        Dim FoundCategory As Category = Nothing
        For Each CurrentDoc As Document In MyApp.Application.Documents
            For Each mc As Category In CurrentDoc.Settings.Categories

                Try
                    If mc.Name = CurrentCategory Then
                        FoundCategory = mc
                        Return FoundCategory
                    End If

                    ' Check SubCategories
                    For Each sc As Category In mc.SubCategories
                        Try
                            If mc.Name & ": " & sc.Name = CurrentCategory Then
                                FoundCategory = sc
                                Return FoundCategory
                            End If
                        Catch ex As Exception
                            Dim dummy = ""
                        End Try

                    Next
                Catch ex As Exception
                    Dim dummy = ""
                End Try

            Next
        Next

        Return FoundCategory
    End Function

    ''' <summary>
    ''' Enables the four condition rows and GroupBox6 only while the checkbox is ticked, then calls
    ''' StartedCustomEdit.
    ''' </summary>
    Private Sub CheckBoxOnlyTagIf_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxOnlyTagIf.CheckedChanged
        LabelParam1.Enabled = CheckBoxOnlyTagIf.Checked
        TextBoxParam1.Enabled = CheckBoxOnlyTagIf.Checked
        ComboBoxCompareOperator1.Enabled = CheckBoxOnlyTagIf.Checked
        TextBoxValueToCheck1.Enabled = CheckBoxOnlyTagIf.Checked

        LabelParam2.Enabled = CheckBoxOnlyTagIf.Checked
        TextBoxParam2.Enabled = CheckBoxOnlyTagIf.Checked
        ComboBoxCompareOperator2.Enabled = CheckBoxOnlyTagIf.Checked
        TextBoxValueToCheck2.Enabled = CheckBoxOnlyTagIf.Checked

        LabelParam3.Enabled = CheckBoxOnlyTagIf.Checked
        TextBoxParam3.Enabled = CheckBoxOnlyTagIf.Checked
        ComboBoxCompareOperator3.Enabled = CheckBoxOnlyTagIf.Checked
        TextBoxValueToCheck3.Enabled = CheckBoxOnlyTagIf.Checked

        LabelParam4.Enabled = CheckBoxOnlyTagIf.Checked
        TextBoxParam4.Enabled = CheckBoxOnlyTagIf.Checked
        ComboBoxCompareOperator4.Enabled = CheckBoxOnlyTagIf.Checked
        TextBoxValueToCheck4.Enabled = CheckBoxOnlyTagIf.Checked

        GroupBox6.Enabled = CheckBoxOnlyTagIf.Checked

        StartedCustomEdit()
    End Sub

    ''' <summary>
    ''' The two limit checkboxes can be changed only while relative rotation is ticked. Their
    ''' checked state is kept as it is while they are disabled.
    ''' </summary>
    Private Sub CheckBoxRelativeRotation_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxRelativeRotation.CheckedChanged
        CheckBox180degreeLimit.Enabled = CheckBoxRelativeRotation.Checked
        CheckBoxSameSideLimit.Enabled = CheckBoxRelativeRotation.Checked

        StartedCustomEdit()
    End Sub

    ''' <summary>
    ''' Divides by the number of the given units in a foot, so 914.4 mm gives 3 ft and 18 inches
    ''' gives 1.5 ft. Unknown unit texts, including blank, are returned unchanged as feet.
    ''' </summary>
    Private Function ConvertSelectedUnitsToFeet(SelectedUnits As String, FeetInput As Double) As Double
        If SelectedUnits = "mm" Then
            Return FeetInput / 304.8
        ElseIf SelectedUnits = "cm" Then
            Return FeetInput / 30.48
        ElseIf SelectedUnits = "dm" Then
            Return FeetInput / 3.048
        ElseIf SelectedUnits = "m" Then
            Return FeetInput / 0.3048
        ElseIf SelectedUnits = "ft" Then
            Return FeetInput
        ElseIf SelectedUnits = "inches" Then
            Return FeetInput / 12
        Else
            Return FeetInput
        End If
    End Function

    Private Sub ButtonSelectSample_Click(sender As Object, e As EventArgs) Handles ButtonSelectSample.Click


    End Sub


End Class
