' Builds dependent plan views from scope boxes, removes the dependents of chosen parent views,
' copies named scope boxes from a linked model into the host, lists a linked view's dependents
' with how each is cropped, and loads the template data grids once. Every model change runs inside
' a Transaction on MyDoc that is committed before the related lists are refreshed. The parent-view
' grid is read by row: column 0 holds a view name and column 4 its element id. The shared
' DoneInitializing flag is set to False while grids or combo boxes are changed in code, so
' handlers that check it do nothing during those changes.
Option Strict Off
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Math
Imports System.Convert
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.DB.Mechanical


Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' For each selected parent row, makes one dependent view per checked scope box name, names it
    ''' "Parent - ScopeBox" and points its scope box parameter at the scope box in MyDoc with that
    ''' name; failures inside a row are caught and the next row is processed.
    ''' </summary>
    Private Sub CreateDependentsFromScopeBoxes()
        ' A selected cell selects its whole row, so clicking any cell of a row counts as choosing
        ' that parent view; only SelectedRows is read after this.
        For Each CurrentCell As DataGridViewCell In SelectParentViewsDataGridView.SelectedCells
            SelectParentViewsDataGridView.Rows(CurrentCell.RowIndex).Selected = True
        Next
        If SelectParentViewsDataGridView.SelectedRows.Count = 0 Then
            MsgBox("Select Parent Views", MsgBoxStyle.OkOnly, "Select Parent Views")
            Exit Sub
        End If
        Dim ErrMes As String = ""

        ' One transaction covers every duplication, so all new views are committed together at the
        ' end.
        Dim myTransaction As Transaction = New Transaction(MyDoc, "Create Dependent Views")
        myTransaction.Start()

        ProgressBottomLabel.Text = "Creating views.."
        ' The value is raised once per selected row, before the empty-id check, so the bar reaches
        ' its maximum even when rows are skipped.
        ProgressBarBottom.Maximum = SelectParentViewsDataGridView.SelectedRows.Count
        ProgressBarBottom.Value = 0
        ProgressBottomLabel.Visible = True
        ProgressBarBottom.Visible = True

        ProgressBottomLabel.Refresh()
        For Each CurrentRow As DataGridViewRow In SelectParentViewsDataGridView.SelectedRows
            ProgressBarBottom.Value += 1
            ProgressBarBottom.Refresh()
            'just check 4, the name column will already be set if a match was found
            If CurrentRow.Cells(4).EditedFormattedValue = "" Then Continue For
            ' Column 4 text is parsed as an integer element id of the parent view in MyDoc.
            Dim myElementID As ElementId = New ElementId(CInt(CurrentRow.Cells(4).EditedFormattedValue))
            Dim CurrentView As View = MyDoc.GetElement(myElementID)
            Try
                ' The id must still resolve to a view whose name equals column 0, otherwise the
                ' row is skipped; a Nothing view throws here and the outer Catch moves on to the
                ' next row.
                If CurrentRow.Cells(0).Value.ToString = CurrentView.Name Then

                    For Each ValueCheck As String In ProjectScopeBoxesCheckedListBox.CheckedItems
                        ' Each checked scope box gives its own dependent, e.g. parent "Level 1"
                        ' with "A" and "B" checked yields "Level 1 - A" and "Level 1 - B".
                        Dim NewElementID As ElementId = CurrentView.Duplicate(ViewDuplicateOption.AsDependent)
                        Dim NewView As View = MyDoc.GetElement(NewElementID)
                        Try
                            NewView.Name = CurrentView.Name & " - " & ValueCheck
                        Catch ex As Exception
                            ' When the name cannot be set, such as when it is already in use, the
                            ' new dependent is deleted so no wrongly named copy stays, and the
                            ' GoTo skips scope box assignment for this item only; ErrMes is
                            ' overwritten each time, so one message covers any number of such
                            ' failures.
                            MyDoc.Delete(NewView.Id)
                            ErrMes = "Dependent view name already exists for some elements.  Duplicate views were not created."
                            GoTo ViewNameExists_Continue

                        End Try
                        Try
                            ' VIEWER_VOLUME_OF_INTEREST_CROP is the view's scope box parameter;
                            ' the scope boxes of MyDoc are collected again for every new view.
                            Dim myParameter As Parameter = NewView.Parameter(BuiltInParameter.VIEWER_VOLUME_OF_INTEREST_CROP)
                            Dim myCollection As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_VolumeOfInterest, MyDoc)
                            For Each ScopeBoxElement As Element In myCollection
                                ' Names are compared exactly and the first match wins; when no
                                ' scope box has the name, the parameter keeps the value
                                ' duplication gave it.
                                If ScopeBoxElement.Name = ValueCheck Then
                                    myParameter.Set(ScopeBoxElement.Id)
                                    Exit For
                                End If
                            Next
                        Catch ex As Exception
                        End Try
' Placed at the end of the loop body so a naming failure goes straight to the next checked scope
' box.
ViewNameExists_Continue:
                    Next
                End If
            Catch

            End Try
        Next
        ProgressBottomLabel.Text = "Idle..."
        ProgressBarBottom.Value = 0
        ProgressBottomLabel.Visible = False
        ProgressBarBottom.Visible = False
        ' The commit comes before RefreshProjectViewsLists so the refreshed lists can include the
        ' new dependents.
        myTransaction.Commit()
        RefreshProjectViewsLists(ManageViewportLocationsCheckBox.Checked)
        If ErrMes <> "" Then
            MsgBox("Finished creating dependent views." & vbCrLf & vbCrLf & ErrMes, MsgBoxStyle.OkOnly, "Create Dependent Views")
        Else
            MsgBox("Finished creating dependent views.", MsgBoxStyle.OkOnly, "Create Dependent Views")
        End If


    End Sub

    ''' <summary>
    ''' Collects the dependent view ids of every non-template floor, ceiling, area or engineering
    ''' plan whose name matches a selected row, then deletes them all in one transaction.
    ''' </summary>
    Private Sub RemoveDependentsButton_Click(sender As Object, e As EventArgs) Handles RemoveDependentsButton.Click
        For Each CurrentCell As DataGridViewCell In SelectParentViewsDataGridView.SelectedCells
            SelectParentViewsDataGridView.Rows(CurrentCell.RowIndex).Selected = True
        Next
        If SelectParentViewsDataGridView.SelectedRows.Count = 0 Then
            MsgBox("Select Parent Views", MsgBoxStyle.OkOnly, "Select Parent Views")
            Exit Sub
        End If

        ' All views of MyDoc are gathered up front and filtered by type and name in the loop
        ' below.
        Dim AllProjectViews As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_Views, MyDoc)
        Dim ViewIDS As List(Of ElementId) = New List(Of ElementId)

        ViewIDS.Clear()

        Dim myTransaction As Transaction = New Transaction(MyDoc, "Remove Dependent Views")
        myTransaction.Start()

        For Each CurrentElement As Element In AllProjectViews
            Dim CurrentView As View = TryCast(CurrentElement, View)

            If CurrentView IsNot Nothing Then
                ' Only these four plan types can be parents here; every other view type is
                ' skipped.
                If (CurrentView.ViewType = ViewType.FloorPlan Or
                  CurrentView.ViewType = ViewType.CeilingPlan Or
                  CurrentView.ViewType = ViewType.AreaPlan Or
                  CurrentView.ViewType = ViewType.EngineeringPlan) = False Then
                    Continue For
                End If

                If CurrentView.IsTemplate Then Continue For

                For Each currentRow As DataGridViewRow In SelectParentViewsDataGridView.SelectedRows
                    ' Matching is by name, so when several plan views share a name, e.g. a floor
                    ' plan and a ceiling plan both called "Level 1", the dependents of each are
                    ' collected.
                    If currentRow.Cells(0).Value.ToString = CurrentElement.Name Then

                        Try

                            Dim AllDependentViewIDS As ICollection(Of ElementId) = CurrentView.GetDependentViewIds
                            For Each AllDependent As ElementId In AllDependentViewIDS
                                ViewIDS.Add(AllDependent)
                            Next
                        Catch ex As Exception
                            Dim temp = ""
                        End Try
                        Exit For
                    End If
                Next
            End If
        Next
        ' Deleting only after the scan keeps the view collection unchanged while it is enumerated;
        ' each failed delete shows its own message box and the loop goes on.
        For Each ID As ElementId In ViewIDS
            Try
                MyDoc.Delete(ID)
            Catch ex As Exception
                MsgBox("Cannot delete the active view", MsgBoxStyle.OkOnly, "Cannot Delete View")
            End Try
        Next
        ' Views that were deleted stay deleted even when other deletes failed, since the
        ' transaction is always committed.
        myTransaction.Commit()
        RefreshProjectViewsLists(ManageViewportLocationsCheckBox.Checked)
        MsgBox("Finished Removing dependent views.", MsgBoxStyle.OkOnly, "Remove Dependent Views")
    End Sub

    ''' <summary>
    ''' Copies scope boxes with the given names from the document chosen in LinkedModelComboBox into
    ''' MyDoc, then moves and rotates each copy by the total transform of that model's link instance
    ''' in MyDoc so it lines up with the placed link.
    ''' </summary>
    Private Sub CopyScopeBoxesFromListOfNames(ListOfScopeBoxNames As List(Of String))
        Dim myMod1Document As Document = GetDocumentFromDocumentName(LinkedModelComboBox.Text)
        Dim AllScopeBoxes As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_VolumeOfInterest, myMod1Document)
        Dim myCopyFromPoint As New XYZ(0, 0, 0)
        Dim angle As Double = 0.0
        Dim myRotationTransform As Transform
        ' Gathers the link instances placed in MyDoc, to find the instance of the chosen model.
        Dim collector As New FilteredElementCollector(MyDoc)
        Dim collection As IList(Of Element) = collector.OfCategory(BuiltInCategory.OST_RvtLinks) _
                .OfClass(GetType(RevitLinkInstance)).ToElements

        For Each MyElement As Element In collection
            Try
                Dim myRvig = TryCast(MyElement, Autodesk.Revit.DB.RevitLinkInstance)
                If myRvig IsNot Nothing Then
                    Dim myLinkDoc As Document = myRvig.GetLinkDocument
                    If myLinkDoc IsNot Nothing Then
                        Try
                            ' A link is matched by its central model GUID, and by title too when that
                            ' GUID is empty; if that read or compare throws, the catch matches by
                            ' document title instead.
                            If myLinkDoc.WorksharingCentralGUID = myMod1Document.WorksharingCentralGUID AndAlso (myLinkDoc.WorksharingCentralGUID <> System.Guid.Empty OrElse myLinkDoc.Title = myMod1Document.Title) Then
                                myRotationTransform = myRvig.GetTotalTransform
                                ' Atan2 of the link's X basis gives its rotation about Z in
                                ' radians, e.g. BasisX (0,1,0) gives π/2, a quarter turn.
                                angle = Math.Atan2(myRotationTransform.BasisX.Y, myRotationTransform.BasisX.X) 'as returned Radians
                                ' The first matching instance wins, so when the model is placed
                                ' more than once only that instance's transform is used.
                                Exit For
                            End If
                        Catch ex As Exception
                            ' When the GUID test throws, only the titles are compared.
                            If myLinkDoc.Title = myMod1Document.Title Then
                                myRotationTransform = myRvig.GetTotalTransform
                                angle = Math.Atan2(myRotationTransform.BasisX.Y, myRotationTransform.BasisX.X) 'as returned Radians
                                Exit For
                            End If
                        End Try
                    End If
                End If
            Catch ex As Exception
            End Try
        Next
        Dim myTransaction As Transaction = New Transaction(MyDoc, "Scope Box Copy From Link")
        myTransaction.Start()
        Dim myListIDS As New List(Of ElementId)
        ' Each name takes the first scope box in the linked document with that name; names with no
        ' match add nothing, and a name listed twice adds the same id twice.
        For Each Item As String In ListOfScopeBoxNames
            For Each element As Element In AllScopeBoxes
                If element.Name = Item Then
                    myListIDS.Add(element.Id)
                    Exit For
                End If
            Next
        Next
        Dim ListOfNewIDS As ICollection(Of ElementId)
        Try
            ' A Nothing transform copies the elements at their internal coordinates; if the copy
            ' throws, a message is shown, ListOfNewIDS stays Nothing, and the loop below throws
            ' into its empty Catch.
            ListOfNewIDS = ElementTransformUtils.CopyElements(myMod1Document, myListIDS, MyDoc, Nothing, New CopyPasteOptions())
        Catch ex As Exception
            MsgBox("Unable to Copy Scope Boxes from Linked Model")
        End Try
        Try
            For Each ID As ElementId In ListOfNewIDS
                Dim currentElement As Element = MyDoc.GetElement(ID)
                ' Mapping the origin through the transform gives the link's translation, e.g. a
                ' link whose origin is (10,5,0) moves each copy by (10,5,0); if no instance
                ' matched, the transform is Nothing and this throws, so nothing is moved.
                Dim EndPoint As XYZ = New XYZ(0, 0, 0)
                EndPoint = myRotationTransform.OfPoint(EndPoint)
                MoveAtoB(MyDoc, currentElement, New XYZ(0, 0, 0), EndPoint)
                Dim OriginPoint As XYZ = myRotationTransform.Origin
                ' A vertical axis through the link origin; moving first and then rotating about
                ' that point gives the same result as applying the link's rotation about Z and
                ' then its translation.
                Dim RotationLine As Line = Line.CreateBound(New XYZ(OriginPoint.X, OriginPoint.Y, 0), New XYZ(OriginPoint.X, OriginPoint.Y, 1))
                ElementTransformUtils.RotateElement(MyDoc, ID, RotationLine, angle)
            Next
        Catch ex As Exception
            Dim temp = ""
        End Try

        ' The transaction is committed even when the copy or placement failed.
        myTransaction.Commit()

        RefreshCurrentScopeBoxesLists()
    End Sub

    ''' <summary>
    ''' Moves an element by the vector from myPoint1 to myPoint2; tags and conduits are left where
    ''' they are, wires move through their location curve, and other elements move only when not
    ''' pinned; the function never sets a result, so it returns False in every case.
    ''' </summary>
    Public Function MoveAtoB(ByVal myDoc As Document, ByVal currentElement As Element,
myPoint1 As XYZ, myPoint2 As XYZ) As Boolean
        ' Return Nothing in a Boolean function yields False, so equal points mean no move.
        If myPoint1.IsAlmostEqualTo(myPoint2) Then
            Return Nothing
        End If

        Dim mySnap As ObjectSnapTypes = ObjectSnapTypes.Endpoints Or ObjectSnapTypes.Midpoints Or ObjectSnapTypes.Nearest Or ObjectSnapTypes.WorkPlaneGrid Or ObjectSnapTypes.Intersections Or ObjectSnapTypes.Centers
        Dim newPoint As XYZ
        Dim myTag As IndependentTag = TryCast(currentElement, IndependentTag)
        Dim myWire As Electrical.Wire = TryCast(currentElement, Autodesk.Revit.DB.Electrical.Wire)
        Dim myConduit As Electrical.Conduit = TryCast(currentElement, Autodesk.Revit.DB.Electrical.Conduit)
        If myTag Is Nothing And myConduit Is Nothing Then
            ' The displacement is point 2 minus point 1, e.g. (0,0,0) to (10,5,0) gives (10,5,0).
            newPoint = New XYZ(myPoint2.X - myPoint1.X, myPoint2.Y - myPoint1.Y, myPoint2.Z - myPoint1.Z)
            If myWire Is Nothing Then
                If Not currentElement.Pinned Then
                    ElementTransformUtils.MoveElement(myDoc, currentElement.Id, newPoint)
                End If
            Else
                ' Wires are shifted by their location curve rather than by MoveElement, and the
                ' Pinned flag is not checked for them.
                Dim lc = TryCast(currentElement.Location, LocationCurve)
                lc.Move(newPoint)
            End If
        End If

    End Function

    ''' <summary>
    ''' Fills DependentNamesDataGridView for the view named in column 0 of the current row: finds
    ''' the first non-template plan view with that name in the chosen linked document and adds one
    ''' row per dependent, or one row for the view itself when it has none.
    ''' </summary>
    Private Sub LinkedDependentViewsForReferenceDataGridView_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles LinkedDependentViewsForReferenceDataGridView.CellEnter
        If Not (DoneInitializing) Then Exit Sub
        Dim myCellValue As String = LinkedDependentViewsForReferenceDataGridView.Rows(LinkedDependentViewsForReferenceDataGridView.CurrentCell.RowIndex).Cells(0).Value.ToString
        If LinkedModelComboBox.Text = "" Then Exit Sub
        Dim myMod1Document As Document = GetDocumentFromDocumentName(LinkedModelComboBox.Text)
        Dim FirstCheckViews As ICollection(Of Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_Views, myMod1Document)
        ' The flag is False only while the grid is cleared, so handlers that check it ignore the
        ' row changes Clear causes.
        DoneInitializing = False
        DependentNamesDataGridView.Rows.Clear()
        DoneInitializing = True
        For Each element As Element In FirstCheckViews
            Dim CurrentView As View = TryCast(element, View)
            If CurrentView IsNot Nothing Then
                If (CurrentView.ViewType = ViewType.FloorPlan Or
                  CurrentView.ViewType = ViewType.CeilingPlan Or
                  CurrentView.ViewType = ViewType.AreaPlan Or
                  CurrentView.ViewType = ViewType.EngineeringPlan) = False Then
                    Continue For
                End If

                If CurrentView.IsTemplate Then Continue For

                Try
                    If CurrentView.Name = myCellValue Then
                        Dim AllDependentViewIDS As ICollection(Of ElementId) = CurrentView.GetDependentViewIds
                        Dim ViewAttachment As String = ""
                        For Each AllDependent As ElementId In AllDependentViewIDS
                            Dim TheElement As Element = myMod1Document.GetElement(AllDependent)
                            Dim TheName As String = TheElement.Name
                            'look to find dependent view scope box
                            Dim myDependentView As View = TryCast(TheElement, View)
                            If myDependentView IsNot Nothing Then
                                Dim myParameter As Parameter = myDependentView.Parameter(BuiltInParameter.VIEWER_VOLUME_OF_INTEREST_CROP)
                                Dim TheID As ElementId = Nothing
                                If myParameter IsNot Nothing Then
                                    TheID = myParameter.AsElementId()
                                End If
                                Dim newElement As Element = Nothing
                                If TheID IsNot Nothing Then
                                    newElement = myMod1Document.GetElement(TheID)
                                End If
                                Dim ScopeBoxName As String = ""
                                If newElement IsNot Nothing Then
                                    ScopeBoxName = newElement.Name
                                End If
                                If ScopeBoxName <> "" Then
                                    ViewAttachment = "[Scope Box]:" & ScopeBoxName
                                    ' A dependent whose name contains its scope box name is shown
                                    ' by the scope box name alone, e.g. "Level 1 - North" with box
                                    ' "North" shows "North", which matches the naming used when
                                    ' dependents are created.
                                    If TheName.Contains(ScopeBoxName) Then
                                        TheName = ScopeBoxName
                                    End If
                                Else
                                    ' With no scope box, ShapeSet tells a non-rectangular crop
                                    ' shape apart from the ordinary crop region, and the row is
                                    ' labelled with the view name.
                                    Dim myCrop As ViewCropRegionShapeManager = myDependentView.GetCropRegionShapeManager
                                    If myCrop.ShapeSet Then
                                        ViewAttachment = "[CustomCropShape]:" & TheElement.Name
                                    Else
                                        ViewAttachment = "[CropRegionOfLink]:" & TheElement.Name
                                    End If
                                End If


                            End If
                            ' A dependent that is not a View still gets a row, with an empty
                            ' attachment text.
                            DependentNamesDataGridView.Rows.Add({TheName, ViewAttachment})
                        Next
                        If AllDependentViewIDS.Count = 0 Then
                            'also add to the list the view itself's scope box
                            Dim theName As String = element.Name
                            Dim myParameter As Parameter = element.Parameter(BuiltInParameter.VIEWER_VOLUME_OF_INTEREST_CROP)
                            Dim TheID As ElementId = Nothing
                            If myParameter IsNot Nothing Then
                                TheID = myParameter.AsElementId()
                            End If
                            Dim newElement As Element = Nothing
                            If TheID IsNot Nothing Then
                                newElement = myMod1Document.GetElement(TheID)
                            End If
                            Dim ScopeBoxName As String = ""
                            If newElement IsNot Nothing Then
                                ScopeBoxName = newElement.Name
                            End If
                            If ScopeBoxName <> "" Then
                                ViewAttachment = "[Scope Box]:" & ScopeBoxName
                                If theName.Contains(ScopeBoxName) Then
                                    theName = ScopeBoxName
                                End If
                            Else
                                Dim myCrop As ViewCropRegionShapeManager = CurrentView.GetCropRegionShapeManager
                                If myCrop.ShapeSet Then
                                    ViewAttachment = "[CustomCropShape]:" & element.Name
                                Else
                                    ViewAttachment = "[CropRegionOfLink]:" & element.Name
                                End If
                            End If

                            DependentNamesDataGridView.Rows.Add({theName, ViewAttachment})
                        End If

                        ' Only the first view with the matching name is used; an exception inside
                        ' leaves the rows already added and ends processing of that view.
                        Exit For
                    End If
                Catch ex As Exception
                    Dim temp = ""
                End Try
            End If
        Next
    End Sub

    ''' <summary>
    ''' Runs its setup only while SelectedTemplateTextBox is empty: takes the first recent template
    ''' path, writes the embedded data resource to it when needed, loads the level mapper and
    ''' template arrays, fills both template combo boxes and refreshes the view and sheet lists.
    ''' </summary>
    Private Sub InitializeSheetAndViewTemplateGridsIfNotSet()
        If SelectedTemplateTextBox.Text <> "" Then Exit Sub 'grids were already initialized

        Dim RecentTemplates As List(Of String) = GetRecentTemplatesListFromIni()
        ' The first entry of the recent list is always used, so the list needs at least one entry.
        MyFilePath = RecentTemplates(0)
        ' The empty Then branch keeps an existing file only when the user's domain differs from
        ' the fixed name; a missing file, or that domain, makes the resource be written over the
        ' path.
        If System.IO.File.Exists(MyFilePath) = True And Environment.UserDomainName.ToUpper <> "EXAMPLEDOMAIN" Then
        Else
            Try
                System.IO.File.WriteAllBytes(MyFilePath, My.Resources.View_And_Sheet_Creator_Data)
            Catch ex As Exception
                ' A locked file is told apart from other write failures by the "cannot access"
                ' text of the exception message.
                If ex.Message.Contains("cannot access") Then

                    MsgBox("Excel File is in use: '" & MyFilePath & "'." & vbCrLf & vbCrLf &
                               "Please close the current Excel file before overwriting it.", MsgBoxStyle.OkOnly, "File In Use")
                Else
                    MsgBox("Failed to create new Excel File: " & MyFilePath & " from template." & vbCrLf & "Error: " & ex.ToString)
                End If
            End Try

        End If

        DoneInitializing = False

        SetupLevelMapper()
        SetTemplateArraysFromExcel(MyFilePath)
        ' Set to False again right before the combo boxes are cleared and filled, so those changes
        ' do not run handlers that check the flag.
        DoneInitializing = False
        SelectedTemplateTextBox.Items.Clear()
        SelectedTemplateOnViewTabComboBox.Items.Clear()
        For Each value In RecentTemplates
            SelectedTemplateTextBox.Items.Add(value)
            SelectedTemplateOnViewTabComboBox.Items.Add(value)
        Next
        SelectedTemplateTextBox.Text = MyFilePath
        SelectedTemplateOnViewTabComboBox.Text = MyFilePath
        ' Set back to True before the refresh calls, so events raised by refreshing the lists are
        ' handled normally.
        DoneInitializing = True
        RefreshViewListFromModifiedTemplate()
        RefreshSheetListFromModifiedTemplate()

    End Sub

End Class
