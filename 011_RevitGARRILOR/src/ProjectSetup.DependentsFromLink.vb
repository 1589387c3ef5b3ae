' Builds dependent views in the Revit model from parent views the user picks in a grid. Each one
' is named from a second grid and cropped to a scope box, to a linked model view's crop box, or to
' a linked view's custom crop shape. RefreshCurrentScopeBoxesLists and
' ReturnElementCollectionFromCategory feed scope box names into three form controls.
' GetDocCentralName and GetDocumentFromDocumentName turn the linked model combo text back into an
' open Document. The grid handlers share the DoneInitializing flag so that reloading rows does not
' start cell edits. View creation runs in one transaction, committed after all selected parent
' rows are handled, and the view lists are refreshed afterwards.
Imports System.ComponentModel
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports System.DirectoryServices.AccountManagement
Imports Autodesk.Revit.UI.Events
Imports Autodesk.Revit.DB.Visual

Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

#Region "All"
    ''' <summary>
    ''' Rebuilds the scope box data grid, the checked list box, the CurrentListOfScopeBoxes field
    ''' and the scope box combo column of the manage views grid from the scope box instances
    ''' currently in MyDoc, so all four agree after boxes are added or copied.
    ''' </summary>
    Private Sub RefreshCurrentScopeBoxesLists()
        Dim CurrentScopeBoxes As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_VolumeOfInterest, MyDoc)

        ' DoneInitializing is cleared around Rows.Clear so the CellEnter handler, which returns
        ' early while the flag is False, does not put a cell into edit mode while rows are being
        ' removed.
        DoneInitializing = False
        ScopeBoxDataGrid.Rows.Clear()
        DoneInitializing = True
        ProjectScopeBoxesCheckedListBox.Items.Clear()
        CurrentListOfScopeBoxes.Clear()

        For Each ScopeBox As Element In CurrentScopeBoxes
            ' The second column starts empty for every scope box, so values typed there earlier
            ' are lost on each refresh.
            ScopeBoxDataGrid.Rows.Add(ScopeBox.Name, "")
            ProjectScopeBoxesCheckedListBox.Items.Add(ScopeBox.Name)
            CurrentListOfScopeBoxes.Add(ScopeBox.Name)
        Next
        ' Only the data grid is sorted by name; the checked list box, the field list and the combo
        ' column keep the collector's order.
        ScopeBoxDataGrid.Sort(ScopeBoxDataGrid.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
        ScopeBoxDataGrid.Refresh()

        Dim manageviewsgridscopeboxcolumn As System.Windows.Forms.DataGridViewComboBoxColumn = TryCast(ManageViewsDataGridView.Columns("ManageViewsGridScopeBox"), System.Windows.Forms.DataGridViewComboBoxColumn)
        If (manageviewsgridscopeboxcolumn IsNot Nothing) Then
            With manageviewsgridscopeboxcolumn
                .Items.Clear()
                ' The blank first entry lets a row in the manage views grid show no scope box; the
                ' names that follow come from the field filled above, not from a new collector
                ' pass.
                .Items.Add("")
                For Each scopebox In CurrentListOfScopeBoxes
                    .Items.Add(scopebox)
                Next
            End With
        End If
    End Sub

    ''' <summary>
    ''' Returns the elements of the given category in the document, excluding element types, so for
    ''' scope boxes it yields the placed boxes whose Name is matched elsewhere in this form.
    ''' </summary>
    Private Function ReturnElementCollectionFromCategory(ByVal CurrentCategory As BuiltInCategory, ByVal CurrentDocument As Document) As ICollection(Of Element)
        Dim collector As New Autodesk.Revit.DB.FilteredElementCollector(CurrentDocument)
        Dim filter1 As New Autodesk.Revit.DB.ElementCategoryFilter(CurrentCategory)
        ' Passing True inverts the class filter, so it matches everything that is not an
        ' ElementType; combined with the category filter this keeps instances only.
        Dim filter2 As New Autodesk.Revit.DB.ElementClassFilter(GetType(ElementType), True)
        Dim CategoryAndClassFilter As New Autodesk.Revit.DB.LogicalAndFilter(filter1, filter2)
        ReturnElementCollectionFromCategory = collector.WherePasses(CategoryAndClassFilter).ToElements()
    End Function
    ''' <summary>
    ''' Collects the documents loaded behind the Revit link instances of the given document, adding
    ''' each linked document once even when it is placed several times.
    ''' </summary>
    Private Function GetLinkedDocuments(ByVal MyCurrentDocument As Document) As DocumentSet
        GetLinkedDocuments = New DocumentSet

        Dim revitLinks As FilteredElementCollector
        Dim link As Element
        revitLinks = New FilteredElementCollector(MyCurrentDocument)
        ' Hash codes of documents already inserted; a second instance of the same link returns the
        ' same Document, so its code is found here and the insert is skipped.
        Dim linkdocumenthashcodelist As New List(Of String)
        Dim revitLinks2 = revitLinks.OfCategory(
                         BuiltInCategory.OST_RvtLinks).OfClass(
                         GetType(RevitLinkInstance)).ToElements()

        For Each link In revitLinks2
            ' A link instance that throws while being read is skipped, and the remaining instances
            ' are still processed.
            Try
                Dim linkedModel As RevitLinkInstance = TryCast(link, RevitLinkInstance)
                Dim linkedDoc As Document = linkedModel.GetLinkDocument()
                ' An unloaded link has no document, so GetLinkDocument returns Nothing and the
                ' instance is ignored.
                If linkedDoc IsNot Nothing Then
                    If Not linkdocumenthashcodelist.Contains(linkedDoc.GetHashCode()) Then
                        GetLinkedDocuments.Insert(linkedDoc)
                        linkdocumenthashcodelist.Add(linkedDoc.GetHashCode())
                    End If
                End If
            Catch ex As Exception
                Dim stophere As String = ""
            End Try

        Next

    End Function
    ''' <summary>
    ''' Returns just the file name used to identify a document: the central model's file name when
    ''' the document is workshared and has a central path, otherwise the file name of its own saved
    ''' path.
    ''' </summary>
    Private Function GetDocCentralName(ByVal CurrentDoc As Document) As String
        GetDocCentralName = Nothing

        If CurrentDoc.IsWorkshared Then
            If CurrentDoc.GetWorksharingCentralModelPath IsNot Nothing Then
                GetDocCentralName = ModelPathUtils.ConvertModelPathToUserVisiblePath(CurrentDoc.GetWorksharingCentralModelPath)
            End If
        End If

        ' In Visual Basic a string compared with Nothing is also equal when it is empty, so an
        ' empty central path also falls through to PathName here.
        If GetDocCentralName = Nothing Then
            GetDocCentralName = CurrentDoc.PathName
        End If

        ' An unsaved document has an empty PathName, which this test also treats as Nothing, so
        ' the empty string is returned unchanged instead of going through GetFileName.
        If GetDocCentralName <> Nothing Then
            GetDocCentralName = System.IO.Path.GetFileName(GetDocCentralName)
        End If
    End Function
    ''' <summary>
    ''' Maps a name produced by GetDocCentralName, such as the linked model combo text, back to an
    ''' open document by comparing file names without regard to case; a Nothing name or no match
    ''' falls back to MyDoc.
    ''' </summary>
    Private Function GetDocumentFromDocumentName(ByVal DocName As String) As Document

        If DocName Is Nothing Then
            Return MyDoc
        End If

        Dim DocSet As DocumentSet = MyApp.Application.Documents
        ' The first open document whose name matches wins, so two open documents with the same
        ' file name cannot be told apart.
        For Each doc As Document In DocSet
            Dim FileName As String = GetDocCentralName(doc)
            If FileName.ToLower = DocName.ToLower Then
                Return doc
            End If
        Next

        Return MyDoc

    End Function

    ''' <summary>
    ''' When exactly one cell is selected and no whole row is, the cell goes straight into edit
    ''' mode, so a single click opens a text box or combo box instead of needing a second click.
    ''' </summary>
    Private Sub ScopeBoxDataGrid_CellEnter(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ScopeBoxDataGrid.CellEnter
        If DoneInitializing = False Then
            Return
        End If
        ' Selecting a row header selects whole rows, which makes SelectedRows non-zero and keeps
        ' this from starting an edit during row selection.
        If ScopeBoxDataGrid.SelectedRows.Count = 0 And ScopeBoxDataGrid.SelectedCells.Count = 1 Then
            ScopeBoxDataGrid.BeginEdit(True)
        End If
    End Sub
    ''' <summary>
    ''' Committing any open edit when a row header is clicked leaves the grid in a selection state,
    ''' so the chosen rows can be read as SelectedRows.
    ''' </summary>
    Private Sub ScopeBoxDataGrid_RowHeaderMouseClick(sender As Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles ScopeBoxDataGrid.RowHeaderMouseClick
        ScopeBoxDataGrid.EndEdit()
    End Sub


    ''' <summary>
    ''' Same single-click editing rule as the scope box grid, applied to the parent view grid.
    ''' </summary>
    Private Sub SelectParentViewsDataGridView_CellEnter(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles SelectParentViewsDataGridView.CellEnter
        If DoneInitializing = False Then
            Return
        End If
        If SelectParentViewsDataGridView.SelectedRows.Count = 0 And SelectParentViewsDataGridView.SelectedCells.Count = 1 Then
            SelectParentViewsDataGridView.BeginEdit(True)
        End If
    End Sub

    Private Sub SelectParentViewsDataGridView_RowHeaderMouseClick(sender As Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles SelectParentViewsDataGridView.RowHeaderMouseClick
        SelectParentViewsDataGridView.EndEdit()
    End Sub


    ''' <summary>
    ''' Same single-click editing rule, applied to the grid of dependent name suffixes and crop
    ''' sources.
    ''' </summary>
    Private Sub DependentNamesDataGridView_CellEnter(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DependentNamesDataGridView.CellEnter
        If DoneInitializing = False Then
            Return
        End If
        If DependentNamesDataGridView.SelectedRows.Count = 0 And DependentNamesDataGridView.SelectedCells.Count = 1 Then
            DependentNamesDataGridView.BeginEdit(True)
        End If
    End Sub

    Private Sub DependentNamesDataGridView_RowHeaderMouseClick(sender As Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DependentNamesDataGridView.RowHeaderMouseClick
        DependentNamesDataGridView.EndEdit()
    End Sub


    ''' <summary>
    ''' The radio button picks the source: scope boxes in this model, or names and crop regions
    ''' listed in the dependent names grid, which may refer to a linked model.
    ''' </summary>
    Private Sub CreateDependentsFromScopeBoxButton_Click(sender As Object, e As EventArgs) Handles CreateDependentsFromScopeBoxButton.Click
        If CreateDependentsFromScopeRadioButton.Checked = True Then
            CreateDependentsFromScopeBoxes()
        Else
            CreateDependentsFromLink()
        End If
    End Sub
    ''' <summary>
    ''' For every selected parent view and every non-blank row of the dependent names grid,
    ''' duplicates the parent as a dependent view, names it "parent - suffix" and applies the crop
    ''' source given in that row's second column. Failures per view are collected into one warning
    ''' shown at the end.
    ''' </summary>
    Private Sub CreateDependentsFromLink()

        ' Promotes every selected cell to a selected row, so a user who picked single cells still
        ' gets those parent views in SelectedRows below.
        For Each Cell As System.Windows.Forms.DataGridViewCell In SelectParentViewsDataGridView.SelectedCells
            SelectParentViewsDataGridView.Rows(Cell.RowIndex).Selected = True
        Next

        If SelectParentViewsDataGridView.SelectedRows.Count = 0 Then
            MsgBox("Select Parent Views", MsgBoxStyle.OkOnly, "Select Parent Views")
            Return
        End If

        ProgressBottomLabel.Text = "Creating views.."
        ' One progress step per selected parent row; the bar advances for skipped rows too, so it
        ' always ends at its maximum.
        ProgressBarBottom.Maximum = SelectParentViewsDataGridView.SelectedRows.Count
        ProgressBarBottom.Value = 0
        ProgressBottomLabel.Visible = True
        ProgressBarBottom.Visible = True
        ProgressBottomLabel.Refresh()

        ' Names of scope boxes referred to by the dependent names grid that are not yet in MyDoc.
        Dim ScopeBoxesToCopy As New List(Of String)

        For Each row As System.Windows.Forms.DataGridViewRow In DependentNamesDataGridView.Rows
            If row.Cells(1).Value IsNot Nothing Then
                If row.Cells(1).Value.ToString.Contains("[Scope Box]") Then
                    Dim CurrentText As String = row.Cells(1).Value.ToString
                    ' The text after "]" and one more character is the name. For "[Scope Box]
                    ' Level 1" IndexOf("]") is 10, so the substring starts at 12 with length 19 -
                    ' 10 - 2 = 7, giving "Level 1".
                    Dim CurrentScopeBoxName As String = CurrentText.Substring(CurrentText.IndexOf("]") + 2, CurrentText.Length - CurrentText.IndexOf("]") - 2)
                    Dim FoundScopeBox As Boolean = False

                    Dim CurrentScopeBoxes As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_VolumeOfInterest, MyDoc)
                    For Each ScopeBox As Element In CurrentScopeBoxes
                        If ScopeBox.Name = CurrentScopeBoxName Then
                            FoundScopeBox = True
                            Exit For
                        End If
                    Next

                    If FoundScopeBox = False Then
                        ScopeBoxesToCopy.Add(CurrentScopeBoxName)
                    End If
                End If
            End If
        Next

        ' The missing names go to CopyScopeBoxesFromListOfNames before the view transaction is
        ' opened; the scope box step later searches MyDoc by name again, and if a box is still
        ' absent the view keeps its own scope box setting.
        If ScopeBoxesToCopy.Count > 0 Then
            'copy scope boxes from doc
            CopyScopeBoxesFromListOfNames(ScopeBoxesToCopy)
        End If


        Dim WarningMessage As String = ""

        ' All duplicates, renames, deletions and crop changes are made in this single transaction,
        ' so they are committed together once the loop ends.
        Dim ViewTransaction As New Transaction(MyDoc, "Create Dependent Views")
        ViewTransaction.Start()

        For Each Selectedrow As System.Windows.Forms.DataGridViewRow In SelectParentViewsDataGridView.SelectedRows
            ProgressBarBottom.Value = ProgressBarBottom.Value + 1
            ProgressBarBottom.Refresh()

            ' Column 4 holds the parent view's element id; a row with no id is skipped without
            ' creating anything.
            If Selectedrow.Cells(4).EditedFormattedValue = "" Then
            Else
                Try
                Dim CurrentViewElementId As ElementId = New ElementId(CType(Selectedrow.Cells(4).EditedFormattedValue, Integer))
                Dim CurrentView As View = CType(MyDoc.GetElement(CurrentViewElementId), View)
                ' The view found by id is used only if its current name still equals the name in
                ' column 0, so a stale grid row whose view was renamed or replaced creates
                ' nothing.
                If Selectedrow.Cells(0).Value.ToString = CurrentView.Name Then
                    For Each row As System.Windows.Forms.DataGridViewRow In DependentNamesDataGridView.Rows
                        ' Rows without a suffix in column 0, including the grid's empty new row,
                        ' create no view.
                        If row.Cells(0).Value Is Nothing Then
                            Continue For
                        End If
                        If row.Cells(0).Value.ToString = "" Then
                            Continue For 'ignore blank rows
                        End If
                        ' A new dependent is made for every suffix row; its crop is then
                        ' overwritten below according to column 1 of the same row.
                        Dim DependentViewElementId As ElementId = CurrentView.Duplicate(ViewDuplicateOption.AsDependent)
                        Dim DependentView As View = CType(MyDoc.GetElement(DependentViewElementId), View)
                        Try
                            ' Naming example: parent "Level 1" with suffix "North" gives "Level 1
                            ' - North".
                            DependentView.Name = CurrentView.Name & " - " & row.Cells(0).Value.ToString
                        Catch ex As Exception
                            'dependent view name already exists for some elements
                            'lets just delete this view and go to next dependent view name
                            MyDoc.Delete(DependentView.Id)
                            ' A rename failure replaces the whole message with this text and skips
                            ' the crop step for the deleted view.
                            WarningMessage = "Dependent view name already exists for some elements.  Duplicate views were not created."
                            Continue For
                        End Try

                        'set scope box
                        Try
                            ' Column 1 is a tag in brackets, a space and a name: "[Scope Box]"
                            ' names a scope box in MyDoc, while "[CropRegionOfLink]" and
                            ' "[CustomCropShape]" name a plan view in the linked model chosen in
                            ' the combo box.
                            If row.Cells(1).Value IsNot Nothing Then 'row 1 is scope box
                                If row.Cells(1).Value.ToString.Contains("[Scope Box]") Then
                                    Dim CurrentText As String = row.Cells(1).Value.ToString
                                    Dim CurrentScopeBoxName As String = CurrentText.Substring(CurrentText.IndexOf("]") + 2, CurrentText.Length - CurrentText.IndexOf("]") - 2)
                                    ' Setting this parameter to the scope box id makes the
                                    ' dependent view take its crop from that box.
                                    Dim VolumeOfInterestParameter As Parameter = DependentView.Parameter(BuiltInParameter.VIEWER_VOLUME_OF_INTEREST_CROP)
                                    Dim CurrentScopeBoxes As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_VolumeOfInterest, MyDoc)
                                    For Each ScopeBox As Element In CurrentScopeBoxes
                                        If ScopeBox.Name = CurrentScopeBoxName Then
                                            VolumeOfInterestParameter.Set(ScopeBox.Id)
                                            Exit For
                                        End If
                                    Next

                                ElseIf row.Cells(1).Value.ToString.Contains("[CropRegionOfLink]") Then
                                    Dim CurrentText As String = row.Cells(1).Value.ToString
                                    Dim CurrentViewName As String = CurrentText.Substring(CurrentText.IndexOf("]") + 2, CurrentText.Length - CurrentText.IndexOf("]") - 2)

                                    'get linked doc
                                    Dim CurrentLinkedDoc As Document = GetDocumentFromDocumentName(LinkedModelComboBox.Text)

                                    ' Views are collected by the View class and then cast to
                                    ' View. Elements that are not views are skipped.
                                    Dim CurrentLinkedDocViews As ICollection(Of Element) = New FilteredElementCollector(CurrentLinkedDoc).OfClass(GetType(View)).ToElements()
                                    For Each CurrentLinkedDocView In CurrentLinkedDocViews
                                        Dim CurrentLinkedDocCastView As View = TryCast(CurrentLinkedDocView, View)
                                        If CurrentLinkedDocCastView IsNot Nothing Then
                                            ' Only floor, ceiling, area and structural plan views
                                            ' are considered, so a section or 3D view with the
                                            ' same name is never picked.
                                            If Not CurrentLinkedDocCastView.ViewType = ViewType.FloorPlan And Not CurrentLinkedDocCastView.ViewType = ViewType.CeilingPlan And
                                                Not CurrentLinkedDocCastView.ViewType = ViewType.AreaPlan And Not CurrentLinkedDocCastView.ViewType = ViewType.EngineeringPlan Then
                                                Continue For
                                            End If
                                            ' View templates are skipped, so only real views can
                                            ' match the name.
                                            If CurrentLinkedDocCastView.IsTemplate = True Then
                                                Continue For
                                            End If

                                            Try
                                                If CurrentLinkedDocCastView.Name = CurrentViewName Then
                                                    'found it.  set the crop region
                                                    Try
                                                        ' CropBox returns a copy, so changing its Min and
                                                        ' Max below does not alter the linked view.
                                                        Dim LinkedCropBox As BoundingBoxXYZ = CurrentLinkedDocCastView.CropBox

                                                        'get transformation matrix

                                                        Dim TransformationMatrix As Transform

                                                        'find the link in this doc
                                                        Dim collector As New Autodesk.Revit.DB.FilteredElementCollector(MyDoc)
                                                        ' Every link instance in this model is scanned to
                                                        ' find the one that places the chosen linked
                                                        ' document, because its transform relates link
                                                        ' coordinates to this model.
                                                        Dim revitLinks2 = collector.OfCategory(BuiltInCategory.OST_RvtLinks).OfClass(GetType(RevitLinkInstance)).ToElements()
                                                        For Each link As Element In revitLinks2
                                                            Try
                                                                Dim linkedModel As RevitLinkInstance = TryCast(link, RevitLinkInstance)
                                                                If linkedModel IsNot Nothing Then
                                                                    Dim linkedDoc As Document = linkedModel.GetLinkDocument()
                                                                    If linkedDoc IsNot Nothing Then
                                                                        Try
                                                                            ' The link instance is matched to the chosen linked
                                                                            ' document by central GUID, or by title when it has
                                                                            ' no central GUID. If that comparison throws, the
                                                                            ' catch falls back to comparing titles.
                                                                            ' The first match supplies the transform, and later
                                                                            ' instances of the same link are ignored.
                                                                            If (linkedDoc.WorksharingCentralGUID <> System.Guid.Empty AndAlso linkedDoc.WorksharingCentralGUID = CurrentLinkedDoc.WorksharingCentralGUID) OrElse (linkedDoc.WorksharingCentralGUID = System.Guid.Empty AndAlso linkedDoc.Title = CurrentLinkedDoc.Title) Then
                                                                                TransformationMatrix = linkedModel.GetTotalTransform
                                                                                Exit For
                                                                            End If
                                                                        Catch ex As Exception
                                                                            If linkedDoc.Title = CurrentLinkedDoc.Title Then
                                                                                TransformationMatrix = linkedModel.GetTotalTransform
                                                                                Exit For
                                                                            End If
                                                                        End Try
                                                                    End If
                                                                End If
                                                            Catch ex As Exception
                                                            End Try
                                                        Next

                                                        Try
                                                            ' Only the transform's origin is added to both
                                                            ' corners, so the box is shifted by the link's
                                                            ' offset; if no instance matched, the transform is
                                                            ' Nothing, this throws, and the box is applied in
                                                            ' the link's own coordinates.
                                                            LinkedCropBox.Min = LinkedCropBox.Min + TransformationMatrix.Origin
                                                            LinkedCropBox.Max = LinkedCropBox.Max + TransformationMatrix.Origin
                                                        Catch ex As Exception
                                                            Dim stophere As String = ""
                                                        End Try


                                                        ' Assigning the box sets the dependent view's
                                                        ' rectangular crop region; the loop then stops at
                                                        ' the first matching plan view.
                                                        DependentView.CropBox = LinkedCropBox

                                                    Catch ex As Exception
                                                        Dim stophere As String = ""
                                                    End Try
                                                    Exit For
                                                End If
                                            Catch ex As Exception
                                                Dim Stophere As String = ""
                                            End Try
                                        End If
                                    Next

                                ElseIf row.Cells(1).Value.ToString.Contains("[CustomCropShape]") Then

                                    Dim CurrentText As String = row.Cells(1).Value.ToString
                                    ' The same "[tag] name" parsing as above gives the linked plan
                                    ' view's name.
                                    Dim CurrentViewName As String = CurrentText.Substring(CurrentText.IndexOf("]") + 2, CurrentText.Length - CurrentText.IndexOf("]") - 2)

                                    'get linked doc
                                    Dim CurrentLinkedDoc As Document = GetDocumentFromDocumentName(LinkedModelComboBox.Text)

                                    Dim CurrentLinkedDocViews As ICollection(Of Element) = New FilteredElementCollector(CurrentLinkedDoc).OfClass(GetType(View)).ToElements()
                                    For Each CurrentLinkedDocView In CurrentLinkedDocViews
                                        Dim CurrentLinkedDocCastView As View = TryCast(CurrentLinkedDocView, View)
                                        If CurrentLinkedDocCastView IsNot Nothing Then
                                            If Not CurrentLinkedDocCastView.ViewType = ViewType.FloorPlan And Not CurrentLinkedDocCastView.ViewType = ViewType.CeilingPlan And
                                                Not CurrentLinkedDocCastView.ViewType = ViewType.AreaPlan And Not CurrentLinkedDocCastView.ViewType = ViewType.EngineeringPlan Then
                                                Continue For
                                            End If
                                            If CurrentLinkedDocCastView.IsTemplate = True Then
                                                Continue For
                                            End If

                                            Try
                                                If CurrentLinkedDocCastView.Name = CurrentViewName Then
                                                    'found it.  set the crop region
                                                    Try
                                                        ' The crop region shape manager returns the linked
                                                        ' view's crop outline as curve loops; only the first
                                                        ' loop is used.
                                                        Dim CropManager As ViewCropRegionShapeManager = CurrentLinkedDocCastView.GetCropRegionShapeManager()
                                                        Dim CurrentShape As IList(Of CurveLoop) = CropManager.GetCropShape()
                                                        Dim CurrentLoop As CurveLoop
                                                        If CurrentShape.Count <> 0 Then
                                                            CurrentLoop = CurrentShape(0)

                                                            'get transformation matrix
                                                            Dim TransformationMatrix As Transform

                                                            'find the link in this doc
                                                            Dim collector As New Autodesk.Revit.DB.FilteredElementCollector(MyDoc)
                                                            ' The link instance is found with the same central
                                                            ' GUID or title match as in the crop region branch.
                                                            Dim revitLinks2 = collector.OfCategory(BuiltInCategory.OST_RvtLinks).OfClass(GetType(RevitLinkInstance)).ToElements()
                                                            For Each link As Element In revitLinks2
                                                                Try
                                                                    Dim linkedModel As RevitLinkInstance = TryCast(link, RevitLinkInstance)
                                                                    If linkedModel IsNot Nothing Then
                                                                        Dim linkedDoc As Document = linkedModel.GetLinkDocument()
                                                                        If linkedDoc IsNot Nothing Then
                                                                            Try
                                                                                If (linkedDoc.WorksharingCentralGUID <> System.Guid.Empty AndAlso linkedDoc.WorksharingCentralGUID = CurrentLinkedDoc.WorksharingCentralGUID) OrElse (linkedDoc.WorksharingCentralGUID = System.Guid.Empty AndAlso linkedDoc.Title = CurrentLinkedDoc.Title) Then
                                                                                    TransformationMatrix = linkedModel.GetTotalTransform
                                                                                    Exit For
                                                                                End If
                                                                            Catch ex As Exception
                                                                                If linkedDoc.Title = CurrentLinkedDoc.Title Then
                                                                                    TransformationMatrix = linkedModel.GetTotalTransform
                                                                                    Exit For
                                                                                End If
                                                                            End Try
                                                                        End If
                                                                    End If
                                                                Catch ex As Exception
                                                                End Try
                                                            Next

                                                            If TransformationMatrix IsNot Nothing Then
                                                                ' The loop is moved in place by the full link
                                                                ' transform; without a matching instance it is left
                                                                ' in link coordinates.
                                                                CurrentLoop.Transform(TransformationMatrix)
                                                            End If

                                                        End If

                                                        Dim DependentViewCropManager As ViewCropRegionShapeManager = DependentView.GetCropRegionShapeManager

                                                        ' When the linked view has no crop shape,
                                                        ' CurrentLoop stays Nothing and the dependent view
                                                        ' keeps the crop it inherited from its parent.
                                                        If CurrentLoop IsNot Nothing Then
                                                            DependentViewCropManager.SetCropShape(CurrentLoop)
                                                        End If


                                                    Catch ex As Exception
                                                        Dim stophere As String = ""
                                                    End Try
                                                    Exit For
                                                End If
                                            Catch ex As Exception
                                                Dim stophere As String = ""
                                            End Try
                                        End If
                                    Next

                                End If
                            End If
                        Catch ex As Exception
                            ' The crop warning is added once however many views fail, and Trim
                            ' removes the leading line break when it is the first message.
                            Dim CropWarning As String = "Scope box or crop region could not be set for some dependent views."
                            If Not WarningMessage.Contains(CropWarning) Then WarningMessage = (WarningMessage & vbNewLine & CropWarning).Trim()
                        End Try
                    Next
                End If
                Catch ex As Exception
                    Dim stophere As String = ""
                End Try
            End If
        Next

        ProgressBottomLabel.Text = "Idle..."
        ProgressBarBottom.Value = 0
        ProgressBottomLabel.Visible = False
        ProgressBarBottom.Visible = False

        ' The progress controls are reset before the commit, and the commit runs even when some
        ' rows threw, so views created before an error are kept.
        ViewTransaction.Commit()

        ' The project view lists are rebuilt after the commit so the new dependent views appear in
        ' the form.
        RefreshProjectViewsLists(ManageViewportLocationsCheckBox.Checked)

        ' A warning is shown only when at least one rename or crop step failed.
        If WarningMessage <> "" Then
            MsgBox("Finished creating dependent views." & vbNewLine & vbNewLine & WarningMessage, MsgBoxStyle.OkOnly, "Create Dependent Views")
        Else
            MsgBox("Finished creating dependent views.", MsgBoxStyle.OkOnly, "Create Dependent Views")
        End If

    End Sub

#End Region
End Class
