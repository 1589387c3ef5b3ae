' Code for a Revit add-in's Windows Forms dialog that links pairs of model elements and manages
' named parameter sets and element-matching rules. The button handlers edit three shared lists:
' AllParameterMaps, AllElementMaps and AllMatchElementRules. After each change they save the lists
' with WriteTextFileFromMaps and then refresh the grid or combo boxes. A pair is first built up in
' PickedElementsElementMapVariable, either through the ID lookup buttons or through a prepared
' list of destinations, and AddPairAndAssignSetButton then commits it. The two tree views list
' category, family and type from a chosen document, and DoneInitializing stops these refreshes
' from running while controls are being repopulated.
Imports System.IO
Imports System.DirectoryServices.AccountManagement
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Runtime.InteropServices
Imports System.Runtime

Partial Public Class PLink
    Inherits System.Windows.Forms.Form

#Region "Buttons"


    ''' <summary>
    ''' Renames the current parameter set in place. Every parameter map with the current name is
    ''' relabeled, and every element map that points at the set is rewritten to use the new name.
    ''' Afterwards the text file is saved and the grid is rebuilt.
    ''' </summary>
    Private Sub SaveAsNewSetButton_Click(sender As Object, e As EventArgs) Handles SaveAsNewSetButton.Click
        Dim newParamSetList As New List(Of ParameterMap)
        Dim SetName As String = ""

        ' The current name is offered as the default. InputBox returns an empty string on Cancel,
        ' so Cancel and a blank entry both leave at the next line with nothing changed.
        SetName = InputBox("New Parameter Set Name:", "Rename Parameter Set", CurrentParamSetComboBox.Text)

        If SetName = "" Then Exit Sub
        ' The maps are modified in the loop and collected into a new list in their original order,
        ' and that list then replaces AllParameterMaps.
        For Each pmap As ParameterMap In AllParameterMaps
            If pmap.MapName = CurrentParamSetComboBox.Text Then
                pmap.MapName = SetName
            End If
            newParamSetList.Add(pmap)
        Next
        AllParameterMaps = newParamSetList

        Dim newElemMapList As New List(Of ElementMap)
        For Each emap As ElementMap In AllElementMaps
            If emap.SourceParameterSet IsNot Nothing Then
                ' Element map set names have the form "<set>-[Element1]" or "<set>-[Element2]".
                ' Splitting on "-[" leaves the bare set name in parts(0); for example, "Walls
                ' A-[Element2]" gives "Walls A".
                Dim stringarray() As String = {"-["}
                Dim parts As String() = emap.SourceParameterSet.Split(stringarray, StringSplitOptions.None)
                Dim part3 As String = parts(0)
                If part3 = CurrentParamSetComboBox.Text Then
                    ' Keeps each map's orientation: a map whose source was the Element1 side keeps
                    ' Element1 as source, and the destination always gets the opposite side.
                    If emap.SourceParameterSet.Contains("Element1") Then
                        emap.SourceParameterSet = SetName & "-[Element1]"
                        emap.DestinationParameterSet = SetName & "-[Element2]"
                    Else
                        emap.SourceParameterSet = SetName & "-[Element2]"
                        emap.DestinationParameterSet = SetName & "-[Element1]"
                    End If
                End If

            End If
            newElemMapList.Add(emap)
        Next
        AllElementMaps = newElemMapList
        ' The combo boxes are refreshed from the renamed maps first, and only then is the combo
        ' text set to the new name.
        RefreshParameterMapComboBoxesFromMap()
        CurrentParamSetComboBox.Text = SetName
        WriteTextFileFromMaps(AllElementMaps, AllParameterMaps, AllMatchElementRules)

        ' Passes the map of the current grid row to TransferMapsToDataGrid, or Nothing when no
        ' cell is current.
        If ElementMapsDataGrid.CurrentCell IsNot Nothing Then
            TransferMapsToDataGrid(False, GetElementMapFromSelectedDataGridRow(ElementMapsDataGrid.Rows(ElementMapsDataGrid.CurrentCell.RowIndex)), False)
        Else
            TransferMapsToDataGrid(False, Nothing, False)
        End If

    End Sub


    ''' <summary>
    ''' Commits the picked pair to AllElementMaps. When the destination holds the "&lt;Multiple
    ''' Elements Selected&gt;" marker, one source is copied onto every map in
    ''' PickedListOfElementsElementMapVariable. Otherwise the single picked map is validated and
    ''' added.
    ''' </summary>
    Private Sub AddPairAndAssignSetButton_Click(sender As Object, e As EventArgs) Handles AddPairAndAssignSetButton.Click
        Dim FirstMap As ElementMap


        ' The marker text must match exactly, or the single-pair branch below is taken.
        If PickedElementsElementMapVariable.DestinationUniqueID = "<Multiple Elements Selected>" Then

            'make map of first element:
            FirstMap = New ElementMap
            Dim gt As New GeneralTools
            If PickedElementsElementMapVariable.SourceUniqueID IsNot Nothing Then
                FirstMap.ShowParameters = "+"
                FirstMap.SourceUniqueID = PickedElementsElementMapVariable.SourceUniqueID
                FirstMap.SourceDocumentName = PickedElementsElementMapVariable.SourceDocumentName
                FirstMap.SourceID = PickedElementsElementMapVariable.SourceID

                'sort 
                Dim doc As Document = GetDocumentFromDocumentName(FirstMap.SourceDocumentName)
                ' The source element is resolved through its unique ID in the document named in
                ' the map, because the sort value is read from that element.
                Dim firstelement As Element = doc.GetElement(FirstMap.SourceUniqueID)


                Dim value As String
                ' If no sort parameter is chosen, the sort value falls back to the family/type
                ' text shown for the first element.
                If SortParametersComboBox.Text <> "" Then
                    value = gt.GetParameterOrPropertyValue(firstelement, SortParametersComboBox.Text, doc, "Either", MyDoc)
                Else
                    value = SelectedElement1TextBox.Text
                End If

                ' The sort key is the value, then "_", then the source unique ID, then the
                ' destination ID. For example, "Level 1", "abc" and "42" give "Level 1_abc42".
                FirstMap.SortingParameter = value & "_" & FirstMap.SourceUniqueID & FirstMap.DestinationID

                ' Parameter sets are only assigned when a current set is named, and the source
                ' always gets the Element1 side.
                If CurrentParamSetComboBox.Text <> "" Then
                    FirstMap.SourceParameterSet = CurrentParamSetComboBox.Text & "-[Element1]"
                    FirstMap.DestinationParameterSet = CurrentParamSetComboBox.Text & "-[Element2]"
                End If
            Else
                MsgBox("Select source element first.", vbOKOnly, "Select Elements")
                Exit Sub
            End If

            ' Maps with no destination unique ID are skipped. Each remaining map receives the
            ' source fields, sort key and sets from FirstMap, and is added only if AllElementMaps
            ' does not already contain it.
            For Each map As ElementMap In PickedListOfElementsElementMapVariable
                If map.DestinationUniqueID IsNot Nothing Then
                    map.ShowParameters = FirstMap.ShowParameters
                    map.SourceUniqueID = FirstMap.SourceUniqueID
                    map.SourceID = FirstMap.SourceID
                    map.SourceParameterSet = FirstMap.SourceParameterSet
                    map.SourceDocumentName = FirstMap.SourceDocumentName
                    map.SortingParameter = FirstMap.SortingParameter
                    map.DestinationParameterSet = FirstMap.DestinationParameterSet
                Else
                    Continue For
                End If
                If AllElementMaps.Contains(map) = False Then
                    AllElementMaps.Add(map)
                End If
            Next
            TransferMapsToDataGrid(False, Nothing, True)
            WriteTextFileFromMaps(AllElementMaps, AllParameterMaps, AllMatchElementRules)

            ' Clears the picked IDs and text boxes so the next pick starts empty.
            PickedElementsElementMapVariable.DestinationUniqueID = Nothing
            PickedElementsElementMapVariable.SourceUniqueID = Nothing
            SelectedElement1TextBox.Text = ""
            SelectedElem2TextBox.Text = ""

            ' DoneInitializing is lowered while the sort combo items are replaced, so handlers
            ' that test it return early. The typed text is saved first and put back afterwards
            ' because Items.Clear can disturb it.
            DoneInitializing = False
            Dim SortParametersValue As String = SortParametersComboBox.Text
            SortParametersComboBox.Items.Clear()
            SortParametersComboBox.Items.AddRange(GetListOfPropertiesAndParametersFromElementMap(AllElementMaps, "Source", False, New List(Of Element)))
            SortParametersComboBox.Text = SortParametersValue
            DoneInitializing = True

        Else
            ' In single-pair mode these fields are set before the check. SortingParameter is
            ' computed again below once both IDs are confirmed.
            PickedElementsElementMapVariable.ShowParameters = "+"
            PickedElementsElementMapVariable.SortingParameter = SelectedElement1TextBox.Text & "_" & PickedElementsElementMapVariable.SourceUniqueID & PickedElementsElementMapVariable.DestinationID
            Dim gt As New GeneralTools
            ' Both the source and destination unique IDs must be present, otherwise the user is
            ' asked to pick elements and nothing is stored.
            If PickedElementsElementMapVariable.SourceUniqueID IsNot Nothing And PickedElementsElementMapVariable.DestinationUniqueID IsNot Nothing Then
                Dim doc As Document = GetDocumentFromDocumentName(PickedElementsElementMapVariable.SourceDocumentName)
                Dim firstelement As Element = doc.GetElement(PickedElementsElementMapVariable.SourceUniqueID)
                Dim value As String
                If SortParametersComboBox.Text <> "" Then
                    value = gt.GetParameterOrPropertyValue(firstelement, SortParametersComboBox.Text, doc, "Either", MyDoc)
                Else
                    value = SelectedElement1TextBox.Text
                End If

                PickedElementsElementMapVariable.SortingParameter = value & "_" & PickedElementsElementMapVariable.SourceUniqueID & PickedElementsElementMapVariable.DestinationID

                If CurrentParamSetComboBox.Text <> "" Then
                    PickedElementsElementMapVariable.SourceParameterSet = CurrentParamSetComboBox.Text & "-[Element1]"
                    PickedElementsElementMapVariable.DestinationParameterSet = CurrentParamSetComboBox.Text & "-[Element2]"
                End If
            Else
                MsgBox("Select elements first.", vbOKOnly, "Select Elements")
                Exit Sub
            End If

            ' A pair already in the list leaves everything unchanged, including the picked IDs,
            ' and shows "Link already exists".
            If AllElementMaps.Contains(PickedElementsElementMapVariable) = False Then
                AllElementMaps.Add(PickedElementsElementMapVariable)
                TransferMapsToDataGrid(False, Nothing, True)
                WriteTextFileFromMaps(AllElementMaps, AllParameterMaps, AllMatchElementRules)

                PickedElementsElementMapVariable.DestinationUniqueID = Nothing
                PickedElementsElementMapVariable.SourceUniqueID = Nothing
                SelectedElement1TextBox.Text = ""
                SelectedElem2TextBox.Text = ""

                DoneInitializing = False
                Dim SortParametersValue As String = SortParametersComboBox.Text
                SortParametersComboBox.Items.Clear()
                SortParametersComboBox.Items.AddRange(GetListOfPropertiesAndParametersFromElementMap(AllElementMaps, "Source", False, New List(Of Element)))
                SortParametersComboBox.Text = SortParametersValue
                DoneInitializing = True

            Else
                MsgBox("Link already exists.", vbOKOnly, "Link Exists")
            End If
        End If

    End Sub


    ''' <summary>
    ''' Looks up a source element by numeric ID in MyDoc only. Non-numeric input makes CInt throw,
    ''' and an ID with no element makes the UniqueId access fail. Both cases end in the catch, which
    ''' shows the message and leaves.
    ''' </summary>
    Private Sub Specify1ByIDButton_Click(sender As Object, e As EventArgs) Handles Specify1ByIDButton.Click
        Dim elementIDstring As String = InputBox("Specify Element ID:", "Element ID Lookup", "")
        Dim myElement As Element
        Dim myID As ElementId
        Try
            myID = New ElementId(CInt(elementIDstring))
            myElement = MyDoc.GetElement(myID)
            PickedElementsElementMapVariable.SourceUniqueID = myElement.UniqueId.ToString
            PickedElementsElementMapVariable.SourceID = myElement.Id.ToString
            ' The document is stored under its central name and resolved back from that name
            ' below, in order to build the family/type label.
            PickedElementsElementMapVariable.SourceDocumentName = GetDocCentralName(MyDoc)

        Catch ex As Exception
            MsgBox("Unable to locate specified elementID." & vbNewLine & vbNewLine & ex.Message, vbOKOnly, "Invalid ElementID")
            Exit Sub
        End Try
        Dim gt As New GeneralTools
        If PickedElementsElementMapVariable.SourceUniqueID IsNot Nothing Then
            Dim doc As Document = GetDocumentFromDocumentName(PickedElementsElementMapVariable.SourceDocumentName)
            Dim itemelement As Element = doc.GetElement(PickedElementsElementMapVariable.SourceUniqueID)
            Dim familytypestring As String = gt.GetFamilyNameAndTypeString(itemelement, doc)
            SelectedElement1TextBox.Text = familytypestring
        End If
    End Sub

    ''' <summary>
    ''' The destination mirror of Specify1ByIDButton_Click: it fills the Destination fields and
    ''' SelectedElem2TextBox, using the same parsing and failure handling.
    ''' </summary>
    Private Sub Specify2ByIDButton_Click(sender As Object, e As EventArgs) Handles Specify2ByIDButton.Click
        Dim elementIDstring As String = InputBox("Specify Element ID:", "Element ID Lookup", "")
        Dim myElement As Element
        Dim myID As ElementId
        Try
            myID = New ElementId(CInt(elementIDstring))
            myElement = MyDoc.GetElement(myID)
            PickedElementsElementMapVariable.DestinationUniqueID = myElement.UniqueId.ToString
            PickedElementsElementMapVariable.DestinationID = myElement.Id.ToString
            PickedElementsElementMapVariable.DestinationDocumentName = GetDocCentralName(MyDoc)

        Catch ex As Exception
            MsgBox("Unable to locate specified elementID." & vbNewLine & vbNewLine & ex.Message, vbOKOnly, "Invalid ElementID")
            Exit Sub
        End Try
        Dim gt As New GeneralTools
        If PickedElementsElementMapVariable.DestinationUniqueID IsNot Nothing Then
            Dim doc As Document = GetDocumentFromDocumentName(PickedElementsElementMapVariable.DestinationDocumentName)
            Dim itemelement As Element = doc.GetElement(PickedElementsElementMapVariable.DestinationUniqueID)
            Dim familytypestring As String = gt.GetFamilyNameAndTypeString(itemelement, doc)
            SelectedElem2TextBox.Text = familytypestring
        End If
    End Sub

    ''' <summary>
    ''' Opens a text file of saved sets and rules. The dialog starts in the central model's folder
    ''' for a workshared model, otherwise in the folder of the model file.
    ''' </summary>
    Private Sub ImportParamSetsButton_Click(sender As Object, e As EventArgs) Handles ImportParamSetsButton.Click
        Dim fileDialog As OpenFileDialog = New OpenFileDialog()
        Dim workingDirectory1 As String = ""
        If MyDoc.IsWorkshared = True Then
            If MyDoc.GetWorksharingCentralModelPath IsNot Nothing Then
                workingDirectory1 = Path.GetDirectoryName(ModelPathUtils.ConvertModelPathToUserVisiblePath(MyDoc.GetWorksharingCentralModelPath))
            End If
        End If
        If workingDirectory1 <> "" Then
            fileDialog.InitialDirectory = workingDirectory1
        Else
            ' FileInfo throws on an empty PathName, as with an unsaved model. The catch ignores
            ' this, so the dialog keeps its default folder.
            Try
                Dim ffi As FileInfo = New FileInfo(MyDoc.PathName)
                fileDialog.InitialDirectory = ffi.DirectoryName
            Catch ex As Exception

            End Try
        End If
        fileDialog.Filter = "Text|*.txt|All files (*.*)|*.*"

        Dim result As DialogResult = fileDialog.ShowDialog()
        If result = DialogResult.OK Then
            ImportParamSetsAndRulesFromFile(fileDialog.FileName)
            ' The confirmation appears whenever a file was chosen, whether or not anything new was
            ' merged.
            MsgBox("Finished merging Parameter Sets and Rules from selected file into current project.", vbOKOnly, "Import Parameter Sets and Rules")
        End If


    End Sub

    ''' <summary>
    ''' Merges parameter maps and rules from a file into the current lists. Index 0 of the read
    ''' result holds the parameter maps and index 2 holds the rules; index 1 is not used here.
    ''' </summary>
    Private Sub ImportParamSetsAndRulesFromFile(FileName As String)
        Dim importMaps As List(Of Object) = ReadElementAndParameterMapsFromTextFile(FileName)
        If importMaps IsNot Nothing Then

            If importMaps(0) IsNot Nothing Then
                Dim listofmaps As New List(Of ParameterMap)
                ' The object at index 0 replaces the new list and must be a List(Of ParameterMap)
                ' for the loop to run. Entries already present, judged by Contains, are not added
                ' again.
                listofmaps = importMaps(0)
                For Each m As ParameterMap In listofmaps
                    If AllParameterMaps.Contains(m) = False Then
                        AllParameterMaps.Add(m)
                    End If
                Next
                ' Saving and refreshing happen separately for each part, so parameter maps are
                ' saved even when the file has no rules.
                WriteTextFileFromMaps(AllElementMaps, AllParameterMaps, AllMatchElementRules)
                RefreshParameterMapComboBoxesFromMap()
            End If

            If importMaps(2) IsNot Nothing Then
                Dim listofRules As New List(Of MatchElementsRule)
                listofRules = importMaps(2)
                For Each r As MatchElementsRule In listofRules
                    If AllMatchElementRules.Contains(r) = False Then
                        AllMatchElementRules.Add(r)
                    End If
                Next
                WriteTextFileFromMaps(AllElementMaps, AllParameterMaps, AllMatchElementRules)
                RefreshRuleList()
            End If
        End If


    End Sub

    ''' <summary>
    ''' Exchanges the source and destination sides of every selected link. Selecting a single cell
    ''' first marks its whole row, so SelectedRows covers cell selections too.
    ''' </summary>
    Private Sub SwapSourceAndDestinationButton_Click(sender As Object, e As EventArgs) Handles SwapSourceAndDestinationButton.Click
        For Each c As DataGridViewCell In ElementMapsDataGrid.SelectedCells
            ElementMapsDataGrid.Rows(c.RowIndex).Selected = True
        Next
        Dim lastmap As New ElementMap
        For Each row As DataGridViewRow In ElementMapsDataGrid.SelectedRows
            Dim map As ElementMap = GetElementMapFromSelectedDataGridRow(row)
            Dim mapcopy As ElementMap = map
            ' Rows whose map has no source unique ID are left untouched.
            If map.SourceUniqueID Is Nothing Then Continue For
            ' The map is removed before its fields are exchanged and added again afterwards, so
            ' the stored entry carries the swapped values at the end of the list.
            AllElementMaps.Remove(map)
            map.SourceUniqueID = mapcopy.DestinationUniqueID
            map.SourceID = mapcopy.DestinationID
            map.SourceDocumentName = mapcopy.DestinationDocumentName
            map.SourceParameterSet = mapcopy.DestinationParameterSet

            map.DestinationUniqueID = mapcopy.SourceUniqueID
            map.DestinationID = mapcopy.SourceID
            map.DestinationDocumentName = mapcopy.SourceDocumentName
            map.DestinationParameterSet = mapcopy.SourceParameterSet
            ' The last swapped map is passed to the grid refresh; when nothing was swapped, an
            ' empty map is passed.
            lastmap = map
            AllElementMaps.Add(map)
        Next
        WriteTextFileFromMaps(AllElementMaps, AllParameterMaps, AllMatchElementRules)
        TransferMapsToDataGrid(False, lastmap, True)

    End Sub


    ''' <summary>
    ''' Rebuilds a tree of category, family and type from the element types of the given document,
    ''' and does nothing until DoneInitializing is set. BeginUpdate and SuspendLayout keep the tree
    ''' from redrawing for each added node.
    ''' </summary>
    Private Sub RefreshTreeViewFromSelectedDocument(SelectedTreeview As TreeView, SelectedDocument As Document)
        If DoneInitializing = False Then Exit Sub
        SelectedTreeview.BeginUpdate()
        SelectedTreeview.SuspendLayout()
        Dim elementcollector As New FilteredElementCollector(SelectedDocument)
        Dim FilteredElementList As ICollection(Of Element) = elementcollector.WhereElementIsElementType.ToElements
        Dim gt As New GeneralTools

        SelectedTreeview.Nodes.Clear()
        Dim CatList As New List(Of String)
        Dim FamList As New List(Of String)
        Dim TypeList As New List(Of String)
        Dim allCatsandSubCats As List(Of String) = gt.GetListofCategoriesAndSubcategories(MyApp)
        ' Top-level category nodes are added up front only for names without ":" and without
        ' "tags" in any letter case. Categories that were skipped can still appear later, when a
        ' type reports them.
        For Each stringitem As String In allCatsandSubCats
            If stringitem.Contains(":") = False And stringitem.ToLower.Contains("tags") = False Then
                SelectedTreeview.Nodes.Add(stringitem, stringitem)
                CatList.Add(stringitem)
            Else
                Continue For
            End If
        Next
        Dim cc As Integer
        ' The bar counts types. Every 1000 items the bar is repainted and DoEvents runs, so the
        ' window stays responsive during long listings.
        ProgressBar1.Maximum = FilteredElementList.Count
        ProgressBar1.Value = 0
        ProgressTextBox.Text = "Listing all families and types..."
        For Each type As Element In FilteredElementList
            cc = cc + 1
            ProgressBar1.Value = cc
            If cc Mod 1000 = 0 Then
                ProgressBar1.Refresh()
                Application.DoEvents()
            End If

            Dim catstring As String = gt.GetMainCategoryString(type, SelectedDocument)
            Dim famstring As String = gt.GetFamilyStringFromElement(type, SelectedDocument)
            Dim typestring As String = gt.GetTypeStringFromElement(type, SelectedDocument)
            'sort out treeview
            Dim MainCatNode As TreeNode
            ' Node keys equal the text. Nodes.Item(key) finds the existing category node, and
            ' CatList is kept in step so duplicate nodes are never added.
            If CatList.Contains(catstring) = False Then
                MainCatNode = SelectedTreeview.Nodes.Add(catstring, catstring)
                CatList.Add(catstring)
            Else
                MainCatNode = SelectedTreeview.Nodes.Item(catstring)
            End If

            Dim FamNode As TreeNode
            ' Family keys carry the category, so two families with the same name under different
            ' categories stay separate. For example, "[Doors] Single" and "[Windows] Single".
            Dim ft As String = "[" & catstring & "] " & famstring
            If FamList.Contains(ft) = False Then
                FamNode = MainCatNode.Nodes.Add(ft, famstring)
                FamList.Add(ft)
            Else
                FamNode = MainCatNode.Nodes(ft)
            End If

            Dim TypeNode As TreeNode
            Dim tt As String = "[" & catstring & "] " & famstring & "->" & typestring
            If TypeList.Contains(tt) = False Then
                ' A type whose name equals its family name gets no child node, so such a family
                ' shows as a leaf.
                If famstring <> typestring Then
                    TypeNode = FamNode.Nodes.Add(tt, typestring)
                    TypeList.Add(tt)
                End If
            Else
                TypeNode = FamNode.Nodes(tt)
            End If
        Next

        ProgressTextBox.Text = "Sorting..."
        ' Sorting is done once after all nodes are added, which orders every level alphabetically.
        SelectedTreeview.Sort()
        SelectedTreeview.ResumeLayout()
        SelectedTreeview.EndUpdate()
        ProgressBar1.Value = 0
        ProgressTextBox.Text = "Idle..."
    End Sub

    ''' <summary>
    ''' Rebuilds TreeView1 for the newly chosen model, but only after initialization and when a
    ''' model name is present.
    ''' </summary>
    Private Sub Model1ComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Model1ComboBox.SelectedIndexChanged
        If DoneInitializing = True Then
            If Model1ComboBox.Text <> "" Then
                RefreshTreeViewFromSelectedDocument(TreeView1, GetDocumentFromDocumentName(Model1ComboBox.Text))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same as Model1ComboBox_SelectedIndexChanged, but rebuilds TreeView2 from Model2ComboBox.
    ''' </summary>
    Private Sub Model2ComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Model2ComboBox.SelectedIndexChanged
        If DoneInitializing = True Then
            If Model2ComboBox.Text <> "" Then
                RefreshTreeViewFromSelectedDocument(TreeView2, GetDocumentFromDocumentName(Model2ComboBox.Text))
            End If
        End If
    End Sub


    Private Sub TreeView1_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TreeView1.AfterSelect
        RefreshAfterTreeview1()
    End Sub

    ''' <summary>
    ''' Gathers the instances that match the node selected in TreeView1 into FilteredElement1List,
    ''' then fills both Element1 parameter combos from those instances and refreshes the parameter
    ''' grid.
    ''' </summary>
    Private Sub RefreshAfterTreeview1()
        Dim gt As New GeneralTools

        Dim TreeNodeText As String = ""
        ' The category name always comes from the root of the selected branch: the node itself at
        ' level 0, its parent at level 1, and its grandparent at level 2.
        If TreeView1.SelectedNode.Level = 0 Then
            TreeNodeText = TreeView1.SelectedNode.Text
        ElseIf TreeView1.SelectedNode.Level = 1 Then
            TreeNodeText = TreeView1.SelectedNode.Parent.Text
        ElseIf TreeView1.SelectedNode.Level = 2 Then
            TreeNodeText = TreeView1.SelectedNode.Parent.Parent.Text
        End If
        Dim selectedCat As Category = Nothing
        If TreeNodeText <> "" Then
            selectedCat = gt.GetCategoryFromString(TreeNodeText, MyApp)
        End If

        Dim elementcollector As New FilteredElementCollector(GetDocumentFromDocumentName(Model1ComboBox.Text))

        Dim FilteredElementList As ICollection(Of Element)
        ' When the name resolves to a Category, the collector is narrowed by category ID.
        ' Otherwise every instance in the document is scanned, and the string checks below do all
        ' the filtering.
        If selectedCat IsNot Nothing Then
            Dim filter1 As New ElementCategoryFilter(selectedCat.Id)
            FilteredElementList = elementcollector.WhereElementIsNotElementType().WherePasses(filter1).ToElements()
        Else
            FilteredElementList = elementcollector.WhereElementIsNotElementType().ToElements()
        End If

        FilteredElement1List.Clear()

        Dim cc As Integer
        ProgressBar1.Maximum = FilteredElementList.Count
        ProgressBar1.Value = 0
        ProgressTextBox.Text = "Getting parameters of families and types..."
        For Each elem As Element In FilteredElementList
            cc = cc + 1
            ProgressBar1.Maximum = FilteredElementList.Count
            ProgressBar1.Value = cc
            If cc Mod 1000 = 0 Then
                ProgressBar1.Refresh()
                Application.DoEvents()
            End If
            ' At level 0 only the category must match; level 1 adds the family; level 2 adds the
            ' family and the type. This mirrors the way the tree was built.
            If TreeView1.SelectedNode.Level = 0 Then
                Dim catstring As String = gt.GetMainCategoryString(elem, GetDocumentFromDocumentName(Model1ComboBox.Text))
                If catstring = TreeView1.SelectedNode.Text Then
                    FilteredElement1List.Add(elem)
                End If
            ElseIf TreeView1.SelectedNode.Level = 1 Then
                Dim catstring As String = gt.GetMainCategoryString(elem, GetDocumentFromDocumentName(Model1ComboBox.Text))
                If catstring = TreeView1.SelectedNode.Parent.Text Then
                    Dim famstring As String = gt.GetFamilyStringFromElement(elem, GetDocumentFromDocumentName(Model1ComboBox.Text))
                    If famstring = TreeView1.SelectedNode.Text Then
                        FilteredElement1List.Add(elem)
                    End If
                End If
            ElseIf TreeView1.SelectedNode.Level = 2 Then
                Dim catstring As String = gt.GetMainCategoryString(elem, GetDocumentFromDocumentName(Model1ComboBox.Text))
                If catstring = TreeView1.SelectedNode.Parent.Parent.Text Then
                    Dim famstring As String = gt.GetFamilyStringFromElement(elem, GetDocumentFromDocumentName(Model1ComboBox.Text))
                    If famstring = TreeView1.SelectedNode.Parent.Text Then
                        Dim typestring As String = gt.GetTypeStringFromElement(elem, GetDocumentFromDocumentName(Model1ComboBox.Text))
                        If typestring = TreeView1.SelectedNode.Text Then
                            FilteredElement1List.Add(elem)
                        End If
                    End If
                End If
            End If
        Next


        ProgressTextBox.Text = "Getting parameters of families and types..."
        Application.DoEvents()
        Elem1ParameterComboBox.Items.Clear()
        Elem1ParameterComboBox2.Items.Clear()
        ' The parameter names come from the filtered instances alone. A blank entry is added to
        ' each combo so a choice can be cleared.
        Dim ItemList1 As String() = (GetListOfPropertiesAndParametersFromElementMap(New List(Of ElementMap), "", True, FilteredElement1List))
        Elem1ParameterComboBox.Items.AddRange(ItemList1)
        Elem1ParameterComboBox.Items.Add("")
        Elem1ParameterComboBox2.Items.AddRange(ItemList1)
        Elem1ParameterComboBox2.Items.Add("")

        ' Picks the grid mode: "" when parameter 1 is blank and its value map is empty, "Both"
        ' when parameter 2 is blank but its value map has entries, and "1" otherwise.
        If Elem1ParameterComboBox.Text = "" And Parameter1ValueListMap.Count = 0 Then
            RefreshParameterMapsDataGrid("")
        ElseIf Elem2ParameterCombobox.Text = "" And Parameter2ValueListMap.Count > 0 Then
            RefreshParameterMapsDataGrid("Both")
        Else
            RefreshParameterMapsDataGrid("1")
        End If

        ' With LinkToSelfCheckBox checked, TreeView2 is made to follow TreeView1.
        If LinkToSelfCheckBox.Checked = True Then
            MakeTreeView2MatchTreeView1()
        End If

        ProgressBar1.Value = 0
        ProgressTextBox.Text = "Idle..."
    End Sub

    Private Sub TreeView2_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TreeView2.AfterSelect
        RefreshAfterTreeview2()
    End Sub

#End Region


End Class
