' Creates section-boxed 3D isometric views from an active plan view, in a mode chosen by the text
' passed in through message. The command first checks the active view type, picks a 3D view family
' type and reads the bounds of the first Revit link. It then fills one set of extent variables
' from a dragged rectangle, from the selected elements, or from the elements visible in the view.
' A per-level loop creates each view in its own transaction, names it after the level and the
' Revit user name, sets its section box, sketch plane, visibility and display settings, and makes
' it active. RotatePointAroundAnother supports the rectangle mode by turning a picked corner into
' the view's orientation.
Option Explicit On

Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System.Windows.Forms

<Transaction(TransactionMode.Manual)> <Regeneration(RegenerationOption.Manual)> <Journaling(JournalingMode.UsingCommandData)> Public Class Create3DViews
    Implements IExternalCommand

    ''' <summary>
    ''' The message argument is read as input here: it selects the mode (LevelOnly, Ceiling,
    ''' DrawBox, SelectedItems, with an optional ShowCutPlane). Any exception reaching the outer
    ''' Catch is shown in a message box, and the function still returns Succeeded.
    ''' </summary>
    Public Function Execute(ByVal revit As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute

        Dim uiapp As UIApplication = revit.Application
        Dim uidoc As UIDocument = uiapp.ActiveUIDocument
        Dim doc As Document = uiapp.ActiveUIDocument.Document

        Try
            ' Rejects every listed non-plan view type. Any type not listed here, such as FloorPlan
            ' or CeilingPlan, passes on to the rest of the command. Exit Function returns the
            ' default Result value without creating a view.
            If doc.ActiveView.ViewType = ViewType.ColumnSchedule Or doc.ActiveView.ViewType = ViewType.CostReport _
                Or doc.ActiveView.ViewType = ViewType.Detail Or doc.ActiveView.ViewType = ViewType.DraftingView Or doc.ActiveView.ViewType = ViewType.DrawingSheet _
                Or doc.ActiveView.ViewType = ViewType.Elevation Or doc.ActiveView.ViewType = ViewType.Internal Or doc.ActiveView.ViewType = ViewType.Legend Or doc.ActiveView.ViewType = ViewType.LoadsReport Or doc.ActiveView.ViewType = ViewType.PanelSchedule Or doc.ActiveView.ViewType = ViewType.PresureLossReport _
                Or doc.ActiveView.ViewType = ViewType.ProjectBrowser Or doc.ActiveView.ViewType = ViewType.Rendering Or doc.ActiveView.ViewType = ViewType.Report Or doc.ActiveView.ViewType = ViewType.Schedule Or doc.ActiveView.ViewType = ViewType.Section Or doc.ActiveView.ViewType = ViewType.SystemBrowser Or doc.ActiveView.ViewType = ViewType.ThreeD Or doc.ActiveView.ViewType = ViewType.Undefined Or doc.ActiveView.ViewType = ViewType.Walkthrough Then
                MsgBox("Please activate a floor plan view to use this tool.", MsgBoxStyle.OkOnly, "Activate Compatible View")
                Exit Function
            End If

            Dim view3d As View3D
            Dim detailLevel As Integer = 4

            ' Collects all view family types so that a 3D one can be found for
            ' View3D.CreateIsometric further down.
            Dim collector As FilteredElementCollector = New FilteredElementCollector(doc)
            Dim collection As ICollection(Of Element) = collector.OfClass(GetType(ViewFamilyType)).ToElements()
            Dim e As Element
            Dim vft As ViewFamilyType
            Dim vtf As ViewFamilyType
            Dim drawingType As ElementId

            For Each e In collection
                vft = TryCast(e, ViewFamilyType)

                ' Only the first ThreeDimensional family type in collector order is used, and its
                ' Id becomes drawingType for every view created in the loop.
                If vft.ViewFamily = ViewFamily.ThreeDimensional Then
                    drawingType = vft.Id
                    vtf = vft
                    Exit For
                End If

            Next

            Dim genFunctions As GeneralTools = New GeneralTools
            ' Only the first link instance is read, because Exit For runs whether or not
            ' BoundingBox succeeded. linkBox is later used only to widen the extents in the
            ' default, visible-elements path.
            Dim elementCollector As ElementSet = genFunctions.GetElementSetFromCategory(doc, BuiltInCategory.OST_RvtLinks)
            Dim linkElement As Element
            Dim linkBox As BoundingBoxXYZ = Nothing
            For Each linkElement In elementCollector
                Try
                    linkBox = linkElement.BoundingBox(doc.ActiveView())
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
                Exit For
            Next

            ' These level elements serve four purposes: the fallback for an unresolved view range,
            ' the per-level loop that creates views, and the search for the next level above.
            Dim referenceCollector As ElementSet = genFunctions.GetElementSetFromCategory(doc, BuiltInCategory.OST_Levels)

            Dim levelOnlyMode As Boolean = False
            Dim ceilingMode As Boolean = False
            Dim putRoofAbove As Boolean = False
            Dim putItemsInBox As Boolean = False
            Dim putSelectedItemsInBox As Boolean = False
            Dim showCutPlane As Boolean = False

            ' ShowCutPlane is tested as a substring, so it can be combined with any mode word. It
            ' only has an effect when theUserPlane gets built, which happens only in DrawBox mode
            ' on a plan view.
            If message.Contains("ShowCutPlane") Then
                showCutPlane = True
            End If
            ' Only one mode can be active. "LevelOnly ShowCutPlane" would not set levelOnlyMode,
            ' because this test needs an exact match.
            If message = "LevelOnly" Then
                levelOnlyMode = True
            ElseIf message = "Ceiling" Then
                ceilingMode = True
            ElseIf message.Contains("DrawBox") Then
                ' DrawBox is matched with Contains, so "DrawBox ShowCutPlane" turns on both the
                ' rectangle mode and the work-plane display.
                putItemsInBox = True
            ElseIf message = "SelectedItems" Then
                putSelectedItemsInBox = True
            End If

            Dim pickBox As PickedBox = Nothing
            Dim boxPoint As XYZ = XYZ.Zero

            ' Naming pattern used below: x31/y31 are the minimum X/Y and x32/y32 the maximum. For
            ' Z it is reversed, with z31 holding the top and z32 the bottom, which matches how
            ' newBox.Min and Max are built.
            Dim x31 As Double
            Dim y31 As Double
            Dim x32 As Double
            Dim y32 As Double
            Dim z32 As Double
            Dim z31 As Double
            Dim theUserPlane As Plane = Nothing

            If putItemsInBox Then
                Dim mm As ModelessMessage = New ModelessMessage("Click and drag to select a region" & ControlChars.NewLine _
                                                                & ControlChars.NewLine & "Note: This message can be ignored and will automatically close.", "Select Region for 3D Section", 0.75, 3)
                ' Places the non-modal hint at the bottom-right corner of the working area of the
                ' screen that holds it. If this fails, the exception is dropped and the form opens
                ' at its default location.
                mm.StartPosition = FormStartPosition.Manual
                Try
                    Dim Rectangle As Drawing.Rectangle
                    Rectangle = Screen.GetWorkingArea(mm)

                    mm.Location = New Drawing.Point(Rectangle.Right - mm.Size.Width, _
                    Rectangle.Bottom - mm.Size.Height)
                Catch ex As Exception
                    Dim exMessage As String = ex.Message
                End Try
                ' Show rather than ShowDialog, so the hint stays up while Selection.PickBox waits
                ' for the drag.
                mm.Show()

                Try
                    ' A cancelled or failed pick ends the command before any transaction starts,
                    ' so no view is created.
                    pickBox = uiapp.ActiveUIDocument.Selection.PickBox(PickBoxStyle.Directional)
                Catch ex As Exception
                    Dim ExMessage As String = ex.Message
                    Exit Function
                End Try
                'Legacy code assumes this elevation point lies at 0,0, so rotate everyhting by the rotation angle

                Dim rightdir As XYZ = uidoc.ActiveView.RightDirection
                ' The picked Max is rotated about Min by the negative of the view's
                ' right-direction angle, which brings the rectangle into the view's own axes. For
                ' example, with RightDirection (0,1,0) the angle is -π/2, and a Max 10 ft east of
                ' Min ends up 10 ft south of it. The inverse rotation is applied to the section
                ' box later, around the same boxPoint.
                Dim rotationangle As Double = -Math.Atan2(rightdir.Y, rightdir.X)
                boxPoint = pickBox.Min
                Dim rotatedMaxPoint As XYZ = RotatePointAroundAnother(boxPoint, pickBox.Max, rotationangle)
                pickBox.Max = rotatedMaxPoint

                ' A directional pick can be dragged in either direction, so the corners are
                ' sorted. For example, Min.X=10 and Max.X=4 give x31=4 and x32=10.
                If pickBox.Min.X < pickBox.Max.X Then
                    x31 = pickBox.Min.X
                    x32 = pickBox.Max.X
                Else
                    x32 = pickBox.Min.X
                    x31 = pickBox.Max.X
                End If

                If pickBox.Min.Y < pickBox.Max.Y Then
                    y31 = pickBox.Min.Y
                    y32 = pickBox.Max.Y
                Else
                    y32 = pickBox.Min.Y
                    y31 = pickBox.Max.Y
                End If

                ' Z extents and the cut plane come from the plan's view range. If the active view
                ' is not a ViewPlan, z31/z32 stay 0 and theUserPlane stays Nothing.
                Dim ActivePlanView As ViewPlan
                ActivePlanView = TryCast(uidoc.ActiveView, ViewPlan)
                If Not ActivePlanView Is Nothing Then
                    Try
                        Dim vr As PlanViewRange = ActivePlanView.GetViewRange()
                        Dim levelId As ElementId = vr.GetLevelId(PlanViewPlane.TopClipPlane)
                        Dim offset1 As Double = vr.GetOffset(PlanViewPlane.TopClipPlane)
                        Dim topLevel As Level = doc.GetElement(levelId)
                        Dim setOffset As Double = 0
                        ' An unresolved top clip level falls back to the highest level, 20 ft above
                        ' it. A level still Nothing marks that no level has been seen yet. Lengths
                        ' here are Revit internal feet.
                        If topLevel Is Nothing Then
                            setOffset = 1
                            Dim levelHeight As Double = -1
                            For Each levelElement As Element In referenceCollector
                                Dim levelReference As Level = TryCast(levelElement, Level)
                                ' The OrElse test assigns the first level unconditionally, which
                                ' makes the -1 starting height harmless even when every level is
                                ' below zero.
                                If topLevel Is Nothing OrElse levelReference.ProjectElevation > levelHeight Then
                                    levelHeight = levelReference.ProjectElevation
                                    topLevel = levelReference
                                End If
                            Next
                        End If
                        ' Example: the top clip is on a level at 10 ft with a 2 ft offset, giving
                        ' z32=12. If that level were unresolved and the highest level were 30 ft,
                        ' the result would be 30+2+20=52.
                        z32 = topLevel.ProjectElevation + offset1 + setOffset * 20

                        Dim levelId2 As ElementId = vr.GetLevelId(PlanViewPlane.BottomClipPlane)
                        Dim offset2 As Double = vr.GetOffset(PlanViewPlane.BottomClipPlane)
                        Dim bottomLevel As Level = doc.GetElement(levelId2)
                        Dim setOffset2 As Double = 0
                        ' An unresolved bottom clip level falls back to the lowest level, 20 ft
                        ' below it.
                        If bottomLevel Is Nothing Then
                            setOffset2 = 1
                            Dim levelHeight2 As Double = -1
                            For Each levelElement2 As Element In referenceCollector
                                Dim levelReference2 As Level = TryCast(levelElement2, Level)
                                ' Same first-match trick as above, but keeping the lowest
                                ' ProjectElevation.
                                If bottomLevel Is Nothing OrElse levelReference2.ProjectElevation < levelHeight2 Then
                                    levelHeight2 = levelReference2.ProjectElevation
                                    bottomLevel = levelReference2
                                End If
                            Next
                        End If
                        z31 = bottomLevel.ProjectElevation + offset2 - setOffset2 * 20

                        ' After this swap z31 is the larger value. For example, z31=-1 and z32=12
                        ' become z31=12 and z32=-1, so the box later spans Min Z -1 to Max Z 12.
                        If z31 < z32 Then
                            Dim tempz As Double = z31
                            z31 = z32
                            z32 = tempz
                        End If

                        Dim secondaryOffset1 As Double = vr.GetOffset(PlanViewPlane.CutPlane)
                        Dim secondaryLevel1 As Level
                        Dim secondaryOffsetZ As Double
                        secondaryLevel1 = doc.GetElement(vr.GetLevelId(PlanViewPlane.CutPlane))
                        ' The cut plane height is the elevation of the cut level plus its offset.
                        ' The plane origin only carries Z, and its normal is the view direction.
                        secondaryOffsetZ = secondaryLevel1.ProjectElevation + secondaryOffset1

                        Dim myFrame As New Frame
                        myFrame.Origin = New XYZ(0, 0, secondaryOffsetZ)

                        myFrame.BasisZ = uidoc.ActiveView.ViewDirection
                        theUserPlane = Plane.Create(myFrame)

                    Catch ex As Exception
                        ' A view-range failure is reported but does not stop the command. Extents
                        ' set before the failure are kept, and the view is still created with
                        ' them.
                        MsgBox("Error reading view range of the current view." & _
                               "  Try changing your view range." & _
                               "  Please contact support if you continue to receive this message." & _
                               ControlChars.NewLine & ControlChars.NewLine & ex.Message, MsgBoxStyle.OkOnly, "View Range error")
                    End Try
                End If

            ElseIf putSelectedItemsInBox Then
                ' Every selected id is resolved to an element before the empty check, so an empty
                ' selection ends the command before any view is made.
                Dim selectedItemIds As ICollection(Of ElementId) = uidoc.Selection.GetElementIds()
                Dim selectedItems As ElementSet = New ElementSet()
                For Each selectedId As ElementId In selectedItemIds
                    selectedItems.Insert(doc.GetElement(selectedId))
                Next

                If selectedItems.IsEmpty Then
                    MsgBox("Select elements first.", MsgBoxStyle.OkOnly, "3D View Creator")
                    Exit Function
                End If

                ' Builds the union of the bounding boxes of the selected elements in the active
                ' view. Elements without a category or without a box in this view are skipped, and
                ' the first usable box seeds all six extents.
                Dim haveFirst As Boolean = True
                For Each anElement As Element In selectedItems
                    If anElement.Category Is Nothing Then
                        Continue For
                    End If
                    Dim boundingBox As BoundingBoxXYZ = anElement.BoundingBox(doc.ActiveView)
                    If boundingBox Is Nothing Then
                        Continue For
                    End If
                    If haveFirst Then
                        x31 = boundingBox.Min.X
                        x32 = boundingBox.Max.X
                        y31 = boundingBox.Min.Y
                        y32 = boundingBox.Max.Y
                        z32 = boundingBox.Min.Z
                        z31 = boundingBox.Max.Z
                        haveFirst = False
                    Else
                        If boundingBox.Max.X > x32 Then
                            x32 = boundingBox.Max.X
                        End If
                        If boundingBox.Min.X < x31 Then
                            x31 = boundingBox.Min.X
                        End If
                        If boundingBox.Max.Y > y32 Then
                            y32 = boundingBox.Max.Y
                        End If
                        If boundingBox.Min.Y < y31 Then
                            y31 = boundingBox.Min.Y
                        End If
                        If boundingBox.Max.Z > z31 Then
                            z31 = boundingBox.Max.Z
                        End If
                        If boundingBox.Min.Z < z32 Then
                            z32 = boundingBox.Min.Z
                        End If
                    End If
                Next

            End If

            Dim newX31 As Double = -100
            Dim newX32 As Double = 300
            Dim newY31 As Double = -100
            Dim newY32 As Double = 300
            Dim activeLevelName As String = ""

            ' GenLevel is the plan's associated level. Without it, activeLevelName stays empty:
            ' the level filter in the loop then lets every level through, and the -100..300
            ' defaults are kept without the 10 ft margin.
            If doc.ActiveView.GenLevel IsNot Nothing Then

                activeLevelName = doc.ActiveView.GenLevel.Name


                Dim haveFirst As Boolean = True
                Try
                    ' Only the default paths scan the view. The rectangle and selection modes
                    ' already have their extents, and level/ceiling mode also lands here because
                    ' pickBox is Nothing.
                    If pickBox Is Nothing And putSelectedItemsInBox = False Then
                        Dim viewFilter As FilteredElementCollector = New FilteredElementCollector(doc, doc.ActiveView.Id)
                        Dim viewFilterList As IList = viewFilter.ToElements
                        For Each anElement As Element In viewFilterList
                            If anElement.Category Is Nothing Then
                                Continue For
                            End If
                            Dim boundingBox As BoundingBoxXYZ = anElement.BoundingBox(doc.ActiveView)
                            If boundingBox Is Nothing Then
                                Continue For
                            End If
                            If haveFirst Then
                                newX31 = boundingBox.Min.X
                                newX32 = boundingBox.Max.X
                                newY31 = boundingBox.Min.Y
                                newY32 = boundingBox.Max.Y
                                ' The link box is merged only once, alongside the first usable
                                ' element, because it is a single fixed box.
                                If linkBox IsNot Nothing Then
                                    If linkBox.Min.X < newX31 Then
                                        newX31 = linkBox.Min.X
                                    End If
                                    If linkBox.Min.Y < newY31 Then
                                        newY31 = linkBox.Min.Y
                                    End If
                                    If linkBox.Max.X > newX32 Then
                                        newX32 = linkBox.Max.X
                                    End If
                                    If linkBox.Max.Y > newY32 Then
                                        newY32 = linkBox.Max.Y
                                    End If
                                End If
                                haveFirst = False
                            Else
                                If boundingBox.Max.X > newX32 Then
                                    newX32 = boundingBox.Max.X
                                End If
                                If boundingBox.Min.X < newX31 Then
                                    newX31 = boundingBox.Min.X
                                End If
                                If boundingBox.Max.Y > newY32 Then
                                    newY32 = boundingBox.Max.Y
                                End If
                                If boundingBox.Min.Y < newY31 Then
                                    newY31 = boundingBox.Min.Y
                                End If
                            End If
                        Next
                    End If

                Catch ex As Exception
                    ' An exception during the scan keeps whatever extents were gathered so far,
                    ' and the margin below is still added.
                    Dim exMessage As String = ""
                End Try

                ' Pads each side by 10 ft. For example, elements spanning X 0 to 50 give a box
                ' from -10 to 60.
                newX31 = newX31 - 10
                newX32 = newX32 + 10
                newY31 = newY31 - 10
                newY32 = newY32 + 10

            End If

            Using newTransaction As Transaction = New Transaction(doc, "Create view")
                ' One view is made per level. In any named mode with a known active level, only
                ' the level with the matching name is used. In the default mode, every level gets
                ' its own view, and each one overwrites the same-named view from an earlier run.
                For Each referenceElement As Element In referenceCollector
                    Dim referenceLevel As Level = TryCast(referenceElement, Level)
                    If (levelOnlyMode Or ceilingMode Or putItemsInBox Or putSelectedItemsInBox) And Not activeLevelName = "" Then
                        If Not referenceLevel.Name = activeLevelName Then
                            Continue For
                        End If
                    End If
                    ' Each iteration starts and commits its own transaction on the same
                    ' Transaction object, so every view is kept independently of the ones after
                    ' it.
                    newTransaction.Start()
                    view3d = View3D.CreateIsometric(doc, drawingType)

                    Dim restoreCropRegion As Boolean = False
                    ' camelement is the view's type, shared by all views of that type. That is why
                    ' any crop-region change to it is reverted before commit.
                    Dim camelement As Element = doc.GetElement(view3d.GetTypeId())

                    Dim typeId As ICollection(Of ElementId) = New List(Of ElementId)
                    typeId.Add(camelement.Id)

                    Dim checkOutNeeded As ICollection(Of ElementId)
                    Dim checkedOut As Boolean = False
                    Dim pb As Parameter

                    If doc.IsWorkshared() Then
                        Try
                            ' In a workshared model the type is changed only when the checkout
                            ' returns at least one id. A checkout exception is swallowed, and the
                            ' type is left alone.
                            checkOutNeeded = WorksharingUtils.CheckoutElements(doc, typeId)
                            If (checkOutNeeded.Count > 0) Then
                                checkedOut = True
                            Else

                            End If
                        Catch ex As Exception
                        End Try
                    Else
                        ' A non-workshared model needs no checkout, so the type can always be
                        ' edited.
                        checkedOut = True
                    End If

                    If checkedOut Then
                        pb = camelement.Parameter(BuiltInParameter.CAMERA_SHOW_CROP_REGION) 'short = 1 for true, 0 for false
                        If pb IsNot Nothing Then

                            ' If the 3D type shows the crop region, it is switched off and the
                            ' view is recreated, so the new view is made without it. restoreCropRegion
                            ' restores the type value to 1 before commit. pb is only read there
                            ' when restoreCropRegion is set.
                            If pb.AsInteger() = 1 Then
                                If Not pb.IsReadOnly Then
                                    'Let's try deleting this view camera type and redo

                                    restoreCropRegion = True
                                    pb.[Set](0)
                                    doc.Delete(view3d.Id)
                                    view3d = View3D.CreateIsometric(doc, drawingType)
                                End If
                            End If
                        End If

                    End If

                    Try
                        ' A view driven by a template can refuse this setting. In that case the
                        ' error is shown, and creation continues at the current detail level.
                        view3d.DetailLevel = ViewDetailLevel.Fine
                    Catch ex As Exception
                        MsgBox("Unable to set detail level.  Review your Type properties for 3D Views and make sure to uncheck 'New views are dependent on template'.", MsgBoxStyle.OkOnly, "Detail Level cannot be modified")
                    End Try

                    ' All views are collected so that an existing 3D view with the target name can
                    ' be removed first, because Revit view names must be unique.
                    Dim sectionBoxCollector As ElementSet = genFunctions.GetElementSetFromCategory(doc, BuiltInCategory.OST_Views)
                    Dim viewName As String
                    ' The name includes the current Revit user name. Each user therefore keeps one
                    ' custom box view, and one view per level for each of the two level modes.
                    If putItemsInBox Or putSelectedItemsInBox Then
                        viewName = "Custom_Section Box_" & uiapp.Application.Username.ToString()
                    ElseIf ceilingMode Then
                        viewName = referenceLevel.Name & "_RCP Section Box_" & uiapp.Application.Username.ToString()
                    Else
                        viewName = referenceLevel.Name & "_Section Box_" & uiapp.Application.Username.ToString()
                    End If
                    For Each boxElement As Element In sectionBoxCollector
                        Dim boxView = TryCast(boxElement, View3D)
                        If Not boxView Is Nothing Then
                            If boxView.Name = viewName Then
                                doc.Delete(boxElement.Id)
                                Exit For
                            End If
                        End If
                    Next

                    view3d.Name = viewName
                    newTransaction.SetName("Create view " & view3d.Name)

                    Dim newBox As BoundingBoxXYZ = New BoundingBoxXYZ
                    Dim lowerZ As Double = referenceLevel.ProjectElevation

                    If ceilingMode Then
                        ' In ceiling mode the box starts 7.5 ft above the level, so floor content
                        ' is cut away and the ceiling zone remains.
                        lowerZ = referenceLevel.ProjectElevation + 7.5
                    End If
                    If pickBox IsNot Nothing Then
                        newBox.Min = New XYZ(x31, y31, z32)
                    ElseIf putSelectedItemsInBox Then
                        newBox.Min = New XYZ(x31, y31, z32)
                    Else
                        newBox.Min = New XYZ(newX31, newY31, lowerZ)
                    End If

                    Dim upperZ As Double = 0
                    Dim upperLevel As Level = Nothing
                    Dim upperLevelHeight As Double = -1
                    For Each uplevelElement As Element In referenceCollector
                        Dim upLevelReference As Level = TryCast(uplevelElement, Level)
                        ' Finds the nearest level strictly above the reference. For example, with
                        ' the reference at 0 and levels at 10 and 20, upperLevel is the one at 10.
                        ' The -1 sentinel cannot clash with a real gap because only positive
                        ' differences are stored.
                        If upLevelReference.ProjectElevation > referenceLevel.ProjectElevation Then
                            If upperLevelHeight = -1 Then
                                upperLevel = upLevelReference
                                upperLevelHeight = upLevelReference.ProjectElevation - referenceLevel.ProjectElevation
                            Else
                                If upLevelReference.ProjectElevation - referenceLevel.ProjectElevation < upperLevelHeight Then
                                    upperLevel = upLevelReference
                                    upperLevelHeight = upLevelReference.ProjectElevation - referenceLevel.ProjectElevation
                                End If
                            End If
                        End If
                    Next

                    If upperLevel IsNot Nothing Then
                        upperZ = upperLevel.ProjectElevation
                    Else
                        ' With no level above, the top defaults to 12 ft over the reference level.
                        upperZ = referenceLevel.ProjectElevation + 12
                    End If

                    If (ceilingMode) Or levelOnlyMode Then
                        ' Level and ceiling modes stop half a foot below the next level, which
                        ' keeps the floor above out of the box.
                        upperZ = upperZ - 0.5
                    End If

                    If ceilingMode Then
                        ' Example: levels at 0 and 7 in ceiling mode give lowerZ=7.5 and
                        ' upperZ=6.5. Since 6.5 is below 7.5, upperZ becomes 10.5.
                        If upperZ < lowerZ Then
                            upperZ = lowerZ + 3
                        End If
                    End If

                    If pickBox IsNot Nothing Then
                        newBox.Max = New XYZ(x32, y32, z31)

                        Dim rightdir As XYZ = uidoc.ActiveView.RightDirection
                        Dim rotationangle As Double = Math.Atan2(rightdir.Y, rightdir.X)
                        ' Rotates the box about Z at boxPoint by the positive view angle,
                        ' reversing the earlier rotation of Max. The axis-aligned box built from
                        ' the sorted corners then lines up with the view's right direction.
                        Dim transformation As Transform = Transform.CreateRotationAtPoint(XYZ.BasisZ, rotationangle, boxPoint)
                        'Apply the transformation to the bounding box
                        newBox.Transform = newBox.Transform.Multiply(transformation)
                    ElseIf putSelectedItemsInBox Then
                        ' Selection boxes use the raw model-axis union with no rotation, so they
                        ' are aligned to the model axes rather than to a rotated view.
                        newBox.Max = New XYZ(x32, y32, z31)
                    Else
                        newBox.Max = New XYZ(newX32, newY32, upperZ)
                    End If

                    ' Every path reaches here with Min and Max set. Only the rectangle path also
                    ' carries a transform on the box.
                    view3d.SetSectionBox(newBox)

                    Try
                        If Not theUserPlane Is Nothing Then
                            Dim sp2 As SketchPlane
                            ' A new sketch plane is created for each view from the same cut-plane
                            ' definition. Failures are swallowed, and the view is kept without a
                            ' sketch plane.
                            sp2 = SketchPlane.Create(doc, theUserPlane)
                            view3d.SketchPlane = sp2

                            If showCutPlane Then
                                view3d.ShowActiveWorkPlane()
                            End If

                        End If
                    Catch ex As Exception
                        Dim eMessage As String = ""
                    End Try

                    Dim worksetCollector As FilteredWorksetCollector = New FilteredWorksetCollector(doc)
                    Dim displayWorkset As Workset
                    ' Every workset in the model is forced visible in the new view, whatever its
                    ' default visibility.
                    For Each displayWorkset In worksetCollector
                        view3d.SetWorksetVisibility(displayWorkset.Id, WorksetVisibility.Visible)

                    Next

                    Try
                        ' Discipline and display style are set together in one Try. A
                        ' template-controlled view reports once and keeps the values it already
                        ' has.
                        view3d.Discipline = ViewDiscipline.Coordination
                        view3d.DisplayStyle = DisplayStyle.ShadingWithEdges
                    Catch ex As Exception
                        MsgBox("Unable to set View properties.  Review your Type properties for 3D Views and make sure to uncheck 'New views are dependent on template'.", MsgBoxStyle.OkOnly, "View Properties cannot be modified")
                    End Try
                    Dim docCategories As Categories = doc.Settings.Categories

                    ' Each category is hidden in its own Try, so a missing or unhideable category
                    ' does not stop the others from being hidden.
                    Try
                        Dim viewCategory As Category = Nothing
                        viewCategory = docCategories.Item(BuiltInCategory.OST_VolumeOfInterest)
                        If Not viewCategory Is Nothing Then
                            view3d.SetCategoryHidden(viewCategory.Id, True)
                        End If
                    Catch exH As Exception
                    End Try

                    Try
                        Dim viewCategory As Category = Nothing
                        viewCategory = docCategories.Item(BuiltInCategory.OST_Topography)
                        If Not viewCategory Is Nothing Then
                            view3d.SetCategoryHidden(viewCategory.Id, True)
                        End If
                    Catch exH As Exception
                    End Try

                    Try
                        Dim viewCategory As Category = Nothing
                        viewCategory = docCategories.Item(BuiltInCategory.OST_Levels)
                        If Not viewCategory Is Nothing Then
                            view3d.SetCategoryHidden(viewCategory.Id, True)
                        End If
                    Catch exH As Exception
                    End Try

                    Try
                        Dim viewCategory As Category = Nothing
                        viewCategory = docCategories.Item(BuiltInCategory.OST_Grids)
                        If Not viewCategory Is Nothing Then
                            view3d.SetCategoryHidden(viewCategory.Id, True)
                        End If
                    Catch exH As Exception
                    End Try

                    If restoreCropRegion Then
                        ' Returns the 3D type's crop-region parameter to 1 inside the same
                        ' transaction that cleared it.
                        pb.[Set](1)

                    End If
                    newTransaction.Commit()
                    ' The view is activated after commit. When several levels are processed, the
                    ' view from the last level processed ends up active.
                    uidoc.ActiveView = view3d
                Next
            End Using

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        Return Result.Succeeded

    End Function
    ''' <summary>
    ''' Rotates PointToRotate counter-clockwise by Angle radians in the XY plane around BasePoint,
    ''' leaving Z unchanged. It works by translating to the base, applying the 2D rotation matrix
    ''' and translating back. For example, base (1,1,5), point (2,1,7) and angle π/2 give a relative
    ''' (1,0), rotated to (0,1), and the result is (1,2,7).
    ''' </summary>
    Private Function RotatePointAroundAnother(ByVal BasePoint As XYZ, ByVal PointToRotate As XYZ, ByVal Angle As Double) As XYZ
        Dim sin As Double = Math.Sin(Angle)
        Dim cos As Double = Math.Cos(Angle)

        'step1 move the PointToRotate in respect to the BasePoint
        PointToRotate = New XYZ(PointToRotate.X - BasePoint.X, _
                                PointToRotate.Y - BasePoint.Y, _
                                PointToRotate.Z)
        'step2 rotate the point using the rotation matrix
        PointToRotate = New XYZ(PointToRotate.X * cos - PointToRotate.Y * sin, _
                                PointToRotate.X * sin + PointToRotate.Y * cos, _
                                PointToRotate.Z)
        'step3 move the PointToRotate in respect to the BasePoint
        PointToRotate = New XYZ(PointToRotate.X + BasePoint.X, _
                                PointToRotate.Y + BasePoint.Y, _
                                PointToRotate.Z)
        Return PointToRotate

    End Function

End Class
