' Builds and applies parameter-value matches between elements of two open Revit documents for the
' form's Parameter Matches grid. RefreshAfterTreeview2 narrows the second model's elements to the
' category, family or type picked in TreeView2, fills both second-side parameter combo boxes, and
' then calls RefreshParameterMapsDataGrid. That refresh reads the chosen parameter values into
' Parameter1ValueListMap and Parameter2ValueListMap, pairs entries whose value strings are equal,
' and fills the grid with matched rows and, optionally, unmatched rows. The accept handlers turn
' the selected grid pairs into new ElementMap entries in AllElementMaps, write the maps file, and
' rebuild the sort-parameter list. The refresh reads FilteredElement1List as it already stands,
' and because it pumps messages while working, a generation counter lets an older pass stop once a
' newer one has started.
Imports System.ComponentModel

Partial Public Class PLink
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Counts refresh passes. Each RefreshParameterMapsDataGrid call increments it and keeps its
    ''' own copy, so a pass that sees a different value after Application.DoEvents knows that a
    ''' nested call has already rebuilt the value lists and the grid, and it exits instead of adding
    ''' rows to a grid that has been rebuilt.
    ''' </summary>
    Private ParameterMapsRefreshGeneration As Integer = 0

    ''' <summary>
    ''' Filters the second document to the TreeView2 selection and reloads the second-side parameter
    ''' lists. Node level 0 is a category, level 1 a family under it and level 2 a type under that
    ''' family, so the category name always comes from the root of the selected path.
    ''' TreeView2.SelectedNode must be set before this runs.
    ''' </summary>
    Private Sub RefreshAfterTreeview2()
        Dim OtherDocGtools As New GeneralTools
        Dim CatString As String = ""
        ' Walks up to the level-0 ancestor to get the category text. A node deeper than level 2
        ' leaves CatString empty, so no category filter is applied.
        If TreeView2.SelectedNode.Level = 0 Then
            CatString = TreeView2.SelectedNode.Text
        ElseIf TreeView2.SelectedNode.Level = 1 Then
            CatString = TreeView2.SelectedNode.Parent.Text
        ElseIf TreeView2.SelectedNode.Level = 2 Then
            CatString = TreeView2.SelectedNode.Parent.Parent.Text
        End If

        Dim Cat As Autodesk.Revit.DB.Category = Nothing
        ' When the name resolves to a category, the collector below is narrowed by it before the
        ' loop, so the slower name comparisons run on fewer elements. If it does not resolve, Cat
        ' stays Nothing and every non-type element of the document is collected.
        If CatString <> "" Then Cat = OtherDocGtools.GetCategoryFromString(CatString, MyApp)

        Dim OtherDoc As Autodesk.Revit.DB.Document = GetDocumentFromDocumentName(Model2ComboBox.Text)
        ' The second document is looked up by the name shown in Model2ComboBox, and the same
        ' lookup is repeated for each name comparison in the loop below.
        Dim AllElems2Collector As New Autodesk.Revit.DB.FilteredElementCollector(OtherDoc)
        Dim AllElems2 As ICollection(Of Autodesk.Revit.DB.Element)
        If Cat IsNot Nothing Then
            Dim CatFilter As New Autodesk.Revit.DB.ElementCategoryFilter(Cat.Id) 'declare a category filter
            ' Only instances are collected, because element types are excluded. The category
            ' filter runs inside Revit before the elements are returned as a list.
            AllElems2 = AllElems2Collector.WhereElementIsNotElementType.WherePasses(CatFilter).ToElements
        Else
            AllElems2 = AllElems2Collector.WhereElementIsNotElementType.ToElements
        End If

        ' FilteredElement2List is shared form state. It is rebuilt from scratch here and read
        ' later by RefreshParameterMapsDataGrid and by the parameter-list builder.
        FilteredElement2List.Clear()
        ProgressBar1.Maximum = AllElems2.Count
        ProgressBar1.Value = 0
        ProgressTextBox.Text = "Getting parameters of families and types..."
        Dim Count As Integer = 0
        For Each Elem2 As Autodesk.Revit.DB.Element In AllElems2
            Count = Count + 1
            ProgressBar1.Maximum = AllElems2.Count
            ProgressBar1.Value = Count
            ' Repainting and pumping messages only every 1000 elements keeps the form responsive
            ' without paying that cost per element. For example, with 2500 elements the pumps
            ' happen at 1000 and 2000.
            If Count Mod 1000 = 0 Then
                ProgressBar1.Refresh()
                Application.DoEvents()
            End If

            ' The category, family and type names are still compared here. For a type node, an
            ' element is kept only when its category, family and type strings all equal the node's
            ' grandparent, parent and own text.
            If TreeView2.SelectedNode.Level = 0 Then
                If OtherDocGtools.GetMainCategoryString(Elem2, GetDocumentFromDocumentName(Model2ComboBox.Text)) = TreeView2.SelectedNode.Text Then
                    FilteredElement2List.Add(Elem2)
                End If
            ElseIf TreeView2.SelectedNode.Level = 1 Then
                If OtherDocGtools.GetMainCategoryString(Elem2, GetDocumentFromDocumentName(Model2ComboBox.Text)) = TreeView2.SelectedNode.Parent.Text Then
                    If OtherDocGtools.GetFamilyStringFromElement(Elem2, GetDocumentFromDocumentName(Model2ComboBox.Text)) = TreeView2.SelectedNode.Text Then
                        FilteredElement2List.Add(Elem2)
                    End If
                End If
            ElseIf TreeView2.SelectedNode.Level = 2 Then
                If OtherDocGtools.GetMainCategoryString(Elem2, GetDocumentFromDocumentName(Model2ComboBox.Text)) = TreeView2.SelectedNode.Parent.Parent.Text Then
                    If OtherDocGtools.GetFamilyStringFromElement(Elem2, GetDocumentFromDocumentName(Model2ComboBox.Text)) = TreeView2.SelectedNode.Parent.Text Then
                        If OtherDocGtools.GetTypeStringFromElement(Elem2, GetDocumentFromDocumentName(Model2ComboBox.Text)) = TreeView2.SelectedNode.Text Then
                            FilteredElement2List.Add(Elem2)
                        End If
                    End If
                End If
            End If
        Next

        ProgressTextBox.Text = "Getting parameters of families and types..."
        Application.DoEvents()

        'Get List of Parameters based on FilteredElement2List and populate the Comboboxes
        Elem2ParameterCombobox.Items.Clear()
        Elem2ParameterCombobox2.Items.Clear()
        ' The parameter names are built from the filtered elements (an empty map list, no side
        ' name and True), and the same array fills both second-side combo boxes. The empty item
        ' added after each list lets the user clear that box.
        Dim ParamList As String() = GetListOfPropertiesAndParametersFromElementMap(New List(Of ElementMap), "", True, FilteredElement2List)
        Elem2ParameterCombobox.Items.AddRange(ParamList)
        Elem2ParameterCombobox.Items.Add("")
        Elem2ParameterCombobox2.Items.AddRange(ParamList)
        Elem2ParameterCombobox2.Items.Add("")

        'Update Parameter Map Lists and repopulate the Parameter Matches DataGrid
        If Elem2ParameterCombobox.Text = "" And Parameter2ValueListMap.Count = 0 Then
            RefreshParameterMapsDataGrid("")
        Else
            If Elem1ParameterComboBox.Text = "" And Parameter1ValueListMap.Count > 0 Then
                RefreshParameterMapsDataGrid("Both")
            Else
                RefreshParameterMapsDataGrid("2")
            End If
        End If

        'Reset Progress bar and status message
        ProgressBar1.Value = 0
        ProgressTextBox.Text = "Idle..."
    End Sub

    ''' <summary>
    ''' Mirrors Elem2ParameterCombobox_SelectedIndexChanged. Side 1 is recomputed, and side 2 is
    ''' also recomputed when it has no parameter chosen but still holds values.
    ''' </summary>
    Private Sub Elem1ParameterComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Elem1ParameterComboBox.SelectedIndexChanged
        If Elem2ParameterCombobox.Text = "" And Parameter2ValueListMap.Count > 0 Then
            RefreshParameterMapsDataGrid("Both")
        Else
            RefreshParameterMapsDataGrid("1")
        End If
    End Sub

    ''' <summary>
    ''' Recomputes the requested value lists ('1', '2' or 'Both'; any other string rebuilds none)
    ''' and redraws the grid from them. A match is exact string equality of SortingParameter, tested
    ''' for every pair, so the work grows with the product of the two list sizes. When both
    ''' parameter boxes are empty, the grid is only cleared and both lists are left as they are.
    ''' </summary>
    Private Sub RefreshParameterMapsDataGrid(ListToReset As String)
        ' The generation is taken before the early exit, so even a call that only clears the grid
        ' stops an older pass that is paused inside DoEvents.
        ParameterMapsRefreshGeneration = ParameterMapsRefreshGeneration + 1
        Dim ThisRefreshGeneration As Integer = ParameterMapsRefreshGeneration
        If Elem1ParameterComboBox.Text = "" And Elem2ParameterCombobox.Text = "" Then
            ParameterMatchesDataGridView.Rows.Clear()
            Exit Sub
        End If

        Dim GTools As New GeneralTools

        'Populate Parameter 2 Value List
        If ListToReset = "2" Or ListToReset = "Both" Then
            ' The side-2 list is refilled with one ElementMap for each element that yields a
            ' value. Each map holds only the destination document name, id and UniqueId, plus the
            ' value in SortingParameter.
            Parameter2ValueListMap.Clear()
            ProgressBar1.Maximum = FilteredElement2List.Count
            ProgressBar1.Value = 0
            ProgressTextBox.Text = "Getting parameters values..."
            Dim Count As Integer = 0
            For Each E2 As Autodesk.Revit.DB.Element In FilteredElement2List
                Count = Count + 1
                ProgressBar1.Value = Count
                ' The progress bar is repainted and messages are pumped every 100 elements in
                ' these value loops.
                If Count Mod 100 = 0 Then
                    ProgressBar1.Refresh()
                    Application.DoEvents()
                End If

                Dim Result2 As String
                ' 'Either' and MyDoc are passed to GeneralTools unchanged, and the value is read
                ' in the document named by Model2ComboBox.
                Result2 = GTools.GetParameterOrPropertyValue(E2, Elem2ParameterCombobox.Text, GetDocumentFromDocumentName(Model2ComboBox.Text), "Either", MyDoc)

                ' An element with an empty primary value is skipped. When a second parameter is
                ' chosen, its value must also be non-empty, and the two are joined as 'A, B'; for
                ' example, values 'L1' and '200' give the key 'L1, 200'. Both sides must combine
                ' their values the same way for their keys to be equal.
                If Result2 = "" Then
                    Continue For
                ElseIf Elem2ParameterCombobox2.Text <> "" Then
                    Dim Result2B As String = GTools.GetParameterOrPropertyValue(E2, Elem2ParameterCombobox2.Text, GetDocumentFromDocumentName(Model2ComboBox.Text), "Either", MyDoc)
                    If Result2B = "" Then
                        Continue For
                    Else
                        Result2 = Result2 & ", " & Result2B & ""
                    End If
                End If

                Dim NewE2elemMap As New ElementMap
                NewE2elemMap.DestinationDocumentName = Model2ComboBox.Text
                NewE2elemMap.DestinationID = E2.Id.ToString
                NewE2elemMap.DestinationUniqueID = E2.UniqueId.ToString
                NewE2elemMap.SortingParameter = Result2
                Parameter2ValueListMap.Add(NewE2elemMap)
            Next
        End If

        'Populate Parameter 1 Value List
        If ListToReset = "1" Or ListToReset = "Both" Then
            ' Side 1 is built the same way from FilteredElement1List and the document named in
            ' Model1ComboBox. It fills only the source fields, so later code reads the source half
            ' from side-1 maps and the destination half from side-2 maps.
            Parameter1ValueListMap.Clear()
            ProgressBar1.Maximum = FilteredElement1List.Count
            ProgressBar1.Value = 0
            ProgressTextBox.Text = "Getting parameters values..."
            Dim Count As Integer = 0
            For Each E1 As Autodesk.Revit.DB.Element In FilteredElement1List
                Count = Count + 1
                ProgressBar1.Value = Count
                If Count Mod 100 = 0 Then
                    ProgressBar1.Refresh()
                    Application.DoEvents()
                End If

                Dim Result1 As String = GTools.GetParameterOrPropertyValue(E1, Elem1ParameterComboBox.Text, GetDocumentFromDocumentName(Model1ComboBox.Text), "Either", MyDoc)
                If Result1 = "" Then
                    Continue For
                ElseIf Elem1ParameterComboBox2.Text <> "" Then
                    Dim Result1B As String = GTools.GetParameterOrPropertyValue(E1, Elem1ParameterComboBox2.Text, GetDocumentFromDocumentName(Model1ComboBox.Text), "Either", MyDoc)
                    If Result1B = "" Then
                        Continue For
                    Else
                        Result1 = Result1 & ", " & Result1B & ""
                    End If
                End If

                Dim NewE1elemMap As New ElementMap
                NewE1elemMap.SourceDocumentName = Model1ComboBox.Text
                NewE1elemMap.SourceID = E1.Id.ToString
                NewE1elemMap.SourceUniqueID = E1.UniqueId.ToString
                NewE1elemMap.SortingParameter = Result1
                Parameter1ValueListMap.Add(NewE1elemMap)
            Next
        End If

        'Clear DataGrid and populate with new matches
        ParameterMatchesDataGridView.Rows.Clear()
        ' Column 0 holds the source element id, columns 1 and 2 hold the two value strings, and
        ' column 3 holds the destination id. The accept handlers read columns 0 and 3 back to find
        ' the pairs.
        ParameterMatchesDataGridView.Columns.Item(1).HeaderText = Elem1ParameterComboBox.Text
        ParameterMatchesDataGridView.Columns.Item(2).HeaderText = Elem2ParameterCombobox.Text
        ' When side 1 has values, the rows are driven from side 1. Each side-1 entry gets one row
        ' for each side-2 entry with an equal value, so a value shared by two elements on each
        ' side gives four rows. Otherwise the rows are driven from side 2 alone.
        If Parameter1ValueListMap.Count > 0 Then
            ProgressBar1.Value = 0
            ProgressBar1.Maximum = Parameter1ValueListMap.Count
            ProgressTextBox.Text = "Searching for Matches..."
            Dim Count As Integer = 0
            For Each ParamMap1 As ElementMap In Parameter1ValueListMap
                Count = Count + 1
                ProgressBar1.Value = Count
                If Count Mod 100 = 0 Then
                    ProgressBar1.Refresh()
                    Application.DoEvents()
                    ' A newer refresh ran while messages were pumped and has rebuilt the lists and grid.
                    If ThisRefreshGeneration <> ParameterMapsRefreshGeneration Then Exit Sub
                End If

                Dim PMatchFound As Boolean = False
                For Each ParamMap2 As ElementMap In Parameter2ValueListMap
                    ' Matched rows are shaded pale green and selected, so an accept right after a
                    ' refresh links every visible match unless the user changes the selection.
                    If ParamMap2.SortingParameter = ParamMap1.SortingParameter Then
                        Dim ExistingElementMap As Boolean = False
                        ' With the hide option, a candidate map is built with the same source and
                        ' destination fields. The row is skipped when AllElementMaps.Contains
                        ' reports the candidate, so the result depends on how ElementMap equality
                        ' compares these fields.
                        If CheckBoxHideExistingLinks.Checked = True Then
                            Dim ReverseElemMap As New ElementMap
                            ReverseElemMap.SourceUniqueID = ParamMap1.SourceUniqueID
                            ReverseElemMap.SourceID = ParamMap1.SourceID
                            ReverseElemMap.SourceDocumentName = ParamMap1.SourceDocumentName
                            ReverseElemMap.DestinationUniqueID = ParamMap2.DestinationUniqueID
                            ReverseElemMap.DestinationID = ParamMap2.DestinationID
                            ReverseElemMap.DestinationDocumentName = ParamMap2.DestinationDocumentName
                            If AllElementMaps.Contains(ReverseElemMap) Then
                                ExistingElementMap = True
                            End If
                        End If
                        If ExistingElementMap = False Then
                            Dim MatchRow As Integer
                            MatchRow = ParameterMatchesDataGridView.Rows.Add(New Object() {ParamMap1.SourceID, ParamMap1.SortingParameter, ParamMap2.SortingParameter, ParamMap2.DestinationID})
                            ParameterMatchesDataGridView.Rows.Item(MatchRow).Cells(1).Style.BackColor = Color.PaleGreen
                            ParameterMatchesDataGridView.Rows.Item(MatchRow).Cells(2).Style.BackColor = Color.PaleGreen
                            ParameterMatchesDataGridView.Rows.Item(MatchRow).Selected = True
                        End If
                        ' This is set even when the row was hidden, so an entry whose only matches
                        ' are existing links also gets no unmatched row.
                        PMatchFound = True
                    End If
                Next

                'Add a line for any missing matches.  This will include parameters that currently have many-to-one relationships.
                If PMatchFound = False And (Parameter2ValueListMap.Count = 0 Or CheckBoxShowMissingMatches.Checked = True) Then
                    Dim AddMissingRow As Boolean = True
                    If CheckBoxHideExistingLinks.Checked = True Then
                        For Each Amap As ElementMap In AllElementMaps
                            If (Amap.SourceUniqueID <> "" And Amap.SourceUniqueID = ParamMap1.SourceUniqueID) Or (Amap.DestinationUniqueID <> "" And Amap.DestinationUniqueID = ParamMap1.SourceUniqueID) Then
                                AddMissingRow = False
                                Exit For
                            End If
                        Next
                    End If
                    ' A side-2 count of 0 overrides AddMissingRow, so when side 2 has no values
                    ' every unmatched side-1 entry is listed, even one that is already linked.
                    If Parameter2ValueListMap.Count = 0 Or AddMissingRow Then
                        Dim NewIndex As Integer = ParameterMatchesDataGridView.Rows.Add(New Object() {ParamMap1.SourceID, ParamMap1.SortingParameter, "", ""})
                    End If
                End If

            Next

            'Add a line with any missing matches from Parameter 2 List.  These items can also include parameters with many-to-many relationships.
            If CheckBoxShowMissingMatches.Checked = True And Parameter2ValueListMap.Count > 0 Then
                ProgressBar1.Value = 0
                ProgressBar1.Maximum = Parameter2ValueListMap.Count
                ProgressTextBox.Text = "Searching for Missing Matches..."
                Count = 0
                For Each ParamMap2 As ElementMap In Parameter2ValueListMap   'Get the current map item whose parameter value is not already part of the datagridview
                    Count = Count + 1
                    ProgressBar1.Value = Count
                    If Count Mod 100 = 0 Then
                        ProgressBar1.Refresh()
                        Application.DoEvents()
                        If ThisRefreshGeneration <> ParameterMapsRefreshGeneration Then Exit Sub
                    End If

                    'Check to see if the current Parameter2 Value is already handled in the Parameter Matches Datagridview
                    Dim Parameter2ValueAlreadyHandled As Boolean = False
                    For Each ParamMap1 As ElementMap In Parameter1ValueListMap  'Cycle through parameter 1 list looking for matches
                        If ParamMap2.SortingParameter = ParamMap1.SortingParameter Then
                            Parameter2ValueAlreadyHandled = True
                            Exit For
                        End If
                    Next
                    If Parameter2ValueAlreadyHandled = False Then  'Check to make sure map is not already in exiting elements before adding it.  Needed for many to many conditions
                        Dim AddMissingRow As Boolean = True
                        If CheckBoxHideExistingLinks.Checked = True Then
                            For Each Amap As ElementMap In AllElementMaps
                                ' Mirrors the side-1 hide check. It tests the destination UniqueId
                                ' against both ends of every existing map, which stops an element
                                ' that is already linked in either direction from showing as
                                ' missing.
                                If (Amap.SourceUniqueID <> "" And Amap.SourceUniqueID = ParamMap2.DestinationUniqueID) Or (Amap.DestinationUniqueID <> "" And Amap.DestinationUniqueID = ParamMap2.DestinationUniqueID) Then
                                    AddMissingRow = False
                                    Exit For
                                End If
                            Next
                        End If
                        If AddMissingRow Then
                            ' A one-sided row leaves columns 0 and 1 empty. The create-button
                            ' check below and the accept screening both depend on this.
                            Dim NewIndex As Integer = ParameterMatchesDataGridView.Rows.Add(New Object() {"", "", ParamMap2.SortingParameter, ParamMap2.DestinationID}) 'Add one side only of the match rows
                        End If
                    End If
                Next
            End If

        Else
            ' This branch is reached only when side 1 has no values, so the inner loop never finds
            ' a match. Rows therefore come only from the missing-value rule, which always holds
            ' here because Parameter1ValueListMap.Count is 0.
            ProgressBar1.Value = 0
            ProgressBar1.Maximum = Parameter2ValueListMap.Count
            ProgressTextBox.Text = "Searching for Matches..."
            Dim Count As Integer = 0
            For Each ParamMap2 As ElementMap In Parameter2ValueListMap
                Count = Count + 1
                ProgressBar1.Value = Count
                If Count Mod 100 = 0 Then
                    ProgressBar1.Refresh()
                    Application.DoEvents()
                    If ThisRefreshGeneration <> ParameterMapsRefreshGeneration Then Exit Sub
                End If

                Dim PMatchFound As Boolean = False
                For Each ParamMap1 As ElementMap In Parameter1ValueListMap
                    If ParamMap2.SortingParameter = ParamMap1.SortingParameter Then
                        Dim MatchRow As Integer = ParameterMatchesDataGridView.Rows.Add(New Object() {ParamMap1.SourceID, ParamMap1.SortingParameter, ParamMap2.SortingParameter, ParamMap2.DestinationID}) 'Add Missing Model Elements
                        ParameterMatchesDataGridView.Rows.Item(MatchRow).Cells(1).Style.BackColor = Color.PaleGreen
                        ParameterMatchesDataGridView.Rows.Item(MatchRow).Cells(2).Style.BackColor = Color.PaleGreen
                        ParameterMatchesDataGridView.Rows.Item(MatchRow).Selected = True
                        PMatchFound = True
                    End If
                Next

                'Add a line for any missing matches.  This will include parameters that currently have many-to-one relationships.
                If PMatchFound = False And (Parameter1ValueListMap.Count = 0 Or CheckBoxShowMissingMatches.Checked = True) Then
                    Dim NewIndex As Integer = ParameterMatchesDataGridView.Rows.Add(New Object() {"", "", ParamMap2.SortingParameter, ParamMap2.DestinationID}) 'Add Missing Model Elements
                End If

            Next
        End If
        ' Sorting ascending on the side-1 value column puts rows with equal values next to each
        ' other.
        ParameterMatchesDataGridView.Sort(ParameterMatchesDataGridView.Columns(1), ListSortDirection.Ascending)
        ProgressBar1.Value = 0

        'Determine if the Create Element Match button needs to be enabled.
        Dim CurrentRow As Integer = -1
        ' Takes the row of the first selected cell, if any. With no selection, the create button
        ' keeps its previous state.
        For Each cell As DataGridViewCell In ParameterMatchesDataGridView.SelectedCells
            CurrentRow = cell.RowIndex
            Exit For
        Next
        If CurrentRow <> -1 Then
            Dim Element1SelectedValue As String = ParameterMatchesDataGridView.Rows.Item(CurrentRow).Cells(0).EditedFormattedValue
            Dim Element2SelectedValue As String = ParameterMatchesDataGridView.Rows.Item(CurrentRow).Cells(3).EditedFormattedValue
            ' The create button is enabled only for a one-sided row, where the source or
            ' destination id is empty, and disabled for a full match. EditedFormattedValue reads
            ' the text as it is shown in the cell.
            If Element1SelectedValue = "" Or Element2SelectedValue = "" Then ButtonCreateMatchElement.Enabled = True Else ButtonCreateMatchElement.Enabled = False
        End If

        'Reset Progress bar and status message
        ProgressTextBox.Text = "Idle..."
    End Sub

    ''' <summary>
    ''' Recomputes side 2, and also side 1 when side 1 has no parameter chosen but still holds
    ''' values, the same way as RefreshAfterTreeview2.
    ''' </summary>
    Private Sub Elem2ParameterCombobox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Elem2ParameterCombobox.SelectedIndexChanged
        If Elem1ParameterComboBox.Text = "" And Parameter1ValueListMap.Count > 0 Then
            RefreshParameterMapsDataGrid("Both")
        Else
            RefreshParameterMapsDataGrid("2")
        End If
    End Sub

    ''' <summary>
    ''' Turns the grid's selected pairs into links. For each side-1/side-2 pair with equal values,
    ''' it checks whether any selected cell lies in a row with that source id in column 0 and that
    ''' destination id in column 3, and only those pairs become new ElementMaps. A pair is added
    ''' when neither it nor its reversed form is already in AllElementMaps. Then the map grid, the
    ''' maps file and the sort combo are refreshed.
    ''' </summary>
    Private Sub AcceptPairsAndParamSetButton_Click(sender As Object, e As EventArgs) Handles AcceptPairsAndParamSetButton.Click
        Dim GTools As New GeneralTools

        'Accept all the matches that are pared with the currently selected in the Parameter Comparison datagrid view.
        Dim CountAddedElementLinks As Integer = 0
        ' Both value lists must be non-empty. Otherwise the 'No matches selected' message is
        ' shown, even when rows are selected.
        If Parameter1ValueListMap.Count > 0 And Parameter2ValueListMap.Count > 0 Then
            For Each PMap1 As ElementMap In Parameter1ValueListMap
                Dim Pmap1isnotamatch As Boolean = False
                For Each PMap2 As ElementMap In Parameter2ValueListMap
                    If PMap2.SortingParameter = PMap1.SortingParameter Then
                        'Screen PMap1 and PMap2 against the values in the parameter comparison datagrid view and add to Element Links if this and if the new element is not the same as an existing maps.
                        Dim PMAp1maptoAdd As Boolean = False
                        For Each SelCell As DataGridViewCell In ParameterMatchesDataGridView.SelectedCells
                            ' Any selected cell of a row counts, so selecting a single cell of a
                            ' matched row is enough to accept it. One-sided rows never match,
                            ' because their empty ids equal no map's id.
                            If ParameterMatchesDataGridView.Rows.Item(SelCell.RowIndex).Cells(0).Value = PMap1.SourceID And ParameterMatchesDataGridView.Rows.Item(SelCell.RowIndex).Cells(3).Value = PMap2.DestinationID Then
                                PMAp1maptoAdd = True
                                Exit For
                            End If
                        Next
                        If PMAp1maptoAdd = True Then
                            'Check to see if the new Element Map would be a duplicate of an exiting element maps
                            Dim NewMatchPair As New ElementMap
                            NewMatchPair.SourceUniqueID = PMap1.SourceUniqueID
                            NewMatchPair.SourceID = PMap1.SourceID
                            NewMatchPair.SourceDocumentName = PMap1.SourceDocumentName
                            NewMatchPair.DestinationUniqueID = PMap2.DestinationUniqueID
                            NewMatchPair.DestinationID = PMap2.DestinationID
                            NewMatchPair.DestinationDocumentName = PMap2.DestinationDocumentName
                            Dim SortingParam As String
                            Dim SourceDoc As Autodesk.Revit.DB.Document = GetDocumentFromDocumentName(NewMatchPair.SourceDocumentName)
                            ' The source element is fetched again by UniqueId from the document
                            ' named in the pair, only to compute the sort key.
                            Dim Elem1 As Autodesk.Revit.DB.Element = SourceDoc.GetElement(NewMatchPair.SourceUniqueID)
                            If SortParametersComboBox.Text <> "" Then
                                SortingParam = GTools.GetParameterOrPropertyValue(Elem1, SortParametersComboBox.Text, SourceDoc, "Either", MyDoc)
                            Else
                                SortingParam = GTools.GetFamilyNameAndTypeString(Elem1, SourceDoc)
                            End If
                            ' Key example: sort value 'Wall A', source UniqueId 'u1' and
                            ' destination id '42' give 'Wall A_u142'. The ids are appended so that
                            ' each pair has its own key even when the sort values are equal.
                            NewMatchPair.SortingParameter = SortingParam & "_" & NewMatchPair.SourceUniqueID & NewMatchPair.DestinationID
                            NewMatchPair.ShowParameters = "+"
                            If CurrentParamSetComboBox.Text <> "" Then
                                ' With a set chosen, the two ends name it with the suffixes
                                ' '-[Element1]' and '-[Element2]'; for example, set 'Doors' gives
                                ' 'Doors-[Element1]' and 'Doors-[Element2]'.
                                NewMatchPair.SourceParameterSet = CurrentParamSetComboBox.Text & "-[Element1]"
                                NewMatchPair.DestinationParameterSet = CurrentParamSetComboBox.Text & "-[Element2]"
                            Else
                                ' No set: both ends name the empty set, as the maps file reads it back.
                                NewMatchPair.SourceParameterSet = ""
                                NewMatchPair.DestinationParameterSet = ""
                            End If
                            If AllElementMaps.Contains(NewMatchPair) = False Then
                                ' The reversed copy swaps every source and destination field,
                                ' including the parameter sets, so a link already stored in the
                                ' other direction is not added a second time. Only the forward
                                ' pair is stored and counted.
                                Dim ReverseMatchPair As New ElementMap
                                ReverseMatchPair.DestinationUniqueID = NewMatchPair.SourceUniqueID
                                ReverseMatchPair.DestinationID = NewMatchPair.SourceID
                                ReverseMatchPair.DestinationDocumentName = NewMatchPair.SourceDocumentName
                                ReverseMatchPair.SourceUniqueID = NewMatchPair.DestinationUniqueID
                                ReverseMatchPair.SourceID = NewMatchPair.DestinationID
                                ReverseMatchPair.SourceDocumentName = NewMatchPair.DestinationDocumentName
                                ReverseMatchPair.SortingParameter = NewMatchPair.SortingParameter
                                ReverseMatchPair.ShowParameters = NewMatchPair.ShowParameters
                                ReverseMatchPair.DestinationParameterSet = NewMatchPair.SourceParameterSet
                                ReverseMatchPair.SourceParameterSet = NewMatchPair.DestinationParameterSet
                                If AllElementMaps.Contains(ReverseMatchPair) = False Then
                                    AllElementMaps.Add(NewMatchPair)
                                    CountAddedElementLinks = CountAddedElementLinks + 1
                                End If
                            End If
                        End If
                    End If
                Next
            Next

            'Elements have been pared and maps added.  Refresh Datagrids and comboboxes.
            If ElementMapsDataGrid.CurrentCell IsNot Nothing Then
                ' The element-map grid keeps its current row's map as the selection when it has
                ' one.
                TransferMapsToDataGrid(False, GetElementMapFromSelectedDataGridRow(ElementMapsDataGrid.Rows(ElementMapsDataGrid.CurrentCell.RowIndex)), True)
            Else
                TransferMapsToDataGrid(False, Nothing, True)
            End If

            ' Writes all element maps, parameter maps and match rules after the new links are
            ' added.
            WriteTextFileFromMaps(AllElementMaps, AllParameterMaps, AllMatchElementRules)
            ' DoneInitializing is False while the sort combo is cleared, refilled from the source
            ' side of every map, and given back its previous text, and it is set to True only
            ' after that.
            DoneInitializing = False
            Dim CurrentSortText As String = SortParametersComboBox.Text
            SortParametersComboBox.Items.Clear()
            SortParametersComboBox.Items.AddRange(GetListOfPropertiesAndParametersFromElementMap(AllElementMaps, "Source", False, New List(Of Autodesk.Revit.DB.Element)))
            SortParametersComboBox.Text = CurrentSortText
            DoneInitializing = True
            ' Redraws without rebuilding either list, so newly linked pairs drop out of the grid
            ' while existing links are hidden.
            If CheckBoxHideExistingLinks.Checked = True Then RefreshParameterMapsDataGrid("")
            MsgBox(CountAddedElementLinks & " New Element Links Created.", vbOKOnly, "Element Links Created")
        Else
            MsgBox("No matches selected.", vbOKOnly, "No Matches Selected")
        End If
    End Sub

    ''' <summary>
    ''' Uses the same pairing and selected-row test as AcceptPairsAndParamSetButton_Click, but it
    ''' sets no parameter sets, checks only the forward pair against AllElementMaps, and reports no
    ''' count.
    ''' </summary>
    Private Sub AcceptElementMatchesButton_Click(sender As Object, e As EventArgs)
        Dim GTools As New GeneralTools

        If Parameter1ValueListMap.Count > 0 And Parameter2ValueListMap.Count > 0 Then
            For Each PMap1 As ElementMap In Parameter1ValueListMap
                Dim Pmap1isnotamatch As Boolean = False
                For Each PMap2 As ElementMap In Parameter2ValueListMap
                    If PMap2.SortingParameter = PMap1.SortingParameter Then
                        'Screen PMap1 and PMap2 against the values in the parameter comparison datagrid view and add to Element Links if this and if the new element is not the same as an existing maps.
                        Dim PMAp1maptoAdd As Boolean = False
                        For Each SelCell As DataGridViewCell In ParameterMatchesDataGridView.SelectedCells
                            If ParameterMatchesDataGridView.Rows.Item(SelCell.RowIndex).Cells(0).Value = PMap1.SourceID And ParameterMatchesDataGridView.Rows.Item(SelCell.RowIndex).Cells(3).Value = PMap2.DestinationID Then
                                PMAp1maptoAdd = True
                                Exit For
                            End If
                        Next
                        If PMAp1maptoAdd = True Then
                            'Check to see if the new Element Map would be a duplicate of an exiting element maps
                            Dim NewMatchPair As New ElementMap
                            NewMatchPair.SourceUniqueID = PMap1.SourceUniqueID
                            NewMatchPair.SourceID = PMap1.SourceID
                            NewMatchPair.SourceDocumentName = PMap1.SourceDocumentName
                            NewMatchPair.DestinationUniqueID = PMap2.DestinationUniqueID
                            NewMatchPair.DestinationID = PMap2.DestinationID
                            NewMatchPair.DestinationDocumentName = PMap2.DestinationDocumentName
                            Dim SortingParam As String
                            Dim SourceDoc As Autodesk.Revit.DB.Document = GetDocumentFromDocumentName(NewMatchPair.SourceDocumentName)
                            Dim Elem1 As Autodesk.Revit.DB.Element = SourceDoc.GetElement(NewMatchPair.SourceUniqueID)
                            If SortParametersComboBox.Text <> "" Then
                                SortingParam = GTools.GetParameterOrPropertyValue(Elem1, SortParametersComboBox.Text, SourceDoc, "Either", MyDoc)
                            Else
                                SortingParam = GTools.GetFamilyNameAndTypeString(Elem1, SourceDoc)
                            End If
                            ' Same key format as the other handler: sort value, underscore, source
                            ' UniqueId, then destination id.
                            NewMatchPair.SortingParameter = SortingParam & "_" & NewMatchPair.SourceUniqueID & NewMatchPair.DestinationID
                            NewMatchPair.ShowParameters = "+"
                            ' Only the forward pair is checked, so a link already stored in the
                            ' reverse direction can be added again here.
                            If AllElementMaps.Contains(NewMatchPair) = False Then
                                AllElementMaps.Add(NewMatchPair)
                            End If
                        End If
                    End If
                Next
            Next

            'Elements have been pared and maps added.  Refresh Datagrids and comboboxes.
            If ElementMapsDataGrid.CurrentCell IsNot Nothing Then
                TransferMapsToDataGrid(False, GetElementMapFromSelectedDataGridRow(ElementMapsDataGrid.Rows(ElementMapsDataGrid.CurrentCell.RowIndex)), True)
            Else
                TransferMapsToDataGrid(False, Nothing, True)
            End If

            WriteTextFileFromMaps(AllElementMaps, AllParameterMaps, AllMatchElementRules)
            ' The sort combo is refilled the same way as in the other accept handler, with
            ' DoneInitializing False around it and the previous text restored.
            DoneInitializing = False
            Dim CurrentSortText As String = SortParametersComboBox.Text
            SortParametersComboBox.Items.Clear()
            SortParametersComboBox.Items.AddRange(GetListOfPropertiesAndParametersFromElementMap(AllElementMaps, "Source", False, New List(Of Autodesk.Revit.DB.Element)))
            SortParametersComboBox.Text = CurrentSortText
            DoneInitializing = True
        Else
            MsgBox("No matches selected.")
        End If
    End Sub

End Class
