Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB

Partial Public Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form

    Private Function NewSketchPlanePassLine(ByVal mydoc As Document, ByVal passLine As Line) As SketchPlane
        '******************************* function NewSketchPlanePassLine
        'this function creates a new sketch plane passing through the specified line.
        'note that we will ensure that the sketch plane passes vertically through the line
        'this is because some designers and fabricators question whether lines which are put on a 
        'level-based sketch plane at some Z value will actually have the correct Z value that they intend
        Dim newSketchPlane As SketchPlane
        Dim sketchFrame As Frame
        Dim PlaneOfSketchPlane As Plane
        Dim NewYaxis As XYZ
        'get the endpoints of the line.
        Dim linearStart, linearEnd As XYZ
        ' Endpoint 0 is stored in linearEnd and becomes the frame origin.
        linearEnd = passLine.GetEndPoint(0)
        linearStart = passLine.GetEndPoint(1)
        ' Define a plane based on this
        sketchFrame = New Autodesk.Revit.DB.Frame()
        ' Set the Origin of the frame on the linearEnd point
        sketchFrame.Origin = linearEnd

        'if the line is not vertical, then determine the variability of its X and Y coordinates:
        If passLine.Direction.Z = 0.0 Then
            'If line Z is not changing, then use the global Z vector for the new Sketchplane's 
            'normal vector
            NewYaxis = XYZ.BasisZ
        Else
            'line Z is variable.  Determine the vertical plane through the line that will be parallel to one of the global coordinate
            'planes.  Then determine the normal vector of this vertical plane, and use that as the normal
            'vector for the sketchplane.
            If Math.Abs(linearEnd.X - linearStart.X) < 0.001 Then
                ' The line keeps a constant X, so it lies in a plane parallel to YZ. The plane
                ' normal is X, and the frame's X and Y bases are turned to global Y and global Z.
                NewYaxis = XYZ.BasisX
                sketchFrame.BasisX = XYZ.BasisY
                sketchFrame.BasisY = XYZ.BasisZ
            ElseIf Math.Abs(linearEnd.Y - linearStart.Y) < 0.001 Then
                ' The line keeps a constant Y, so it lies in a plane parallel to XZ. The plane
                ' normal is Y, and the frame's X and Y bases are turned to global Z and global X.
                NewYaxis = XYZ.BasisY
                sketchFrame.BasisX = XYZ.BasisZ
                sketchFrame.BasisY = XYZ.BasisX
            Else
                ' The line changes in both X and Y, so it lies in a vertical plane along its plan
                ' direction. The frame's X basis follows that direction, its Y basis is global Z,
                ' and the plane normal is their cross product.
                Dim planDirection As XYZ = New XYZ(linearEnd.X - linearStart.X, linearEnd.Y - linearStart.Y, 0).Normalize()
                sketchFrame.BasisX = planDirection
                sketchFrame.BasisY = XYZ.BasisZ
                NewYaxis = planDirection.CrossProduct(XYZ.BasisZ)
            End If
        End If
        'this check should never be true, but just to protect the program
        If NewYaxis Is Nothing Then
            ' Every branch above sets a normal, so this is not expected to be reached. If it is,
            ' the caller gets Nothing instead of a sketch plane.
            Return Nothing
        End If
        'set the Z basis of the frame as the plane's normal vector:
        sketchFrame.BasisZ = NewYaxis

        ' Create the plane
        PlaneOfSketchPlane = Plane.Create(sketchFrame)

        ' Create a new sketch plane from the plane
        newSketchPlane = SketchPlane.Create(mydoc, PlaneOfSketchPlane)
        ' SketchPlane.Create adds an element to mydoc, so the caller must already have a
        ' transaction open.
        Return newSketchPlane
    End Function

    Private Sub ButtonAddToCreate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAddToCreate.Click
        ' Entries use the form "Category::FamilyType", and an entry that is already listed is not
        ' added again.
        If Not ListBoxFamilyTypesToCreate.Items.Contains(ComboBoxCategory.Text & "::" & ComboBoxFamilyType.Text) Then
            ListBoxFamilyTypesToCreate.Items.Add(ComboBoxCategory.Text & "::" & ComboBoxFamilyType.Text)
        End If
        ' Assigning Nothing gives Color.Empty, which returns the button to its default colour.
        ButtonAddToCreate.BackColor = Nothing
    End Sub

    Private Sub DataGridViewLocations_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewLocations.CellContentClick

    End Sub
    Private Sub DataGridViewLocations_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DataGridViewLocations.DataError
        ' A value the grid cannot store is dropped here instead of being raised as an exception.
        e.ThrowException = False
    End Sub

    Private Sub DataGridViewLocations_CellEnter(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewLocations.CellEnter
        'this routine is called during startup, so don't go into edit mode until the form is finished initializing
        If Not FinishedInitializing Then
            Exit Sub
        End If
        ' Edit mode starts only for a single cell, not for a whole-row selection. BeginEdit(True)
        ' selects the cell's existing text.
        If DataGridViewLocations.SelectedRows.Count = 0 And DataGridViewLocations.SelectedCells.Count = 1 Then
            DataGridViewLocations.BeginEdit(True)
        End If
    End Sub

    Private Sub DataGridViewLocations_CellMouseDown(sender As Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridViewLocations.CellMouseDown
        selected = DataGridViewLocations.SelectedCells
    End Sub

    Private Sub DataGridViewLocations_CellMouseUp(sender As Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridViewLocations.CellMouseUp
        selected = DataGridViewLocations.SelectedCells
    End Sub

    Private Sub DataGridViewLocations_SelectionChanged(sender As Object, e As System.EventArgs) Handles DataGridViewLocations.SelectionChanged
        ' Selection changes made without a mouse button held, such as from the keyboard, are
        ' captured here. While a button is held the capture is left to the mouse handlers.
        If System.Windows.Forms.Control.MouseButtons = System.Windows.Forms.MouseButtons.None Then
            selected = DataGridViewLocations.SelectedCells
        End If
    End Sub

    Private Sub DataGridViewLocations_CellValueChanged(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewLocations.CellValueChanged
        'this routine is called during startup, so don't mark changed cells until the form is finished initializing
        If Not FinishedInitializing Then
            Exit Sub
        End If
        ' Red marks values the user changed after the grid was filled.
        Dim currentCell As System.Windows.Forms.DataGridViewCell = DataGridViewLocations.Rows(e.RowIndex).Cells(e.ColumnIndex)
        If currentCell IsNot Nothing Then
            currentCell.Style.ForeColor = System.Drawing.Color.Red
        End If
    End Sub

    Private Sub DataGridViewLocations_CurrentCellDirtyStateChanged(sender As Object, e As System.EventArgs) Handles DataGridViewLocations.CurrentCellDirtyStateChanged
        'If the user has highlighted more than 1 cell in the DataGridView and the check state
        'of the underlying cell is changed then reflect the changed value in all the selected 
        'cells.
        Dim grid As System.Windows.Forms.DataGridView
        Dim currentCell As System.Windows.Forms.DataGridViewCell
        Dim newValue As String
        Try
            ' selected is captured on mouse down, on mouse up and on selection changes made without
            ' a mouse button held. Until it is first captured it is Nothing, and the outer Catch then
            ' ends this handler without copying anything.
            If selected.Count > 1 Then
                grid = CType(sender, System.Windows.Forms.DataGridView)
                currentCell = grid.CurrentCell

                If Not (currentCell.RowIndex < 0) Then
                    ' A value is copied to the other cells only when the edited text differs from
                    ' the stored value. Otherwise newValue stays Nothing.
                    If grid.Rows(currentCell.RowIndex).Cells(currentCell.ColumnIndex).EditedFormattedValue IsNot Nothing And grid.Rows(currentCell.RowIndex).Cells(currentCell.ColumnIndex).EditedFormattedValue <> grid.Rows(currentCell.RowIndex).Cells(currentCell.ColumnIndex).Value Then
                        newValue = grid.Rows(currentCell.RowIndex).Cells(currentCell.ColumnIndex).EditedFormattedValue
                    End If

                    If newValue IsNot Nothing Then
                        For i As Integer = 0 To selected.Count - 1
                            Try
                                ' Read-only cells are skipped. A failure on one cell does not stop
                                ' the copy to the rest.
                                If Not grid.Rows(selected(i).RowIndex).Cells(selected(i).ColumnIndex).ReadOnly Then
                                    grid.Rows(selected(i).RowIndex).Cells(selected(i).ColumnIndex).Value = newValue
                                    grid.Rows(selected(i).RowIndex).Cells(selected(i).ColumnIndex).Style.ForeColor = System.Drawing.Color.Red
                                End If
                            Catch ex As Exception
                                Dim msg As String = ""
                            End Try
                        Next
                        ' This commits the current cell's edit so it matches the values just
                        ' written to the other selected cells.
                        DataGridViewLocations.CommitEdit(System.Windows.Forms.DataGridViewDataErrorContexts.Commit)
                    End If
                End If
            End If
        Catch ex As Exception
            Dim msg As String = ""
        End Try

    End Sub

    Private Sub DataGridViewLocations_RowHeaderMouseClick(sender As Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridViewLocations.RowHeaderMouseClick
        ' Committing any open edit before the row header takes focus keeps the typed value.
        DataGridViewLocations.EndEdit()
        DataGridViewLocations.Focus()
    End Sub


    ''' <summary>
    ''' Every run rebuilds from OriginalListOfLocationInformation. Offsets and angles are therefore
    ''' applied to the source points, not on top of a previous run.
    ''' </summary>
    Private Sub ButtonRecalcLocations_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonRecalcLocations.Click
        'recalculate ALL of the locations, starting from the OriginalListOfLocationUnformation
        ProgressBar1.Maximum = OriginalListOfLocationInformation.Count
        ProgressBar1.Value = 0
        ProgressBar1.Visible = True
        ExcelCancelButton.Visible = True
        HasCancelled = False

        Dim loopCounter As Integer = 0
        ' The output list is refilled only at the end of the offset loop below.
        ListOfLocationInformation.Clear()
        Dim locationInformationList As New List(Of LocationInformation)
        For Each locInfoItem In OriginalListOfLocationInformation
            locationInformationList.Add(locInfoItem)
        Next


        'setup parameters if using ray casting
        Dim DefaultThreeDViewMissing As Boolean = False
        Dim DefaultThreeDView As String = ""
        If Me.RadioButtonRayCast.Checked Then
            'set up some parameters for ray casting
            Dim mydoc As Document = Nothing
            Dim GeometryView As View3D = Nothing
            Dim geometryToUse As String = ComboBoxGeometryToUse.Text
            For Each doc As Document In MyApp.Application.Documents
                'find the document for geometry matching geometryToUse for ray casting
                If System.IO.Path.GetFileName(doc.PathName) = geometryToUse Then
                    mydoc = doc
                    'get the geometry view
                    Dim ElementCollector1 As New  _
                    FilteredElementCollector(doc)
                    'We want to collect all the Views that are defined in this doc as 3D Views
                    Dim Cat1 As New ElementCategoryFilter(BuiltInCategory.OST_Views)
                    Dim mycollection As System.Collections.Generic.ICollection(Of Element) =
                            ElementCollector1.WherePasses(Cat1).ToElements()
                    ' If no view name contains "{3D", GeometryView ends as the last non-template
                    ' 3D view the collector returned. Otherwise it is the first one whose name
                    ' contains "{3D".
                    For Each elem In mycollection
                        If TypeOf elem Is View3D Then
                            'look for a view named "{3D"
                            Dim candidateView As View3D = TryCast(elem, View3D)
                            If candidateView.IsTemplate = False Then
                                GeometryView = TryCast(elem, View3D)
                                If InStr(GeometryView.Name, "{3D") Then
                                    '"{3D" is in the string
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                    If GeometryView Is Nothing Then
                        MsgBox("Unable to find a 3D view in the file " & doc.PathName & ".  Create a default 3D view containing '{3D' in its name with all elements visible and try again.", MsgBoxStyle.OkOnly, "Default 3D view missing")
                        ' The dialog closes when the chosen model has no non-template 3D view to
                        ' cast rays against.
                        Me.Close()
                        Exit Sub
                    Else
                        DefaultThreeDView = GeometryView.Name
                        ' InStr returns 0 when "{3D" is absent. That case means the fallback view
                        ' from the loop above was used, and the flag switches the final message to
                        ' the modal warning.
                        If InStr(GeometryView.Name, "{3D") < 1 Then
                            DefaultThreeDViewMissing = True
                        End If
                    End If
                    Exit For
                End If
            Next

            '****************Here we have two large steps: First, we fire rays to find a default locaiton for each device 
            'location we will create.  Then, for each device location, we calculate the rest of the location information
            'such as angles, inserts, and the type of device the location should be.
            '***************************************

            Me.FinishedLabel.Text = "Step 1 of 2: Calculating Rays for " & locationInformationList.Count & " source locations"
            Me.FinishedLabel.Visible = True
            Me.FinishedLabel.Refresh()

            'Create array of XYZ coordinates for the directions with max length of 6 (one digit for each cardinal direction)
            Dim YPos As XYZ = XYZ.BasisY
            Dim YNeg As XYZ = -XYZ.BasisY
            Dim XNeg As XYZ = -XYZ.BasisX
            Dim XPos As XYZ = XYZ.BasisX

            ' The array is always one slot longer than the directions stored so far, so ArrayIndex
            ' points at an empty slot. For example, with Up and Left checked, ArrayIndex ends at 2
            ' and the array holds 3 slots before the trim. The order is +Y, -Y, -X, +X, -Z, +Z.
            Dim DirectionArray(0) As XYZ
            Dim ArrayIndex As Integer = 0

            If Me.UpCheckBox.Checked = True Then
                DirectionArray(ArrayIndex) = YPos
                ArrayIndex = ArrayIndex + 1
                ReDim Preserve DirectionArray(ArrayIndex)
            End If

            If Me.DownCheckBox.Checked = True Then
                DirectionArray(ArrayIndex) = YNeg
                ArrayIndex = ArrayIndex + 1
                ReDim Preserve DirectionArray(ArrayIndex)
            End If

            If Me.LeftCheckBox.Checked = True Then
                DirectionArray(ArrayIndex) = XNeg
                ArrayIndex = ArrayIndex + 1
                ReDim Preserve DirectionArray(ArrayIndex)
            End If

            If Me.RightCheckBox.Checked = True Then
                DirectionArray(ArrayIndex) = XPos
                ArrayIndex = ArrayIndex + 1
                ReDim Preserve DirectionArray(ArrayIndex)
            End If

            If Me.Z_DnCheckBox.Checked = True Then
                DirectionArray(ArrayIndex) = -XYZ.BasisZ
                ArrayIndex = ArrayIndex + 1
                ReDim Preserve DirectionArray(ArrayIndex)
            End If

            If Me.Z_UpCheckBox.Checked = True Then
                DirectionArray(ArrayIndex) = XYZ.BasisZ
                ArrayIndex = ArrayIndex + 1
                ReDim Preserve DirectionArray(ArrayIndex)
            End If

            'redim the array with the proper size
            ReDim Preserve DirectionArray(ArrayIndex - 1)

            'We are doing ray casting... Here we have two choices:  either use the direction, or the    
            'closest wall flag.
            '
            'For “direction”, we pass a direction array of valid global vectors of x,y, z cardinal directions.
            '
            'For closest wall flag, the same directional array is passed; however, only the vector with shortest intersection will be returned.


            Dim PnRayPairArray() As PointRayPair
            If Me.RadioButtonDirection.Checked = True Or Me.RadioButtonClosestWall.Checked = True Then
                'Get ray sources for DirectionXfm
                PnRayPairArray = GetDirectionRays(locationInformationList, DirectionArray, mydoc)

            Else
                'Get ray sources for Perimeter
                'Pass directional info, mydoc, view
                'Pass micro adjustments for both distance from corner and minimum distance from another device
                'Get parameters for min distance from corners and min distance from other devices
                If TextBoxMinDistanceFromCorners.Text = "" Then
                    ' Blank spacing and corner distances default to 0 before conversion to feet.
                    TextBoxMinDistanceFromCorners.Text = "0"
                End If
                If TextBoxDeviceSpacing.Text = "" Then
                    TextBoxDeviceSpacing.Text = "0"
                End If

                Dim perimeterSpacing = CDbl(TextBoxDeviceSpacing.Text)
                Dim distanceFromCorner = CDbl(TextBoxMinDistanceFromCorners.Text)

                'convert from other units to feet
                perimeterSpacing = ConvertOtherUnitsToFeet(perimeterSpacing, ComboBoxIntervalUnits.Text)
                distanceFromCorner = ConvertOtherUnitsToFeet(distanceFromCorner, ComboBoxFromCornerUnits.Text)

                'this code only applies to getting perimeter rays
                PnRayPairArray = GetPerimeterRays(locationInformationList, mydoc, GeometryView, perimeterSpacing, 2, 2, distanceFromCorner)
            End If


            'set the progress bar maximum to the number of PnRayPairs created
            ProgressBar1.Value = 0
            ' The ray count can differ from the source count, so the progress bar is rescaled for
            ' step 2.
            ProgressBar1.Maximum = PnRayPairArray.Length
            FinishedLabel.Text = "Step 2 of 2: Setting Location Information based on " & PnRayPairArray.Length & " Rays"
            FinishedLabel.Refresh()

            Dim NewLocationInformationList As New List(Of LocationInformation)
            locationInformationList.Clear()

            ExcelCancelButton.Visible = True
            HasCancelled = False

            For Each PnRayPair In PnRayPairArray
                ' After a cancel, the locations gathered so far still go on to the offset step and
                ' into the grid.
                If HasCancelled Then
                    MsgBox("User Cancelled.", MsgBoxStyle.OkOnly, "User Cancelled")
                    HasCancelled = False
                    ProgressBar1.Visible = False
                    ExcelCancelButton.Visible = False
                    ProgressBar1.Value = 0
                    Me.Refresh()
                    Exit For
                Else
                    ProgressBar1.Value += 1
                    ProgressBar1.Refresh()
                    If ProgressBar1.Value Mod 10 = 0 Then
                        ' DoEvents every 10 rays lets the cancel click be handled while this loop
                        ' runs. Without it HasCancelled could not change until the loop ended.
                        Application.DoEvents()
                    End If
                End If

                'for each xyz and ray ray pair, locate the location
                'form the location information based on xyz family type, etc.

                Dim LocationInfo = GetLocationInfoAtAtRayTrace(PnRayPair, mydoc, GeometryView)

                If Me.RadioButtonClosestWall.Checked Then
                End If
                ' Rays that produced no start point are dropped, so the result can hold fewer
                ' locations than there were rays.
                If Not LocationInfo.StartPoint Is Nothing Then
                    locationInformationList.Add(LocationInfo)
                End If
            Next
            ExcelCancelButton.Visible = False

            If Me.RadioButtonClosestWall.Checked Then
            End If
            Me.FinishedLabel.Text = "Finished!"

            Me.FinishedLabel.Visible = False
        End If





        '****************************
        'apply offets and if relative, and angle offset
        Dim dvector = New XYZ(0, 0, 0)
        Dim LocationOffset = New XYZ(0, 0, 0)
        Try
            ' Blank boxes are written back as "0", so the user sees the value that was used.
            If TextBoxXOffset.Text = "" Then
                TextBoxXOffset.Text = "0"
            End If
            If TextBoxYOffset.Text = "" Then
                TextBoxYOffset.Text = "0"
            End If
            If TextBoxZOffset.Text = "" Then
                TextBoxZOffset.Text = "0"
            End If
            Dim xoff = CDbl(TextBoxXOffset.Text)
            xoff = ConvertOtherUnitsToFeet(xoff, ComboBoxOffsetUnits.Text)
            Dim yoff = CDbl(TextBoxYOffset.Text)
            yoff = ConvertOtherUnitsToFeet(yoff, ComboBoxOffsetUnits.Text)
            Dim zoff = CDbl(TextBoxZOffset.Text)
            zoff = ConvertOtherUnitsToFeet(zoff, ComboBoxOffsetUnits.Text)

            LocationOffset = New XYZ(xoff, yoff, zoff)
        Catch ex As Exception
            ' LocationOffset is assigned only after all three values convert, so any failure
            ' leaves it at (0, 0, 0) for every location.
            MsgBox("Invalid offset inputs.  Offset will be skipped", MsgBoxStyle.OkOnly, "Invalid Offset Input")
        End Try
        For Each insposition In locationInformationList

            loopCounter += 1
            ' Maximum is either the source count or the ray count. Each ray adds at most one
            ' location, so loopCounter never exceeds Maximum.
            ProgressBar1.Value = loopCounter
            If loopCounter Mod 50 = 0 Then
                ProgressBar1.Refresh()
                Application.DoEvents()
            End If
            ' Locations already processed stay in ListOfLocationInformation. The remaining ones
            ' are dropped from the grid.
            If HasCancelled Then
                MsgBox("User Cancelled.", MsgBoxStyle.OkOnly, "User Cancelled")
                HasCancelled = False
                ProgressBar1.Visible = False
                ExcelCancelButton.Visible = False
                ProgressBar1.Value = 0
                Me.Refresh()
                Exit For
            End If

            '***************************
            'ALL THE CODE FROM HERE DOWN IS FOR POST LOCATION ADJUSTMENTS (offset and angle)
            '***************************

            Dim newLocationOffset As XYZ = LocationOffset

            'set the ACTUAL dvector based on relative check box
            If Not newLocationOffset Is Nothing Then
                If Me.CheckBoxRelativeOffset.Checked Then
                    'Alter location offset based on rotation angle
                    'Case where insertion is offset in relative mode:

                    '1. First, consider angle offset, if any
                    'bring angle offset into calculations:  This has to happen first.
                    Try
                        ' In relative mode the angle offset is added to the existing rotation.
                        ' This must happen before the offset vector is rotated below, because that
                        ' rotation reads the updated value. Non-numeric text is swallowed and the
                        ' rotation is left unchanged.
                        If Not Me.TextBoxAngleOffset.Text = "" And Not CDbl(TextBoxAngleOffset.Text) = 0 Then
                            'alter the rotation of the door to include the offset angle.
                            insposition.Rotation = insposition.Rotation + CDbl(TextBoxAngleOffset.Text)
                        End If
                    Catch ex As Exception

                    End Try

                    'set the angle for rotating the dvector:
                    Dim angleCos = insposition.Rotation - 90
                    'Convert angle into radians
                    angleCos = angleCos * Math.PI / 180

                    ' Rotation is in degrees, and 90 leaves the offset unturned, so the offset is
                    ' rotated by (Rotation - 90) degrees about the origin. offsetOrigin is zero,
                    ' so its terms add nothing. For example, Rotation 180 with offset (1, 0, 0)
                    ' gives 90 degrees, and Xprime = cos90*1 - sin90*0 = 0 and Yprime = sin90*1 +
                    ' cos90*0 = 1, so the result is (0, 1, 0). Z is never rotated.
                    Dim offsetOrigin As New XYZ(0, 0, 0)

                    'Alter X and Y component based on vector:
                    'rotate the dvector about the offset origin by the location's rotation
                    Dim Xprime = (System.Math.Cos(angleCos)) * (newLocationOffset.X - offsetOrigin.X) - (System.Math.Sin(angleCos)) * (newLocationOffset.Y - offsetOrigin.Y) + offsetOrigin.X
                    Dim Yprime = (System.Math.Sin(angleCos)) * (newLocationOffset.X - offsetOrigin.X) + (System.Math.Cos(angleCos)) * (newLocationOffset.Y - offsetOrigin.Y) + offsetOrigin.Y


                    'Create new vector based on new XYZ and current Z component
                    dvector = New XYZ(Xprime, Yprime, newLocationOffset.Z)

                Else
                    'if Me.CheckBoxRelativeOffset.Checked = False

                    'alter the rotation of the door to include the offset angle.
                    Try
                        If Not Me.TextBoxAngleOffset.Text = "" Then
                            ' In absolute mode the text replaces the rotation instead of adding to
                            ' it, and it is converted implicitly. A conversion failure leaves the
                            ' rotation unchanged.
                            insposition.Rotation = Me.TextBoxAngleOffset.Text
                        End If
                    Catch ex As Exception

                    End Try

                    dvector = newLocationOffset
                End If

                'change the startpoint of the location information
                insposition.StartPoint = insposition.StartPoint + dvector
                'change the endpoint of the location information
                If Not insposition.EndPoint Is Nothing Then
                    ' EndPoint is optional. When present it moves by the same vector, which keeps
                    ' the segment's length and direction.
                    insposition.EndPoint = insposition.EndPoint + dvector
                End If
            End If
            ' Every location is added here, including those where no offset could be applied.
            ListOfLocationInformation.Add(insposition)
        Next

        ExcelCancelButton.Visible = False
        ProgressBar1.Visible = False
        ProgressBar1.Value = 0
        Me.Refresh()

        FillLocationDataGridFromListOfLocations()

        ButtonRecalcLocations.BackColor = Nothing

        If RadioButtonRayCast.Checked Then
            If DefaultThreeDViewMissing Then
                Dim FinishedMessage As String = "Finished calculating locations based on ray cast options selected." & vbNewLine & vbNewLine & UCase("NOTE: Unable to find default 3D view with '{3D' in the name.") & vbNewLine & UCase("USED 3D VIEW '") & DefaultThreeDView & "'." & vbNewLine & vbNewLine & UCase("If the locations were not calculated as expected, create a new default 3D view in the selected geometry model with all elements visible.")
                MsgBox(FinishedMessage, MsgBoxStyle.OkOnly, "Finished With Note")
            Else
                Dim FinishedMessage As String = "Finished calculating locations based on ray cast options selected." & vbNewLine & vbNewLine & "Used 3D view named '" & DefaultThreeDView & "' for ray casting." & vbNewLine & vbNewLine & UCase("If the locations were not calculated as expected, create a new default 3D view in the selected geometry model with all elements visible.")
                ' Show keeps the message modeless, so the user can keep working while it is open.
                Dim myModelessMsg As New ModelessMessage(FinishedMessage, "Finished Calculating Locations", 0.75, 4)
                myModelessMsg.StartPosition = System.Windows.Forms.FormStartPosition.Manual
                Try
                    ' This places the message in the lower-right corner of the working area of the
                    ' screen holding the form. If that fails, it is still shown at its manual
                    ' start position.
                    Dim rectWorkingArea As System.Drawing.Rectangle = System.Windows.Forms.Screen.GetWorkingArea(myModelessMsg)
                    myModelessMsg.Location = New System.Drawing.Point(rectWorkingArea.Right - myModelessMsg.Size.Width, rectWorkingArea.Bottom - myModelessMsg.Size.Height)
                Catch ex As Exception
                    Dim msg As String = ex.Message

                End Try

                myModelessMsg.Show()
            End If

        End If

    End Sub
End Class
