' Handles events on the project setup form that connect the current Revit model to one linked
' model picked by file name. Choosing a link in LinkedModelComboBox reads that link type's
' room-bounding flag into IsRoomBoundingComboBox and refreshes the linked scope box, view and
' sheet lists. Changing the flag writes it back to the link type. The DoneInitializing flag gates
' several handlers so that values set by code during setup do not cause Revit writes. Other
' handlers copy scope boxes, title blocks, project information and match lines from the link, set
' the project base point angle, rename scope boxes, fill several grid cells at once, and hand
' control to Revit's scope box command.
Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Events
Imports System.ComponentModel


Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

    'Routine variables


#Region "Link Options from Lists"

    ''' <summary>
    ''' Writes the room-bounding parameter of the link type for the model chosen in
    ''' LinkedModelComboBox. A link type qualifies when its name starts with the title of an open
    ''' document whose file name matches the combo text, ignoring case. Each qualifying link type
    ''' gets its own transaction.
    ''' </summary>
    Private Sub IsRoomBoundingComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles IsRoomBoundingComboBox.SelectedIndexChanged

        ' Until DoneInitializing is True, changes to this combo come from form setup, so nothing
        ' is written to the model.
        If DoneInitializing = True Then
            Dim CopiedElements As DocumentSet = New DocumentSet

            Dim linkTypeCollector As Autodesk.Revit.DB.FilteredElementCollector
            linkTypeCollector = New FilteredElementCollector(MyDoc)
            Dim linkTypes As IList(Of Element) = linkTypeCollector.OfCategory(BuiltInCategory.OST_RvtLinks).OfClass(GetType(RevitLinkType)).ToElements()
            For Each element As Element In linkTypes
                ' An exception on one link type is caught here, so the loop still goes on to the
                ' remaining link types.
                Try
                    Dim ril As RevitLinkType = TryCast(element, RevitLinkType)
                    For Each subDoc As Document In MyApp.Application.Documents
                        If element.Name.StartsWith(subDoc.Title) Then
                            If System.IO.Path.GetFileName(subDoc.PathName).ToLower = LinkedModelComboBox.Text.ToLower Then
                                Dim par = element.Parameter(BuiltInParameter.WALL_ATTR_ROOM_BOUNDING)
                                Dim t As Autodesk.Revit.DB.Transaction = New Autodesk.Revit.DB.Transaction(MyDoc, "Set Room Bounding")
                                t.Start()
                                ' Only the exact text "True" stores 1. Any other text, including
                                ' an empty one, stores 0.
                                If IsRoomBoundingComboBox.Text = "True" Then
                                    par.Set(1)
                                Else
                                    par.Set(0)
                                End If
                                t.Commit()
                                ' This leaves only the loop over open documents. The outer loop
                                ' still checks every other link type, so several matching types
                                ' would each be set.
                                Exit For
                            End If
                        End If
                    Next
                Catch exp As Exception
                    Dim b As String = ""
                End Try
            Next

        End If
    End Sub
    ''' <summary>
    ''' Finds the chosen link's type the same way as the room-bounding handler, but reads the
    ''' parameter into IsRoomBoundingComboBox instead of writing it. It then rebuilds the lists that
    ''' depend on the linked model.
    ''' </summary>
    Private Sub LinkedModelComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LinkedModelComboBox.SelectedIndexChanged
        If DoneInitializing = True Then

            ' DoneInitializing is cleared while the checkbox is unchecked, so handlers that test
            ' this flag skip their work for this programmatic change. The flag is then restored.
            DoneInitializing = False
            CheckBoxUseCurrentModelForLink.Checked = False
            DoneInitializing = True
            Dim CopiedElements As DocumentSet = New DocumentSet

            Dim linkTypeCollector As Autodesk.Revit.DB.FilteredElementCollector
            linkTypeCollector = New FilteredElementCollector(MyDoc)
            Dim linkTypes As IList(Of Element) = linkTypeCollector.OfCategory(BuiltInCategory.OST_RvtLinks).OfClass(GetType(RevitLinkType)).ToElements()
            For Each element As Element In linkTypes
                Try
                    Dim ril As RevitLinkType = TryCast(element, RevitLinkType)
                    For Each subDoc As Document In MyApp.Application.Documents
                        If element.Name.StartsWith(subDoc.Title) Then
                            If System.IO.Path.GetFileName(subDoc.PathName).ToLower = LinkedModelComboBox.Text.ToLower Then
                                Dim par = element.Parameter(BuiltInParameter.WALL_ATTR_ROOM_BOUNDING)
                                ' A stored value of 1 shows "True". Any other value, such as 0,
                                ' shows "False".
                                If par.AsInteger = 1 Then
                                    IsRoomBoundingComboBox.Text = "True"
                                Else
                                    IsRoomBoundingComboBox.Text = "False"
                                End If
                                Exit For
                            End If
                        End If
                    Next
                Catch ex As Exception
                End Try
            Next

            RefreshLinkedScopeBoxesLists()

            ' After the refresh, every scope box listed for the new link starts out checked.
            For i = 0 To ScopeBoxesInLinkCheckedListBox.Items.Count - 1
                ScopeBoxesInLinkCheckedListBox.SetItemCheckState(i, CheckState.Checked)
            Next

            RefreshLinkedViewsLists(ManageViewportLocationsCheckBox.Checked)
            RefreshLinkedSheetsLists()
        End If
    End Sub
#End Region


    ''' <summary>
    ''' Copies the sheet number and name from the first two columns of each chosen linked sheet row
    ''' into SheetsToCreateDataGrid.
    ''' </summary>
    Private Sub AppendLinkedSheetsButton_Click(sender As Object, e As EventArgs) Handles AppendLinkedSheetsButton.Click
        'For some reason it changes the Sheets data grid to the LinkedModelSheetsDataGridView when the user moves the cursor from one to the other.
        Dim cell As DataGridViewCell
        ' Each selected cell's row is promoted to a full row selection, so a row where the user
        ' picked only one cell still appears in SelectedRows.
        For Each cell In LinkedModelSheetsDataGridView.SelectedCells
            LinkedModelSheetsDataGridView.Rows(cell.RowIndex).Selected = True
        Next cell

        Dim row As DataGridViewRow

        For Each row In LinkedModelSheetsDataGridView.SelectedRows
            ' Rows with an empty first cell, such as the grid's blank new-entry row, are skipped.
            If row.Cells(0).Value IsNot Nothing Then
                Dim sheetNumber As String = row.Cells(0).Value.ToString
                Dim sheetName As String = row.Cells(1).Value.ToString

                SheetsToCreateDataGrid.Rows.Add(sheetNumber, sheetName)
            End If

        Next row
    End Sub


    Private Sub ViewsToCreateDataGrid_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles ViewsToCreateDataGrid.CellContentClick

    End Sub

    Private Sub SheetsToCreateDataGrid_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles SheetsToCreateDataGrid.CellContentClick

    End Sub

    ''' <summary>
    ''' Opens the editor as soon as a data cell gets focus, unless whole rows are selected. Passing
    ''' True selects the cell's existing text, so typing replaces it.
    ''' </summary>
    Private Sub ViewsToCreateDataGrid_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles ViewsToCreateDataGrid.CellEnter

        If Not DoneInitializing Then Exit Sub

        ' A negative column index means the row header, which is left alone.
        If e.ColumnIndex >= 0 Then
            If ViewsToCreateDataGrid.SelectedRows.Count = 0 Then
                ViewsToCreateDataGrid.BeginEdit(True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' A press on a data cell records the current cell selection in selected, which the dirty-state
    ''' handler later fills. A press on a row header selects that whole row instead.
    ''' </summary>
    Private Sub ViewsToCreateDataGrid_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles ViewsToCreateDataGrid.CellMouseDown
        If e.ColumnIndex >= 0 Then
            selected = Me.ViewsToCreateDataGrid.SelectedCells
        ElseIf e.RowIndex >= 0 Then
            ViewsToCreateDataGrid.Rows(e.RowIndex).Selected = True
        End If
    End Sub
    ''' <summary>
    ''' The selection is recorded again on release because dragging can widen it after the press.
    ''' </summary>
    Private Sub ViewsToCreateDataGrid_CellMouseUp(sender As Object, e As DataGridViewCellMouseEventArgs) Handles ViewsToCreateDataGrid.CellMouseUp
        If e.ColumnIndex >= 0 Then
            selected = Me.ViewsToCreateDataGrid.SelectedCells
        End If
    End Sub


    ''' <summary>
    ''' Copies the value being edited into every cell captured in selected, so a multi-cell
    ''' selection can be changed in one edit. For example, if three cells are selected and the
    ''' edited cell changes to "1:100", every one of those cells that is not read-only receives
    ''' "1:100". Nothing happens when only one cell is captured or the edited value equals the
    ''' stored value.
    ''' </summary>
    Private Sub ViewsToCreateDataGrid_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewsToCreateDataGrid.CurrentCellDirtyStateChanged

        Dim new_value As String = Nothing
        Try
            If selected.Count > 1 Then
                Dim data_grid_view As DataGridView
                Dim current_cell As DataGridViewCell

                data_grid_view = DirectCast(sender, DataGridView)
                current_cell = data_grid_view.CurrentCell

                If current_cell.RowIndex >= 0 Then
                    If data_grid_view.Rows(current_cell.RowIndex). _
                            Cells(current_cell.ColumnIndex). _
                            EditedFormattedValue IsNot Nothing And
                        data_grid_view.Rows(current_cell.RowIndex). _
                            Cells(current_cell.ColumnIndex). _
                            EditedFormattedValue <> data_grid_view.Rows( _
                            current_cell.RowIndex). _
                            Cells(current_cell.ColumnIndex).Value Then
                        new_value = CStr( _
                            data_grid_view.Rows(current_cell.RowIndex). _
                            Cells(current_cell.ColumnIndex). _
                            EditedFormattedValue)
                    End If

                    If new_value IsNot Nothing Then
                        ' A cell that cannot take the value raises an exception, which is caught
                        ' here so the remaining cells are still filled.
                        For i = 0 To selected.Count - 1
                            Try
                                If Not data_grid_view.Rows(selected(i).RowIndex).Cells(selected(i).ColumnIndex).ReadOnly Then
                                    data_grid_view.Rows(selected(i). _
                            RowIndex).Cells(selected(i).ColumnIndex).Value = new_value
                                End If

                            Catch ex As Exception
                                Dim a As String = ""

                            End Try

                        Next i

                        ' Committing pushes the edited value into the current cell while editing
                        ' continues. The cell is then no longer dirty, so the next change raises
                        ' this event again.
                        ViewsToCreateDataGrid.CommitEdit( _
                            DataGridViewDataErrorContexts.Commit)
                    End If
                End If
            End If
        Catch ex As Exception
            Dim a As String = ""
        End Try

    End Sub
    Private Sub ViewsToCreateDataGrid_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles ViewsToCreateDataGrid.DataError
        ' Values the grid cannot parse or format are discarded without the default exception
        ' dialog.
        e.ThrowException = False
    End Sub

    Private Sub ViewsToCreateDataGrid_RowHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles ViewsToCreateDataGrid.RowHeaderMouseClick
        ' Ending the edit before the row header selection takes effect stores any half-typed value
        ' first.
        ViewsToCreateDataGrid.EndEdit()
        ViewsToCreateDataGrid.Focus()
    End Sub

#Region "Copy Scope Boxes"
    ''' <summary>
    ''' Checks or unchecks every entry in the linked scope box list.
    ''' </summary>
    Private Sub AllScopeBoxesButton_Click(sender As Object, e As EventArgs) Handles AllScopeBoxesButton.Click
        For i = 0 To ScopeBoxesInLinkCheckedListBox.Items.Count - 1
            ScopeBoxesInLinkCheckedListBox.SetItemCheckState(i, CheckState.Checked)
        Next
    End Sub

    Private Sub NoneScopeBoxesButton_Click(sender As Object, e As EventArgs) Handles NoneScopeBoxesButton.Click
        For i = 0 To ScopeBoxesInLinkCheckedListBox.Items.Count - 1
            ScopeBoxesInLinkCheckedListBox.SetItemCheckState(i, CheckState.Unchecked)
        Next

    End Sub

    ''' <summary>
    ''' Collects the checked linked scope box names that have no exact, case-sensitive name match
    ''' among the current model's scope boxes, then copies only those. For example, with "A" and "B"
    ''' checked and "B" already present, only "A" is copied.
    ''' </summary>
    Private Sub CopyScopeBoxesButton_Click(sender As Object, e As EventArgs) Handles CopyScopeBoxesButton.Click
        Dim ScopeBoxesNameList As New List(Of String)
        For Each box In ScopeBoxesInLinkCheckedListBox.CheckedItems
            Dim ScopeBoxName As String = CStr(box)
            Dim NameinOriginalModel As String = ScopeBoxName

            Dim scopeboxAlreadyExistsInCurrentModel As Boolean = False

            Dim scopeBoxesInCurrentModel As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_VolumeOfInterest, MyDoc)
            For Each box2 In scopeBoxesInCurrentModel
                If box2.Name = NameinOriginalModel Then
                    scopeboxAlreadyExistsInCurrentModel = True
                    Exit For
                End If
            Next

            If scopeboxAlreadyExistsInCurrentModel = False Then
                ScopeBoxesNameList.Add(NameinOriginalModel)

            End If

        Next

        ' The copy and the list refresh run only when at least one name is left.
        If ScopeBoxesNameList.Count > 0 Then
            CopyScopeBoxesFromListOfNames(ScopeBoxesNameList)
            RefreshCurrentScopeBoxesLists()
        End If


    End Sub
#End Region


    ''' <summary>
    ''' Renames scope boxes inside one transaction, using column 0 as the existing name and column 1
    ''' as the new name. Rows where either cell is empty are skipped.
    ''' </summary>
    Private Sub RenameScopeBoxesButton_Click(sender As Object, e As EventArgs) Handles RenameScopeBoxesButton.Click
        Dim t As Autodesk.Revit.DB.Transaction = New Autodesk.Revit.DB.Transaction(MyDoc, "Rename Scope Boxes")
        t.Start()
        For Each Row As DataGridViewRow In ScopeBoxDataGrid.Rows
            If Row.Cells(1).Value IsNot Nothing And Row.Cells(0).Value IsNot Nothing Then
                If Row.Cells(1).Value <> "" And Row.Cells(0).Value <> "" Then
                    Dim ExistingScopeBoxName As String = Row.Cells(0).Value.ToString
                    Dim NewScopeBoxName As String = Row.Cells(1).Value.ToString

                    Dim ScopeBoxCollection As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_VolumeOfInterest, MyDoc)

                    For Each ScopeBox In ScopeBoxCollection
                        ' If several scope boxes share the old name, only the first one found is
                        ' renamed.
                        If ScopeBox.Name = ExistingScopeBoxName Then
                            ' The name is changed through the DATUM_TEXT parameter of the scope
                            ' box element.
                            Dim nameParam As Parameter = ScopeBox.Parameter(BuiltInParameter.DATUM_TEXT)
                            nameParam.Set(NewScopeBoxName)
                            Exit For
                        End If
                    Next

                End If
            End If

        Next
        t.Commit()

        RefreshCurrentScopeBoxesLists()

    End Sub

    ''' <summary>
    ''' Scope boxes can only be drawn in plan views, so any other active view type stops here with a
    ''' message.
    ''' </summary>
    Private Sub CreateNewScopeBoxButton_Click(sender As Object, e As EventArgs) Handles CreateNewScopeBoxButton.Click
        If MyDoc.ActiveView.ViewType <> ViewType.FloorPlan And
            MyDoc.ActiveView.ViewType <> ViewType.CeilingPlan And
            MyDoc.ActiveView.ViewType <> ViewType.AreaPlan And
            MyDoc.ActiveView.ViewType <> ViewType.EngineeringPlan Then

            MsgBox("Please set your active view to be a plan view in order to create a scope box.", MsgBoxStyle.OkOnly, "Active View is not a Plan View")
            Exit Sub
        End If

        ' The status value is set before the form closes, so it is already in place once the form
        ' is gone.
        StatusCommandVariable = "PickScopeBox"
        Me.Close()

        ' Revit runs a posted command only after the current API call returns, so the form is
        ' closed first and the user then draws the box.
        MyApp.PostCommand(RevitCommandId.LookupPostableCommandId(PostableCommand.ScopeBox))
    End Sub

#Region "Batch Copy From Linked Model"
    ''' <summary>
    ''' Copies the items checked in LinkedItemsCheckedListBox from the chosen linked model, all
    ''' within one transaction that is committed at the end. Each section runs only when its exact
    ''' label is checked. A failure in one section shows a message and does not stop the others.
    ''' </summary>
    Private Sub BatchCopyFromLinkedButton_Click(sender As Object, e As EventArgs) Handles BatchCopyFromLinkedButton.Click
        If LinkedModelComboBox.Text = "" Then
            MsgBox("Select a linked model.", MsgBoxStyle.OkOnly, "No Linked Model Selected")
            Exit Sub
        End If

        Dim t As Autodesk.Revit.DB.Transaction = New Autodesk.Revit.DB.Transaction(MyDoc, "Copy From Link")
        t.Start()

#Region "Copy Title Blocks"
        If LinkedItemsCheckedListBox.CheckedItems.Contains("Title Blocks In Use") = True Then

            Dim LinkedModelDoc As Document = GetDocumentFromDocumentName(LinkedModelComboBox.Text)

            Dim titleBlocksLinkedModel As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_TitleBlocks, LinkedModelDoc)
            Dim TitleBlocksToCopy As New List(Of ElementId)
            ' Only elements that cast to FamilyInstance, meaning placed title blocks, contribute.
            ' Each one adds every type of its family, so unused types of a used family are copied
            ' too. The Contains check keeps each id only once.
            For Each tbk As Element In titleBlocksLinkedModel

                Dim tbk_TB As FamilyInstance = TryCast(tbk, FamilyInstance)
                If tbk_TB IsNot Nothing Then
                    For Each SymbolId As ElementId In tbk_TB.Symbol.Family.GetFamilySymbolIds()


                        If Not TitleBlocksToCopy.Contains(SymbolId) Then
                            TitleBlocksToCopy.Add(SymbolId)
                        End If
                    Next

                End If
            Next

            Try
                If TitleBlocksToCopy.Count > 0 Then
                    ' A Nothing transform places the copies without moving them.
                    Dim CopiedElementIdTitleBlocks As ICollection(Of ElementId) = ElementTransformUtils.CopyElements(LinkedModelDoc, TitleBlocksToCopy, MyDoc, Nothing, New CopyPasteOptions)
                End If

            Catch ex As Exception
                MsgBox("Unable to Copy Title Blocks from Linked Model")
            End Try

        End If
#End Region

#Region "Copy Project Information"
        If LinkedItemsCheckedListBox.CheckedItems.Contains("Project Information") = True Then

            Dim LinkedModelDoc As Document = GetDocumentFromDocumentName(LinkedModelComboBox.Text)

            Dim ProjectInformationLinkedModel As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_ProjectInformation, LinkedModelDoc)
            Dim ProjectInformationToCopy As New List(Of ElementId)
            ' Every element in the linked model's project information category is copied, with no
            ' filtering.
            For Each element As Element In ProjectInformationLinkedModel
                ProjectInformationToCopy.Add(element.Id)
            Next

            Try
                Dim CopiedProjectInformation As ICollection(Of ElementId) = ElementTransformUtils.CopyElements(LinkedModelDoc, ProjectInformationToCopy, MyDoc, Nothing, New CopyPasteOptions)

            Catch ex As Exception
                MsgBox("Unable to Copy Project Information from Linked Model")
            End Try

        End If
#End Region 'Copy Project Information

#Region "Copy Match Lines"
        ' Finds the placement of the chosen link in the current model and copies its match lines.
        ' It then moves each copy by that placement's offset.
        If LinkedItemsCheckedListBox.CheckedItems.Contains("Match Lines") = True Then
            Dim LinkedModelDoc As Document = GetDocumentFromDocumentName(LinkedModelComboBox.Text)
            Dim MatchLinesLinkedModel As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_MatchLine, LinkedModelDoc)

            Dim search As New XYZ(0, 0, 0)
            Dim _linkCollector As Autodesk.Revit.DB.FilteredElementCollector
            _linkCollector = New FilteredElementCollector(MyDoc)
            Dim _linkInstances As IList(Of Element) = _linkCollector.OfCategory(BuiltInCategory.OST_RvtLinks).OfClass(GetType(RevitLinkInstance)).ToElements()
            Dim _Transform As Transform
            For Each _element As Element In _linkInstances
                Try
                    Dim _ril As RevitLinkInstance = TryCast(_element, RevitLinkInstance)
                    If _ril IsNot Nothing Then
                        Dim _subDoc As Document = _ril.GetLinkDocument()
                        If _subDoc IsNot Nothing Then
                            Try
                                ' The instance of the chosen link is found by central model GUID.
                                ' If reading the GUID throws, the document titles are compared
                                ' instead. Models that are not workshared have an empty GUID and
                                ' must also match by title. The first match wins.
                                If _subDoc.WorksharingCentralGUID = LinkedModelDoc.WorksharingCentralGUID AndAlso (LinkedModelDoc.WorksharingCentralGUID <> System.Guid.Empty OrElse _subDoc.Title = LinkedModelDoc.Title) Then
                                    ' The first matching link instance gives the transform. If the
                                    ' link is placed more than once, only that placement's offset
                                    ' is used.
                                    _Transform = _ril.GetTotalTransform()
                                    Exit For
                                End If
                            Catch ex As Exception
                                If _subDoc.Title = LinkedModelDoc.Title Then
                                    _Transform = _ril.GetTotalTransform()
                                    Exit For

                                End If
                            End Try

                        End If
                    End If
                Catch ex As Exception
                End Try
            Next


            Dim MatchLinesToCopy As New List(Of ElementId)
            For Each element As Element In MatchLinesLinkedModel
                MatchLinesToCopy.Add(element.Id)
            Next

            Dim CopiedMatchLines As ICollection(Of ElementId) = Nothing
            Try
                If MatchLinesToCopy.Count > 0 Then
                    ' The copy runs only when the link has match lines. Otherwise CopiedMatchLines
                    ' stays Nothing.
                    CopiedMatchLines = ElementTransformUtils.CopyElements(LinkedModelDoc, MatchLinesToCopy, MyDoc, Nothing, New CopyPasteOptions)
                End If

            Catch ex As Exception
                MsgBox("Unable to Copy Match Lines from Linked Model")
            End Try

            ' Only the translation is applied, by moving from the origin to the link transform's
            ' origin, so any link rotation is not carried over. For example, a link placed at (10,
            ' 5, 0) shifts each copied line by (10, 5, 0). If nothing was copied or no instance
            ' matched, the resulting exception is caught and no line moves.
            Try
                For Each copied_match_line In CopiedMatchLines
                    MoveAtoB(MyDoc, MyDoc.GetElement(copied_match_line), New XYZ(0, 0, 0), _Transform.Origin)
                Next

            Catch exp As Exception
                Dim b As String = ""
            End Try

        End If
#End Region 'Copy Match Lines

#Region "Match True North"

        ' Reads the angle of the linked model's active project location at its origin and writes
        ' the negated value to the angle parameter of the current model's project base point. For
        ' example, a linked angle of 0.5236 radians is stored as -0.5236.
        If LinkedItemsCheckedListBox.CheckedItems.Contains("True North") = True Then

            Dim LinkedModelDoc As Document = GetDocumentFromDocumentName(LinkedModelComboBox.Text)
            Dim ProjectBasePointLinkedModel As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_ProjectBasePoint, LinkedModelDoc)
            Dim BasePointToCopy As New List(Of ElementId)

            Try
                Dim theta As Double = 0
                Dim pp As ProjectPosition = (LinkedModelDoc.ActiveProjectLocation.GetProjectPosition(XYZ.Zero))
                theta = -pp.Angle
                Dim ProjectBasePointCurrentModel As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_ProjectBasePoint, MyDoc)
                For Each NorthElement In ProjectBasePointCurrentModel
                    Dim Northe = MyDoc.GetElement(NorthElement.Id)
                    Dim Northangle = Northe.Parameter(BuiltInParameter.BASEPOINT_ANGLETON_PARAM)

                    Northangle.Set(theta)
                    ' Only the first project base point element returned receives the angle.
                    Exit For
                Next
            Catch ex As Exception
                MsgBox("Unable to Copy Project True North from Linked Model")
            End Try

        End If
#End Region


        ' The single commit keeps every section that succeeded. The closing message appears even
        ' when a section reported a failure.
        t.Commit()

        MsgBox("Done copying elements.", MsgBoxStyle.OkOnly, "Element Copy")
    End Sub

#End Region

End Class
