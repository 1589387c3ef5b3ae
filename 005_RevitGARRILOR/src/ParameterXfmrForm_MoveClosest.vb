' Implements event handlers for the parameter transfer form's selection, video, 3D-view and
' move-to-closest controls, working on form-level state such as ElementsToModifyList, MyDoc and
' several flags. The main routine, ButtonMoveClosest_Click, gathers elements of a chosen category
' from a chosen document. Inside one transaction, it moves each selected element onto the chosen
' axes of its nearest match. The other handlers adjust combo boxes, do type-ahead search in the
' category list, flash the video button, and open videos or 3D views.
Imports System.Diagnostics

Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System.Windows.Forms

Partial Public Class ParameterXfmrForm

    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Time of the previous key press in CategoryListBox. It starts at DateTime's default minimum
    ''' value, so the first press always clears the search prefix.
    ''' </summary>
    Private _lastKeyPress As DateTime
    ''' <summary>
    ''' Prefix typed so far for the category list search; a pause of 1.5 seconds or more clears it.
    ''' </summary>
    Private _searchString As String

    ''' <summary>
    ''' Collapses the drop-down on each key press, so typing goes into the box without the list
    ''' staying open.
    ''' </summary>
    Private Sub ComboBoxTransferFromParameter_KeyDown(sender As Object, e As KeyEventArgs) Handles ComboBoxTransferFromParameter.KeyDown
        ComboBoxTransferFromParameter.DroppedDown = False
    End Sub

    Private Sub ComboBoxTransfer2Parameter_KeyDown(sender As Object, e As KeyEventArgs) Handles ComboBoxTransfer2Parameter.KeyDown
        ComboBoxTransfer2Parameter.DroppedDown = False
    End Sub

    ''' <summary>
    ''' Picks one of two videos to open, depending on the user's domain name. Any failure to launch
    ''' the browser is reported in a message box instead of raised.
    ''' </summary>
    Private Sub WatchVideoButton_Click(sender As Object, e As EventArgs) Handles WatchVideoButton.Click
        Try
            If (Environment.UserDomainName.ToUpper.Contains("GARNETRA") Or Environment.UserDomainName.ToUpper = "TT") = False Then
                Process.Start("https://www.youtube.com/watch?v=w6Icv5F-bIw&list=UUhjE1VN4k4gjyJ5-LXw6SQA")
            Else
                Process.Start("https://youtu.be/9SMWSRqrzBw?t=239")
            End If
        Catch ex As Exception
            MsgBox("Unable to open video.  Please go to www.addin-tools.example and click on the video link.", , "Web error")
        End Try
    End Sub

    ''' <summary>
    ''' The timer is stopped first. The first tick turns the text orange and restarts the timer; the
    ''' next tick turns it blue and leaves the timer stopped, so the button changes colour once and
    ''' then settles.
    ''' </summary>
    Private Sub ButtonColorTimer_Tick(sender As Object, e As EventArgs) Handles ButtonColorTimer.Tick
        ButtonColorTimer.Stop()
        If HasChangedColor = False Then
            HasChangedColor = True
            WatchVideoButton.ForeColor = System.Drawing.Color.Orange
            ButtonColorTimer.Start()
        Else
            WatchVideoButton.ForeColor = System.Drawing.Color.Blue
        End If
    End Sub

    Private Sub ButtonCoordintateIn3D_Click(sender As Object, e As EventArgs) Handles ButtonCoordintateIn3D.Click
        ' Clears any highlight colour so the button goes back to its normal visual style.
        ButtonCoordintateIn3D.BackColor = System.Drawing.Color.Empty
        ButtonCoordintateIn3D.UseVisualStyleBackColor = True
        If ElementsToModifyList.Count = 0 Then
            MsgBox("Select or filter for elements before creating a 3D view.", , "No Elements Selected")
        Else
            CoordinateIn3DView(Nothing)
            ' While FinishedInitializing is False, the call only sets the flag and shows no
            ' message. A message appears only once the flag is already True.
            If FinishedInitializing = False Then
                FinishedInitializing = True
            Else
                Dim MyDoneDialog As New ModelessMessage("Finished creating 3D view(s)." & vbCrLf & vbCrLf & "Check the Project Browser for newly created view(s).", "Finished Creating 3D View(s)", 0.75, 4)
                MyDoneDialog.StartPosition = FormStartPosition.Manual
                Try
                    ' Places the message at the bottom-right corner of the working area.
                    ' Positioning errors are swallowed so the message still appears.
                    Dim r = Screen.GetWorkingArea(MyDoneDialog)
                    MyDoneDialog.Location = New System.Drawing.Point(r.Right - MyDoneDialog.Size.Width, r.Bottom - MyDoneDialog.Size.Height)
                Catch ex As Exception
                    Dim a = ex.Message
                End Try
                Call MyDoneDialog.Show()
            End If
        End If
    End Sub
    Private Sub CheckBoxUseElementTypes_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxUseElementTypes.CheckedChanged
        ' Ignores changes that happen before the form has finished initializing, so the list is
        ' not rebuilt during setup.
        If FinishedInitializing = False Then
            Exit Sub
        Else
        End If
        RefreshItemList()
    End Sub

    Private Sub ButtonMoveClosest_Click(sender As Object, e As EventArgs) Handles ButtonMoveClosest.Click
        Dim MyDestDoc2 As Document
        ' The "<Current Model>" entry means the search uses the active document; any other entry
        ' is looked up by name.
        If ComboBoxMoveClosestModel.Text = "<Current Model>" Then
            MyDestDoc2 = MyDoc
        Else
            MyDestDoc2 = GetDocumentFromDocumentName(ComboBoxMoveClosestModel.Text)
        End If
        ' Each document's link transform goes to the location lookup, both for the elements being
        ' moved and for the candidate targets.
        Dim MyOrg = GetLinkTransform(MyDoc)
        Dim MyDest = GetLinkTransform(MyDestDoc2)
        Dim MyCategory = GetCategoryFromString(ComboBoxMoveClosestCategory.Text)
        Dim DestElements As ICollection(Of Element)
        ' DestElements stays unset when no category matches the text. The check below then stops
        ' the routine before any transaction starts.
        If MyCategory Is Nothing = False Then
            Try
                Dim collector As FilteredElementCollector = New FilteredElementCollector(MyDestDoc2)
                Dim filter As New ElementCategoryFilter(MyCategory.Id)
                DestElements = collector.WherePasses(filter).WhereElementIsNotElementType().ToElements()
            Catch ex As Exception
                Dim a = ""
                MsgBox("Unable to collect elements of the selected category: " & ex.Message, , "Collection Error")
                Exit Sub
            End Try
        End If

        If ElementsToModifyList.Count <= 0 Then
            MsgBox("Please select or filter for Elements first.", , "No Elements Selected or Filtered.")
            Exit Sub
        End If
        If DestElements Is Nothing OrElse DestElements.Count <= 0 Then
            MsgBox("No elements of the selected category were found in the selected document.", , "No Destination Elements Found.")
            Exit Sub
        End If

        ' Every move in one run shares this transaction. A failure rolls back all of them, and a
        ' cancel still commits the moves already made.
        Dim MyTrans As New Autodesk.Revit.DB.Transaction(MyDoc, "Parameter Transformer: Move to Closest")
        MyTrans.Start()
        Try
        Dim TempMaxDistance As Double
        ' An empty distance box means there is no limit, and the nearest candidate at any distance
        ' is chosen.
        If TextBoxMoveClosestDistance.Text = "" Then
            TempMaxDistance = 0
        Else
            TempMaxDistance = CDbl(TextBoxMoveClosestDistance.Text)
        End If

        ProgressBar1.Maximum = ElementsToModifyList.Count
        ProgressBar1.Value = 0
        ProgressBar1.Visible = True
        ExcelCancelButton.Visible = True
        HasCancelled = False
        Dim ProgressCount As Integer
        ProgressCount = 0
        For Each Elem In ElementsToModifyList
            If HasCancelled = True Then
                MsgBox("User Cancelled.", , "User Cancelled")
                HasCancelled = False
                ProgressBar1.Visible = False
                ExcelCancelButton.Visible = False
                ProgressBar1.Value = 0
                Me.Refresh()
                Exit For
            End If
            'increment progress bar
            ProgressCount = ProgressCount + 1
            ProgressBar1.Value = ProgressCount
            ProgressBar1.Refresh()
            ' DoEvents lets the form handle clicks, such as the cancel button, between elements.
            ' HasCancelled is checked at the top of each pass.
            System.Windows.Forms.Application.DoEvents()

            Dim MyPt1 = GetLocationInfoFromElement(MyDoc, Elem, Elem.Document, MyOrg, False)

            Dim MyPoint1 = MyPt1.StartPoint
            ' Elements without a start point are skipped and left in place.
            If MyPoint1 Is Nothing Then
                Continue For
            Else
            End If
            Dim ElemToMove As Element = Nothing
            Dim TempDest As XYZ = Nothing
            ' -1.0 marks "no candidate yet", so the first valid distance is always accepted.
            Dim MinDistance As Double = -1.0
            For Each Elem2 In DestElements
                Dim MyPt2 = GetLocationInfoFromElement(MyDoc, Elem2, Elem2.Document, MyDest, False)
                Dim MyPoint2 = MyPt2.StartPoint
                If MyPoint2 Is Nothing Then
                    Continue For
                Else
                End If
                Dim TempDistance As Double = -1.0
                TempDistance = MyPoint1.DistanceTo(MyPoint2)
                If TextBoxMoveClosestDistance.Text = "" Then
                    If MinDistance = -1.0 Or TempDistance < MinDistance Then
                        MinDistance = TempDistance
                        ElemToMove = Elem2
                        TempDest = MyPoint2
                    End If
                Else
                    ' Converts the limit from the chosen unit to feet before comparing it with
                    ' distances. Only candidates strictly closer than the limit count. If none
                    ' qualify, the element is not moved.
                    Dim MaxDistanceInFeet As Double = ConvertOtherUnitsToFeet(TempMaxDistance, ComboBoxMoveClosestUnits.Text)
                    If TempDistance < MaxDistanceInFeet Then
                        If MinDistance = -1.0 Or TempDistance < MinDistance Then
                            MinDistance = TempDistance
                            ElemToMove = Elem2
                            TempDest = MyPoint2
                        End If
                    End If
                End If
            Next
            If ElemToMove Is Nothing Then
                Continue For
            Else
            End If
            Dim CurPt As XYZ = MyPoint1
            ' Only the checked axes take the target's coordinate. For example, current (1,2,3),
            ' target (4,5,6), with X and Z checked, gives (4,2,6).
            Dim NewPt As XYZ = CurPt

            If CheckBoxMoveClosestX.Checked = True Then
                NewPt = New XYZ(TempDest.X, NewPt.Y, NewPt.Z)
            Else
            End If
            If CheckBoxMoveClosestY.Checked = True Then
                NewPt = New XYZ(NewPt.X, TempDest.Y, NewPt.Z)
            Else
            End If
            If CheckBoxMoveClosestZ.Checked = True Then
                NewPt = New XYZ(NewPt.X, NewPt.Y, TempDest.Z)
            Else
            End If
            Call MoveAtoB(MyDoc, Elem, CurPt, NewPt)
        Next
        Catch ex As Exception
            ' Rolls back only if the transaction is still open, then hides the progress controls
            ' before reporting the error.
            If MyTrans.GetStatus() = TransactionStatus.Started Then
                MyTrans.RollBack()
            End If
            MyTrans.Dispose()
            ProgressBar1.Visible = False
            ProgressBar1.Value = 0
            ExcelCancelButton.Visible = False
            MsgBox("Unable to move elements: " & ex.Message, , "Move Error")
            Exit Sub
        End Try
        ProgressBar1.Visible = False
        ExcelCancelButton.Visible = False
        ProgressBar1.Value = 0
        ' The commit runs after the progress controls are hidden. A cancelled run also reaches
        ' this point, so the earlier moves are kept.
        MyTrans.Commit()
        Dim MyString As String = "Done moving elements.  Verify new element locations in a plan view."

        Dim MyDialogDone As New ModelessMessage(MyString, "Done Moving Elements", 0.8, 4)

        MyDialogDone.StartPosition = FormStartPosition.Manual
        Try
            Dim rDone = Screen.GetWorkingArea(MyDialogDone)
            MyDialogDone.Location = New System.Drawing.Point(rDone.Right - MyDialogDone.Size.Width, rDone.Bottom - MyDialogDone.Size.Height)
        Catch ex As Exception
            Dim a = ex.Message
        End Try
        Call MyDialogDone.Show()

    End Sub

    Private Sub CategoryListBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles CategoryListBox.KeyPress
        Dim keyPressTime As DateTime = DateTime.Now
        Dim diff = keyPressTime - _lastKeyPress

        ' Clears the current selection so only the matched item is selected in the multi-select
        ' list.
        CategoryListBox.SelectedItems.Clear()
        If diff.TotalSeconds >= 1.5 Then
            _searchString = String.Empty
        End If

        _searchString &= Char.ToLower(e.KeyChar)

        ' Finds the first item whose lower-cased text starts with the typed prefix. For example,
        ' typing "d" then "o" within 1.5 seconds searches for "do".
        Dim matchedItem = CategoryListBox.Items.Cast(Of Object)().Select(Function(t) t.ToString()).Where(Function(item) item.ToLower().StartsWith(_searchString)).FirstOrDefault()

        If Not String.IsNullOrEmpty(matchedItem) Then
            CategoryListBox.SelectedItem = matchedItem
        End If
        _lastKeyPress = keyPressTime

        ' Marks the key as handled, so the list box's built-in single-letter jump does not
        ' override the prefix match.
        e.[Handled] = True

    End Sub

    Private Sub ComboBoxMoveClosestCategory_KeyDown(sender As Object, e As KeyEventArgs) Handles ComboBoxMoveClosestCategory.KeyDown
        ComboBoxMoveClosestCategory.DroppedDown = False
    End Sub

End Class
