Imports Autodesk.Revit.DB

Partial Public Class PLink
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' An open or linked document under the names the maps use for it: CentralName as
    ''' GetDocCentralName gives it, LocalDocName the lower-case file name.
    ''' </summary>
    Public Structure DocumentNameMap
        ''' <summary>
        ''' Text of the document's name as GetDocCentralName returns it; this is also the text put
        ''' in Model1ComboBox and Model2ComboBox.
        ''' </summary>
        Dim CentralName As String
        Dim LocalDocName As String
        ''' <summary>
        ''' The document object itself, whether it came from the application's open documents or
        ''' from a link instance in MyDoc.
        ''' </summary>
        Dim DocumentSource As Document
    End Structure

    ''' <summary>
    ''' Makes the lists every handler uses, lists the open and linked models, reads the maps file and,
    ''' when the form comes back from a pick, shows the picked elements.
    ''' </summary>
    Private Sub PLink_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Every list is made new on each Load, before anything reads it, so a form reopened after
        ' a pick starts from empty lists until RereadAllMaps fills what it reads.
        AllParameterMaps = New List(Of ParameterMap) : OrigParameterMaps = New List(Of ParameterMap)
        AllElementMaps = New List(Of ElementMap) : OrigElementMaps = New List(Of ElementMap)
        AllMatchElementRules = New List(Of MatchElementsRule) : OrigMatchElementRules = New List(Of MatchElementsRule)
        ListofDocumentsWithRooomSpaceLists = New List(Of DocumentWithRooomSpaceLists)
        ListOfLinkedDocs = New DocumentSet
        ' Only link instances placed in MyDoc are looked at; links nested inside a linked model
        ' are not collected here.
        For Each li As RevitLinkInstance In New FilteredElementCollector(MyDoc).OfClass(GetType(RevitLinkInstance)).ToElements
            ' An unloaded link has no link document and gives Nothing, so it is skipped rather
            ' than listed.
            If li.GetLinkDocument IsNot Nothing Then ListOfLinkedDocs.Insert(li.GetLinkDocument)
        Next
        GlobalDocsMapList = New List(Of DocumentNameMap)
        Dim AllDocs As New List(Of Document)
        For Each d As Document In MyApp.Application.Documents
            AllDocs.Add(d)
        Next
        ' A document that is both open and linked is added once, because Contains finds it already
        ' in AllDocs.
        For Each d As Document In ListOfLinkedDocs
            If Not AllDocs.Contains(d) Then AllDocs.Add(d)
        Next
        ' Handlers that test DoneInitializing, such as the sort and match-checkbox handlers, do
        ' nothing while it is False, so filling the model combo boxes here sets none of them off.
        DoneInitializing = False
        Model1ComboBox.Items.Clear() : Model2ComboBox.Items.Clear()
        For Each d In AllDocs
            ' Both combo boxes and GlobalDocsMapList are filled in the same loop, after both were
            ' emptied, so item i of each combo box names the same document as entry i of the list.
            GlobalDocsMapList.Add(New DocumentNameMap With {.CentralName = GetDocCentralName(d), .LocalDocName = IO.Path.GetFileName(d.PathName).ToLower, .DocumentSource = d})
            Model1ComboBox.Items.Add(GetDocCentralName(d)) : Model2ComboBox.Items.Add(GetDocCentralName(d))
        Next
        ' Both sides start on the active model, which lets a link within one model be built
        ' without touching the combo boxes.
        Model1ComboBox.Text = GetDocCentralName(MyDoc) : Model2ComboBox.Text = GetDocCentralName(MyDoc)
        DoneInitializing = True
        RereadAllMaps()
        ' Checked has not changed, so its CheckedChanged event would not fire; the handler is
        ' called directly to fill the empty tree for match mode.
        If CreateByMatchRadioButton.Checked And TreeView1.Nodes.Count = 0 Then CreateByMatchRadioButton_CheckedChanged(sender, e)

        ' Only when the form is reopened with a status beginning "DonePick" are the picked
        ' elements shown, with pick mode checked to match.
        If StatusCommand IsNot Nothing AndAlso StatusCommand.StartsWith("DonePick") Then
            CreateByPickRadioButton.Checked = True
            Dim gt As New GeneralTools
            Dim map As ElementMap = PickedElementsElementMapVariable
            ' A side whose unique ID is Nothing was not picked, and its text box is left as it is.
            If map.SourceUniqueID IsNot Nothing Then
                Dim doc As Document = GetDocumentFromDocumentName(map.SourceDocumentName)
                SelectedElement1TextBox.Text = gt.GetFamilyNameAndTypeString(doc.GetElement(map.SourceUniqueID), doc)
            End If
            ' The "<Multiple Elements Selected>" text is tested before the ID branch, so it is
            ' shown as it stands and never passed to GetElement.
            If map.DestinationUniqueID = "<Multiple Elements Selected>" Then
                SelectedElem2TextBox.Text = map.DestinationUniqueID
            ElseIf map.DestinationUniqueID IsNot Nothing Then
                Dim doc As Document = GetDocumentFromDocumentName(map.DestinationDocumentName)
                SelectedElem2TextBox.Text = gt.GetFamilyNameAndTypeString(doc.GetElement(map.DestinationUniqueID), doc)
            End If
        End If
    End Sub

    ''' <summary>
    ''' PLinker reads the trees' chosen nodes after the window has closed. Mono's TreeView forgets its node
    ''' once its window is gone (it gives the node chosen while it had none): keep it for Mono.
    ''' </summary>
    Private Sub PLink_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Dim NodeWithoutWindow As Reflection.FieldInfo = GetType(TreeView).GetField("pre_selected_node", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        If NodeWithoutWindow Is Nothing Then Exit Sub
        NodeWithoutWindow.SetValue(TreeView1, TreeView1.SelectedNode)
        NodeWithoutWindow.SetValue(TreeView2, TreeView2.SelectedNode)
    End Sub

    ''' <summary>
    ''' Lists the element maps in ElementMapsDataGrid, in SortingParameter order, limited to the
    ''' parameter set chosen in ParameterSetFilterComboBox. A map shown expanded ("-") is followed by
    ''' one row per parameter pair of its set with both values; a pair whose values differ is marked
    ''' LightPink, on its row and in column 4 of its map's row. FocusMap's row is selected.
    ''' </summary>
    Private Sub TransferMapsToDataGrid(ClearFilter As Boolean, FocusMap As ElementMap, RefreshFilterList As Boolean)
        ' An empty filter text means every map is listed, whatever its set.
        If ClearFilter Then ParameterSetFilterComboBox.Text = ""
        If RefreshFilterList Then RefreshParameterMapComboBoxesFromMap()
        Dim gt As New GeneralTools
        ' Paired with SetDataGridViewsBackToDynamic at the end, so every row is added with layout
        ' suspended and columns are sized once.
        SetDataGridViewstoStaticTemprorarily()
        ElementMapsDataGrid.Rows.Clear()
        ' A set name is the text before "-[", so "Walls-[Element1]" gives "Walls"; a name without
        ' "-[" is kept whole.
        Dim NameArr As String() = {"-["}
        ' SortingParameter is compared as a string, so a sort value of "10" comes before "9".
        For Each map As ElementMap In AllElementMaps.OrderBy(Function(m) m.SortingParameter).ToList
            ' A map without a source set gets "", which, while a filter is chosen, never matches
            ' it.
            Dim SetName As String = If(map.SourceParameterSet, "").Split(NameArr, StringSplitOptions.None)(0)
            If ParameterSetFilterComboBox.Text <> "" And SetName <> ParameterSetFilterComboBox.Text Then Continue For
            Dim SourceDoc As Document = GetDocumentFromDocumentName(map.SourceDocumentName)
            Dim DestDoc As Document = GetDocumentFromDocumentName(map.DestinationDocumentName)
            ' A missing unique ID, or one GetElement cannot find in the document, leaves the
            ' element as Nothing, and its row shows "<Element Not Found>".
            Dim SourceElem As Element = If(map.SourceUniqueID Is Nothing, Nothing, SourceDoc.GetElement(map.SourceUniqueID))
            Dim DestElem As Element = If(map.DestinationUniqueID Is Nothing, Nothing, DestDoc.GetElement(map.DestinationUniqueID))
            ' Columns: 0 row kind, 1 the "+"/"-" toggle, 2 source name, 3 source ID, 4 source set,
            ' 5 destination set, 6 destination ID, 7 destination name, 8 and 9 the unique IDs that
            ' GetElementMapFromSelectedDataGridRow reads back.
            Dim MapRow As Integer = ElementMapsDataGrid.Rows.Add(New Object() {"ElementMap", map.ShowParameters,
                If(SourceElem Is Nothing, "<Element Not Found>", gt.GetFamilyNameAndTypeString(SourceElem, SourceDoc)), map.SourceID,
                map.SourceParameterSet, map.DestinationParameterSet, map.DestinationID,
                If(DestElem Is Nothing, "<Element Not Found>", gt.GetFamilyNameAndTypeString(DestElem, DestDoc)), map.SourceUniqueID, map.DestinationUniqueID})
            ' Every parameter map is checked, and only the pairs of this map's set are used; the
            ' values are read even for a collapsed map so its row can still be marked.
            For Each pm As ParameterMap In AllParameterMaps
                If pm.MapName <> SetName Then Continue For
                ' The tag on each side's set picks which name of the pair to read: a source set
                ' "Walls-[Element2]" reads Element2ParameterName from the source element.
                Dim SourceName As String = If(If(map.SourceParameterSet, "").Contains("[Element2]"), pm.Element2ParameterName, pm.Element1ParameterName)
                Dim DestName As String = If(If(map.DestinationParameterSet, "").Contains("[Element2]"), pm.Element2ParameterName, pm.Element1ParameterName)
                Dim SourceValue As String = gt.GetParameterOrPropertyValue(SourceElem, SourceName, SourceDoc, "Either", MyDoc)
                Dim DestValue As String = gt.GetParameterOrPropertyValue(DestElem, DestName, DestDoc, "Either", MyDoc)
                ' Column 4 is the map's source set cell, so a collapsed map still shows that at
                ' least one of its pairs differs.
                If SourceValue <> DestValue Then ElementMapsDataGrid.Rows(MapRow).Cells(4).Style.BackColor = System.Drawing.Color.LightPink
                ' "-" marks a map shown expanded; "+" or anything else keeps its parameter rows
                ' hidden.
                If map.ShowParameters = "-" Then
                    ' A parameter row carries its map's unique IDs in cells 8 and 9, so selecting
                    ' it resolves to the map above it.
                    Dim ParamRow As Integer = ElementMapsDataGrid.Rows.Add(New Object() {"ParameterMap", Nothing, SourceName, SourceValue, "", "", DestValue, DestName, map.SourceUniqueID, map.DestinationUniqueID})
                    If SourceValue <> DestValue Then ElementMapsDataGrid.Rows(ParamRow).DefaultCellStyle.BackColor = System.Drawing.Color.LightPink
                End If
            Next
            ' Making a cell of the focused map current scrolls its row into view after a rebuild,
            ' such as the one that follows a "+"/"-" press.
            If map.Equals(FocusMap) Then
                ElementMapsDataGrid.ClearSelection()
                ElementMapsDataGrid.CurrentCell = ElementMapsDataGrid.Rows(MapRow).Cells(2)
            End If
        Next
        SetDataGridViewsBackToDynamic()
    End Sub

    ''' <summary>The stored map a row of ElementMapsDataGrid shows (any row carries its map's two unique IDs).</summary>
    Private Function GetElementMapFromSelectedDataGridRow(Row As DataGridViewRow) As ElementMap
        ' IndexOf compares with ElementMap's Equals; when no stored map equals this key, the key
        ' itself comes back holding only the two IDs.
        Dim Key As New ElementMap With {.SourceUniqueID = Row.Cells(8).Value, .DestinationUniqueID = Row.Cells(9).Value}
        Dim i As Integer = AllElementMaps.IndexOf(Key)
        Return If(i > -1, AllElementMaps(i), Key)
    End Function

    ''' <summary>
    ''' Lists the parameter set names (from the parameter maps and the element maps) in the current
    ''' set combo boxes and the filter, keeping the current choice, and shows the current set's pairs.
    ''' </summary>
    Private Sub RefreshParameterMapComboBoxesFromMap()
        Dim NameArr As String() = {"-["}
        ' The current text is kept as a name, so a set just typed by CreateAndSetCurrentButton
        ' stays listed before any pair uses it.
        Dim SetNames As New List(Of String) From {CurrentParamSetComboBox.Text}
        SetNames.AddRange(AllParameterMaps.Select(Function(p) p.MapName))
        SetNames.AddRange(AllElementMaps.Where(Function(m) m.SourceParameterSet IsNot Nothing).Select(Function(m) m.SourceParameterSet.Split(NameArr, StringSplitOptions.None)(0)))
        ' Empty names and duplicates are dropped, and the rest sorted, before any combo box is
        ' filled.
        SetNames = SetNames.Where(Function(s) s <> "").Distinct.OrderBy(Function(s) s).ToList
        For Each Combo As ComboBox In {CurrentParamSetComboBox, CurrentParamSetComboBox2, ParameterSetFilterComboBox}
            Dim CurrentText As String = Combo.Text
            Combo.Items.Clear()
            ' The filter alone gets a blank first entry, so "no filter" can be chosen again.
            If Combo Is ParameterSetFilterComboBox Then Combo.Items.Add("")
            Combo.Items.AddRange(SetNames.ToArray)
            ' Items.Clear can lose the shown text, so it is put back after the new items are
            ' added.
            Combo.Text = CurrentText
        Next
        RefreshParametersInSetGrid()
    End Sub

    Private Sub RefreshParametersInSetGrid()
        ParametersInSetDataGridView.Rows.Clear()
        For Each pm As ParameterMap In AllParameterMaps
            If pm.MapName = CurrentParamSetComboBox.Text Then ParametersInSetDataGridView.Rows.Add(pm.Element1ParameterName, pm.Element2ParameterName)
        Next
        ' An empty set shows EmptySetLabel and hides GroupBox3 in its place.
        EmptySetLabel.Visible = (ParametersInSetDataGridView.Rows.Count = 0)
        GroupBox3.Visible = Not EmptySetLabel.Visible
    End Sub

    Private Sub RefreshRuleList()
        RuleNameListBox.Items.Clear()
        For Each r As MatchElementsRule In AllMatchElementRules
            RuleNameListBox.Items.Add(r.RuleName)
        Next
    End Sub

    ''' <summary>Selects in TreeView2 the node of TreeView1's selection (same key), which refreshes side 2.</summary>
    Private Sub MakeTreeView2MatchTreeView1()
        If TreeView1.SelectedNode Is Nothing Then Exit Sub
        ' Find with True searches every level for nodes whose Name equals the key, and the first
        ' match is taken; when none matches, TreeView2 is left as it was.
        Dim Found As TreeNode() = TreeView2.Nodes.Find(TreeView1.SelectedNode.Name, True)
        If Found.Length > 0 Then TreeView2.SelectedNode = Found(0)
    End Sub

    Private Function GetRoomFromXYZ(CurrentXYZ As XYZ) As Autodesk.Revit.DB.Architecture.Room
        ' The room is always looked for in MyDoc, whichever document the point came from.
        Return MyDoc.GetRoomAtPoint(CurrentXYZ)
    End Function

    Private Function GetSpaceFromXYZ(CurrentXYZ As XYZ) As Autodesk.Revit.DB.Mechanical.Space
        Return MyDoc.GetSpaceAtPoint(CurrentXYZ)
    End Function

    Private Function FillParameterValuePairsFromElement(SourceElement As Element, SourceDocument As Document, ParameterValuePairs As List(Of ParameterMap), UseParameterSet As String) As List(Of ParameterMap)
        ' A new PlinkUpdater is made for each call and given MyDoc; callers keep the list it
        ' returns, as UpdateSelectedElementsButton does with AllParameterMaps.
        Return (New PlinkUpdater(MyApp.ActiveAddInId) With {.MyDoc = MyDoc}).FillParameterValuePairsFromElement(SourceElement, SourceDocument, ParameterValuePairs, UseParameterSet)
    End Function

    Private Function ReturnElementCollectionFromCategory(CurrentCategory As BuiltInCategory, CurrentDocument As Document) As ICollection(Of Element)
        Return New GeneralTools().ReturnElementCollectionFromCategory(CurrentCategory, CurrentDocument)
    End Function

    ''' <summary>The maps of the rows that hold a selected cell, each once.</summary>
    Private Function SelectedElementMaps() As List(Of ElementMap)
        Dim Maps As New List(Of ElementMap)
        ' A row with several selected cells yields the same map several times, and a parameter row
        ' yields its parent map; Contains keeps each map once.
        For Each c As DataGridViewCell In ElementMapsDataGrid.SelectedCells
            Dim map As ElementMap = GetElementMapFromSelectedDataGridRow(ElementMapsDataGrid.Rows(c.RowIndex))
            If Not Maps.Contains(map) Then Maps.Add(map)
        Next
        Return Maps
    End Function

#Region "Handlers"

    Private Sub SelectFirstElementButton_Click(sender As Object, e As EventArgs) Handles SelectFirstElementButton.Click
        ' The form closes so the element can be picked in the model; the status names which side
        ' to pick and whether it lies in a link.
        StatusCommandVariable = If(PickLinkedElements1CheckBox.Checked, "PickLinkElement1", "PickElement1")
        Me.Close()
    End Sub

    Private Sub SelectSecondElementButton_Click(sender As Object, e As EventArgs) Handles SelectSecondElementButton.Click
        StatusCommandVariable = If(PickedLinkedElements2CheckBox.Checked, "PickLinkElement2", "PickElement2")
        Me.Close()
    End Sub

    Private Sub ButtonCreateMatchElement_Click(sender As Object, e As EventArgs) Handles ButtonCreateMatchElement.Click
        ' Closing with this status hands the next step, choosing where to create the matching
        ' element, to the code that opened the form.
        StatusCommandVariable = "GetCreationLocation"
        Me.Close()
    End Sub

    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub

    Private Sub RemoveSelectedLinksButton_Click(sender As Object, e As EventArgs) Handles RemoveSelectedLinksButton.Click
        ' Selected parameter rows remove their parent map too, since they resolve to it.
        For Each map As ElementMap In SelectedElementMaps()
            AllElementMaps.Remove(map)
        Next
        ' The maps file is rewritten at once, so a removal holds even if the form is cancelled
        ' afterwards.
        WriteTextFileFromMaps(AllElementMaps, AllParameterMaps, AllMatchElementRules)
        TransferMapsToDataGrid(False, Nothing, False)
    End Sub

    ''' <summary>Pushes the values of the selected links, source to destination, in one transaction.</summary>
    Private Sub UpdateSelectedElementsButton_Click(sender As Object, e As EventArgs) Handles UpdateSelectedElementsButton.Click
        ' A single transaction covers every selected link, so all values are committed together
        ' after the loop.
        Dim t As New Transaction(MyDoc, "TransferLinkedValues")
        t.Start()
        Dim Message As String = ""
        For Each EMap As ElementMap In SelectedElementMaps()
            Dim SourceDoc As Document = GetDocumentFromDocumentName(EMap.SourceDocumentName)
            Dim DestDoc As Document = GetDocumentFromDocumentName(EMap.DestinationDocumentName)
            ' The source values are read into the pairs of AllParameterMaps, and
            ' SetElementParametersFromMappedValues then writes them to the destination.
            AllParameterMaps = FillParameterValuePairsFromElement(SourceDoc.GetElement(EMap.SourceUniqueID), SourceDoc, AllParameterMaps, EMap.SourceParameterSet)
            Dim SEMessage As String = SetElementParametersFromMappedValues(DestDoc.GetElement(EMap.DestinationUniqueID), DestDoc, AllParameterMaps, EMap.DestinationParameterSet, t)
            ' A note already collected is not added again; And evaluates both tests.
            If SEMessage <> "" And Not Message.Contains(SEMessage) Then Message &= vbCrLf & SEMessage
        Next
        t.Commit()
        If Message <> "" Then MsgBox(Message, , "Parameter Linker Notes:")
        ' The grid is rebuilt so the pink marks show the values after the update.
        TransferMapsToDataGrid(False, Nothing, False)
    End Sub

    ''' <summary>Gives the selected links' sources (or destinations) the current parameter set.</summary>
    Private Sub AddElementParametersButtons_Click(sender As Object, e As EventArgs) Handles AddElement1ParametersToSourceButton.Click, AddElement2ParametersToDestinationButton.Click
        ' Nothing is changed while no current set is chosen.
        If CurrentParamSetComboBox.Text = "" Then Exit Sub
        For Each map As ElementMap In SelectedElementMaps()
            ' The index is found before the set is edited, and the edited map is stored back at
            ' it.
            Dim i As Integer = AllElementMaps.IndexOf(map)
            If sender Is AddElement1ParametersToSourceButton Then
                ' The side's tag is added to the set name, so set "Walls" becomes
                ' "Walls-[Element1]" on the source.
                map.SourceParameterSet = CurrentParamSetComboBox.Text & "-[Element1]"
            Else
                map.DestinationParameterSet = CurrentParamSetComboBox.Text & "-[Element2]"
            End If
            If i > -1 Then AllElementMaps(i) = map
        Next
        WriteTextFileFromMaps(AllElementMaps, AllParameterMaps, AllMatchElementRules)
        ' True refreshes the set lists, since a set named only on an element map now appears in
        ' them.
        TransferMapsToDataGrid(False, Nothing, True)
    End Sub

    Private Sub CreateAndSetCurrentButton_Click(sender As Object, e As EventArgs) Handles CreateAndSetCurrentButton.Click
        ' InputBox gives "" on Cancel as well as on an empty entry, and both end the handler.
        Dim SetName As String = InputBox("New Parameter Set Name:", "New Parameter Set", "")
        If SetName = "" Then Exit Sub
        ' The new name exists only as text until a pair is added;
        ' RefreshParameterMapComboBoxesFromMap keeps it listed meanwhile.
        CurrentParamSetComboBox.Text = SetName
        RefreshParameterMapComboBoxesFromMap()
    End Sub

    Private Sub DeleteParamSetButton_Click(sender As Object, e As EventArgs) Handles DeleteParamSetButton.Click
        ' Every pair of the set is removed, while element maps that name the set keep it.
        AllParameterMaps.RemoveAll(Function(p) p.MapName = CurrentParamSetComboBox.Text)
        WriteTextFileFromMaps(AllElementMaps, AllParameterMaps, AllMatchElementRules)
        RefreshParameterMapComboBoxesFromMap()
    End Sub

    Private Sub AddParamsToSetButton_Click(sender As Object, e As EventArgs) Handles AddParamsToSetButton.Click
        Dim pm As New ParameterMap With {.MapName = CurrentParamSetComboBox.Text, .Element1ParameterName = Link1TextBox.Text, .Element2ParameterName = Link2TextBox.Text}
        ' A pair with an empty field, or one equal to an existing pair, is not added.
        If pm.MapName = "" Or pm.Element1ParameterName = "" Or pm.Element2ParameterName = "" Or AllParameterMaps.Contains(pm) Then Exit Sub
        AllParameterMaps.Add(pm)
        WriteTextFileFromMaps(AllElementMaps, AllParameterMaps, AllMatchElementRules)
        RefreshParameterMapComboBoxesFromMap()
    End Sub

    Private Sub RemoveParamRowsButton_Click(sender As Object, e As EventArgs) Handles RemoveParamRowsButton.Click
        For Each c As DataGridViewCell In ParametersInSetDataGridView.SelectedCells
            Dim Row As DataGridViewRow = ParametersInSetDataGridView.Rows(c.RowIndex)
            ' The row's cells 0 and 1 hold the Element1 and Element2 names in the order
            ' RefreshParametersInSetGrid added them; Remove drops the first equal pair.
            AllParameterMaps.Remove(New ParameterMap With {.MapName = CurrentParamSetComboBox.Text, .Element1ParameterName = Row.Cells(0).Value, .Element2ParameterName = Row.Cells(1).Value})
        Next
        WriteTextFileFromMaps(AllElementMaps, AllParameterMaps, AllMatchElementRules)
        RefreshParameterMapComboBoxesFromMap()
    End Sub

    ''' <summary>The set chosen in either place (the links grid's or match mode's) is the current set of both.</summary>
    Private Sub CurrentParamSetComboBoxes_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CurrentParamSetComboBox.SelectedIndexChanged, CurrentParamSetComboBox2.SelectedIndexChanged
        ' Setting the other box's text can raise its own SelectedIndexChanged; the inequality test
        ' stops the two handlers once both texts agree.
        Dim Other As ComboBox = If(sender Is CurrentParamSetComboBox, CurrentParamSetComboBox2, CurrentParamSetComboBox)
        If Other.Text <> CType(sender, ComboBox).Text Then Other.Text = CType(sender, ComboBox).Text
        RefreshParametersInSetGrid()
    End Sub

    Private Sub Element1ListBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Element1ListBox.SelectedIndexChanged
        ' CStr of a cleared selection gives "" rather than failing.
        Link1TextBox.Text = CStr(Element1ListBox.SelectedItem)
    End Sub

    Private Sub Element2ListBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Element2ListBox.SelectedIndexChanged
        Link2TextBox.Text = CStr(Element2ListBox.SelectedItem)
    End Sub

    ''' <summary>Lists the parameters of the selected links' sources and destinations for building pairs.</summary>
    Private Sub RefreshElementParameterLists()
        Dim Maps As List(Of ElementMap) = SelectedElementMaps()
        Element1ListBox.Items.Clear() : Element2ListBox.Items.Clear()
        If Maps.Count = 0 Then Exit Sub
        ' The lists come from the selected maps' sources and destinations respectively, so pairs
        ' can be built from names found on each side.
        Element1ListBox.Items.AddRange(GetListOfPropertiesAndParametersFromElementMap(Maps, "Source", False, New List(Of Element)))
        Element2ListBox.Items.AddRange(GetListOfPropertiesAndParametersFromElementMap(Maps, "Destination", False, New List(Of Element)))
    End Sub

    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
        ' The lists are rebuilt whenever their tab is shown, so they follow the grid selection
        ' made on another tab.
        If TabControl1.SelectedTab Is TabPage2 Then RefreshElementParameterLists()
        If TabControl1.SelectedTab Is TabPage3 Then RefreshRuleList()
    End Sub

    ''' <summary>A press on a map row's "+" or "-" shows or hides its parameter rows.</summary>
    Private Sub ElementMapsDataGrid_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles ElementMapsDataGrid.CellMouseDown
        ' Only a press on column 1 of a data row counts; the header row has index -1.
        If e.RowIndex < 0 Or e.ColumnIndex <> 1 Then Exit Sub
        ' Parameter rows have no toggle, so a press on their column 1 does nothing.
        If CStr(ElementMapsDataGrid.Rows(e.RowIndex).Cells(0).Value) <> "ElementMap" Then Exit Sub
        Dim map As ElementMap = GetElementMapFromSelectedDataGridRow(ElementMapsDataGrid.Rows(e.RowIndex))
        Dim i As Integer = AllElementMaps.IndexOf(map)
        map.ShowParameters = If(map.ShowParameters = "-", "+", "-")
        If i > -1 Then AllElementMaps(i) = map
        ' The rebuild is queued with BeginInvoke, as clearing the rows inside the grid's own mouse
        ' event would remove the row being handled; passing map keeps its row in view.
        BeginInvoke(Sub() TransferMapsToDataGrid(False, map, False))
    End Sub

    Private Sub ElementMapsDataGrid_CellMouseUp(sender As Object, e As DataGridViewCellMouseEventArgs) Handles ElementMapsDataGrid.CellMouseUp
        If TabControl1.SelectedTab Is TabPage2 Then RefreshElementParameterLists()
    End Sub

    Private Sub ElementMapsDataGrid_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles ElementMapsDataGrid.CurrentCellDirtyStateChanged, ElementMapsDataGrid.CellEndEdit
        ' The edit is committed at once, so a changed cell value takes effect without the user
        ' leaving the cell.
        If ElementMapsDataGrid.IsCurrentCellDirty Then ElementMapsDataGrid.CommitEdit(DataGridViewDataErrorContexts.Commit)
    End Sub

    Private Sub ParameterSetFilterComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ParameterSetFilterComboBox.SelectedIndexChanged
        TransferMapsToDataGrid(False, Nothing, False)
    End Sub

    ''' <summary>Re-keys every link by the chosen sort parameter of its source, then relists them.</summary>
    Private Sub SortParametersComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SortParametersComboBox.SelectedIndexChanged
        ' While the form is filling its controls, a change of sort parameter is ignored.
        If DoneInitializing = False Then Exit Sub
        Dim gt As New GeneralTools
        For i As Integer = 0 To AllElementMaps.Count - 1
            Dim map As ElementMap = AllElementMaps(i)
            Dim doc As Document = GetDocumentFromDocumentName(map.SourceDocumentName)
            ' The key is the value, "_", the source unique ID and the destination ID: value "L2",
            ' unique ID "abc" and ID "15" give "L2_abc15", so maps with equal values keep a fixed
            ' order.
            map.SortingParameter = gt.GetParameterOrPropertyValue(doc.GetElement(map.SourceUniqueID), SortParametersComboBox.Text, doc, "Either", MyDoc) & "_" & map.SourceUniqueID & map.DestinationID
            AllElementMaps(i) = map
        Next
        TransferMapsToDataGrid(False, Nothing, False)
    End Sub

    ''' <summary>Enter in a combo box whose text was typed acts as choosing that text.</summary>
    Private Sub ComboBoxes_KeyDown(sender As Object, e As KeyEventArgs) Handles SortParametersComboBox.KeyDown, Elem1ParameterComboBox.KeyDown, Elem2ParameterCombobox.KeyDown
        ' Only Enter counts; the matching handler is called directly, since typed text does not
        ' raise SelectedIndexChanged.
        If e.KeyCode <> Keys.Enter Then Exit Sub
        If sender Is SortParametersComboBox Then SortParametersComboBox_SelectedIndexChanged(sender, e)
        If sender Is Elem1ParameterComboBox Then Elem1ParameterComboBox_SelectedIndexChanged(sender, e)
        If sender Is Elem2ParameterCombobox Then Elem2ParameterCombobox_SelectedIndexChanged(sender, e)
    End Sub

    Private Sub Elem1ParameterComboBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Elem1ParameterComboBox2.SelectedIndexChanged
        RefreshParameterMapsDataGrid("1")
    End Sub

    Private Sub Elem2ParameterCombobox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Elem2ParameterCombobox2.SelectedIndexChanged
        RefreshParameterMapsDataGrid("2")
    End Sub

    Private Sub MatchCheckBoxes_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxHideExistingLinks.CheckedChanged, CheckBoxShowMissingMatches.CheckedChanged
        ' The grid is refreshed with "" as side, unlike the two single-side refreshes above.
        If DoneInitializing Then RefreshParameterMapsDataGrid("")
    End Sub

    Private Sub LinkToSelfCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles LinkToSelfCheckBox.CheckedChanged
        ' Only checking the box acts; unchecking it leaves model 2 as it is.
        If LinkToSelfCheckBox.Checked = False Then Exit Sub
        Model2ComboBox.Text = Model1ComboBox.Text
        MakeTreeView2MatchTreeView1()
    End Sub

    ''' <summary>Only a one-sided row (an unmatched element) can get a matching element created.</summary>
    Private Sub ParameterMatchesDataGridView_CellMouseUp(sender As Object, e As EventArgs) Handles ParameterMatchesDataGridView.CellMouseUp, ParameterMatchesDataGridView.CellContentClick
        For Each cell As DataGridViewCell In ParameterMatchesDataGridView.SelectedCells
            Dim Row As DataGridViewRow = ParameterMatchesDataGridView.Rows(cell.RowIndex)
            ' Only one selected cell is looked at; creation is enabled when either side of its
            ' row, cell 0 or cell 3, is blank.
            ButtonCreateMatchElement.Enabled = (CStr(Row.Cells(0).EditedFormattedValue) = "" Or CStr(Row.Cells(3).EditedFormattedValue) = "")
            Exit For
        Next
    End Sub

    ''' <summary>Saves the match settings now chosen as a rule; the updater links new elements by it.</summary>
    Private Sub ApplyRuleButton_Click(sender As Object, e As EventArgs) Handles ApplyRuleButton.Click
        ' A rule needs both tree nodes and both main parameters; the second parameters may be
        ' empty.
        If TreeView1.SelectedNode Is Nothing Or TreeView2.SelectedNode Is Nothing Or Elem1ParameterComboBox.Text = "" Or Elem2ParameterCombobox.Text = "" Then
            MsgBox("Select the source and destination categories and parameters first.", vbOKOnly, "Save Rule")
            Exit Sub
        End If
        Dim RuleName As String = InputBox("Rule Name:", "Save Rule", Elem1ParameterComboBox.Text & " = " & Elem2ParameterCombobox.Text)
        If RuleName = "" Then Exit Sub
        ' Each name array holds category, family and type, with "" for levels below the selected
        ' node.
        Dim Names1 As String() = NodePath(TreeView1.SelectedNode), Names2 As String() = NodePath(TreeView2.SelectedNode)
        ' The comparison operator is always "=" here.
        Dim Rule As New MatchElementsRule With {.RuleName = RuleName, .ComparisonOperator = "=", .ParameterSet = CurrentParamSetComboBox2.Text,
            .SourceDocument = Model1ComboBox.Text, .SourceCategory = Names1(0), .SourceFamily = Names1(1), .SourceType = Names1(2),
            .SourceParameterName = Elem1ParameterComboBox.Text, .SourceParameterName2 = Elem1ParameterComboBox2.Text,
            .DestinationDocument = Model2ComboBox.Text, .DestinationCategory = Names2(0), .DestinationFamily = Names2(1), .DestinationType = Names2(2),
            .DestinationParameterName = Elem2ParameterCombobox.Text, .DestinationParameterName2 = Elem2ParameterCombobox2.Text}
        ' Any rule equal to this one is removed first, so saving replaces it and the rule moves to
        ' the end of the list.
        AllMatchElementRules.Remove(Rule)
        AllMatchElementRules.Add(Rule)
        WriteTextFileFromMaps(AllElementMaps, AllParameterMaps, AllMatchElementRules)
        RefreshRuleList()
    End Sub

    ''' <summary>Category, family and type names of a tree node ("" below its level).</summary>
    Private Function NodePath(Node As TreeNode) As String()
        ' Node.Level indexes the array: a type node "Type A" under family "F" under category
        ' "Walls" gives {"Walls", "F", "Type A"}.
        Dim Names As String() = {"", "", ""}
        Do While Node IsNot Nothing
            Names(Node.Level) = Node.Text
            Node = Node.Parent
        Loop
        Return Names
    End Function

    Private Sub RuleNameListBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles RuleNameListBox.SelectedIndexChanged
        If RuleNameListBox.SelectedIndex < 0 Then Exit Sub
        ' RefreshRuleList adds names in list order, so the list box index is the rule's index in
        ' AllMatchElementRules.
        Dim r As MatchElementsRule = AllMatchElementRules(RuleNameListBox.SelectedIndex)
        MatchDocumentSourceTextBox.Text = r.SourceDocument : MatchDocumentDestinationTextBox.Text = r.DestinationDocument
        MatchCategorySourceTextBox.Text = r.SourceCategory : MatchCategoryDestinationTextBox.Text = r.DestinationCategory
        MatchFamilySourceTextBox.Text = r.SourceFamily : MatchFamilyDestinationTextBox.Text = r.DestinationFamily
        MatchTypeSourceTextBox.Text = r.SourceType : MatchTypeDestinationTextBox.Text = r.DestinationType
        MatchParameterSourceTextBox.Text = r.SourceParameterName : MatchParameterDestinationTextBox.Text = r.DestinationParameterName
        MatchParameter2SourceTextBox.Text = r.SourceParameterName2 : MatchParameter2DestinationTextBox.Text = r.DestinationParameterName2
        MatchParameterSetTextBox.Text = r.ParameterSet
    End Sub

    Private Sub DeleteButton_Click(sender As Object, e As EventArgs) Handles DeleteButton.Click
        If RuleNameListBox.SelectedIndex < 0 Then Exit Sub
        ' The same index match lets the rule be removed by position.
        AllMatchElementRules.RemoveAt(RuleNameListBox.SelectedIndex)
        WriteTextFileFromMaps(AllElementMaps, AllParameterMaps, AllMatchElementRules)
        RefreshRuleList()
    End Sub

    ''' <summary>Puts the chosen rule's models, tree nodes, parameters and set back in the creation tab.</summary>
    Private Sub ApplyValuesButton_Click(sender As Object, e As EventArgs) Handles ApplyValuesButton.Click
        If RuleNameListBox.SelectedIndex < 0 Then Exit Sub
        Dim r As MatchElementsRule = AllMatchElementRules(RuleNameListBox.SelectedIndex)
        ' The creation tab is shown and match mode checked before the values are put back into its
        ' controls.
        TabControl1.SelectedTab = TabPage1
        CreateByMatchRadioButton.Checked = True
        Model1ComboBox.Text = r.SourceDocument : Model2ComboBox.Text = r.DestinationDocument
        ' The tree nodes are chosen after both model names are set.
        SelectNode(TreeView1, r.SourceCategory, r.SourceFamily, r.SourceType)
        SelectNode(TreeView2, r.DestinationCategory, r.DestinationFamily, r.DestinationType)
        Elem1ParameterComboBox.Text = r.SourceParameterName : Elem1ParameterComboBox2.Text = r.SourceParameterName2
        Elem2ParameterCombobox.Text = r.DestinationParameterName : Elem2ParameterCombobox2.Text = r.DestinationParameterName2
        CurrentParamSetComboBox2.Text = r.ParameterSet
        ' "Both" refreshes the match grid for the two sides with the restored parameters.
        RefreshParameterMapsDataGrid("Both")
    End Sub

    ''' <summary>Selects the node keyed as RefreshTreeViewFromSelectedDocument keys them.</summary>
    Private Sub SelectNode(Tree As TreeView, Cat As String, Fam As String, Typ As String)
        ' Keys: family "" gives "Walls"; family "Basic Wall" gives "[Walls] Basic Wall"; adding
        ' type "Generic" gives "[Walls] Basic Wall->Generic".
        Dim Key As String = If(Fam = "", Cat, "[" & Cat & "] " & Fam & If(Typ = "", "", "->" & Typ))
        Dim Found As TreeNode() = Tree.Nodes.Find(Key, True)
        If Found.Length > 0 Then Tree.SelectedNode = Found(0)
    End Sub

    Private Sub ManageRulesButton_Click(sender As Object, e As EventArgs) Handles ManageRulesButton.Click, LinkLabel1.LinkClicked
        TabControl1.SelectedTab = TabPage3
    End Sub

    Private Sub ImportRulesButton_Click(sender As Object, e As EventArgs) Handles ImportRulesButton.Click
        ' Rules are imported through the same handler as parameter sets.
        ImportParamSetsButton_Click(sender, e)
    End Sub

    ''' <summary>Clears the settings folder stored in Project Information, so the model's own folder is used again.</summary>
    Private Sub ResetPathLinkLabel_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles ResetPathLinkLabel.LinkClicked
        ' Lookup gives Nothing when this schema is not loaded; then there is no entity to delete,
        ' and only the reread runs.
        Dim s As Autodesk.Revit.DB.ExtensibleStorage.Schema = Autodesk.Revit.DB.ExtensibleStorage.Schema.Lookup(New Guid("DF0080CB-DA99-40DC-9415-E53F280AA1FD"))
        If s IsNot Nothing Then
            ' DeleteEntity changes the document, so it needs an open transaction.
            Dim t As New Transaction(MyDoc, "ResetProjectPath")
            t.Start()
            MyDoc.ProjectInformation.DeleteEntity(s)
            t.Commit()
        End If
        ' The maps are read again so the ones from the folder now in force are shown.
        RereadAllMaps()
    End Sub

    Private Sub LanguageOptionsButton_Click(sender As Object, e As EventArgs) Handles LanguageOptionsButton.Click
        Dim f As New RFTranslate("Parameter Linker")
        ' The translation dialog is modal, so this form is retranslated only after it closes.
        f.ShowDialog()
        MsgBox("You will need to close and reopen the tool to see all translation changes.", vbOKOnly, "Translation Changes")
        ' Only this form is retranslated now; the message above says the rest needs a reopen.
        FileRoutines.TranslateThisForm(Me, False)
    End Sub

#End Region

End Class

''' <summary>
''' Posts a window message (PLinker posts Esc to the host window to end a placement). Through user32 where
''' there is one; where there is none (Mono), a window of this process gets the message as a key to process.
''' </summary>
Public Module MyWindowsMessaging
    ''' <summary>
    ''' PostMessageA is bound at its first call, so a missing user32 surfaces as an exception at
    ''' that call, where PostWindowsMessage catches it.
    ''' </summary>
    Private Declare Function PostMessage Lib "user32" Alias "PostMessageA" (ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Boolean

    Public Sub PostWindowsMessage(hWnd As Integer, msg As Integer, wParam As Integer, lParam As Integer)
        Try
            ' PostMessage queues the message and returns without waiting; its Boolean result is
            ' ignored.
            PostMessage(New IntPtr(hWnd), msg, New IntPtr(wParam), New IntPtr(lParam))
        Catch ex As Exception When TypeOf ex Is DllNotFoundException Or TypeOf ex Is EntryPointNotFoundException
            ' FromHandle gives Nothing for a handle that is not a control of this process, and
            ' then nothing is sent.
            Dim Target As Control = Control.FromHandle(New IntPtr(hWnd))
            Dim m As Message = Message.Create(New IntPtr(hWnd), msg, New IntPtr(wParam), New IntPtr(lParam))
            ' BeginInvoke runs the call later on the control's own thread, where PreProcessMessage
            ' handles the message as key input.
            If Target IsNot Nothing Then Target.BeginInvoke(Sub() Target.PreProcessMessage(m))
        End Try
    End Sub
End Module
