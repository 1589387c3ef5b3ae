' Rebuilds the form's working set of Revit elements and the category, family and type tree that
' summarizes it. RefreshItemList first collects candidates from the active document and from the
' checked linked documents. It then narrows them, either by a named preset or by the user's
' category list, and can also intersect them with the current selection. The result is stored in
' ElementsToModifyList, which drives a three-level TreeView with per-node counts, the pruning of
' LinkedElementsToModify and the reload of the parameter pickers. The shared FinishedInitializing
' flag gates the whole refresh, and it is held False while tree nodes are checked so the method
' cannot re-enter itself.
#Region "Imports"

Imports System.IO
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI.Selection
Imports System.Collections.ObjectModel
Imports System.Runtime.InteropServices
Imports RevitAPIUI = Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.ApplicationServices.Application
Imports DataGridView = System.Windows.Forms.DataGridView
Imports Autodesk.Revit.DB.Analysis
Imports System.Runtime.InteropServices.Marshal
Imports Autodesk.Revit.DB.Electrical
Imports System.ComponentModel
Imports System.CodeDom
Imports System.Globalization.NumberStyles

#End Region

Partial Public Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form


#Region "Update Elements into TreeView"
    ''' <summary>
    ''' Recomputes ElementsToModifyList from the current state of the form's controls and redraws
    ''' the tree from it. It returns at once while FinishedInitializing is False. In selection-only
    ''' mode it also returns early, after clearing the tree and the list, when neither the active
    ''' selection nor LinkedElementsToModify holds anything. The steps run in a fixed order: gather
    ''' linked documents, collect candidates, filter them, prune linked elements, build the tree,
    ''' then reload the parameter lists. The last three all read ElementsToModifyList, so they must
    ''' come after filtering is complete.
    ''' </summary>
    Private Sub RefreshItemList()

        ' Read before the initialization guard. This flag decides everywhere below whether
        ' collectors return element types or placed instances, and it also sets the direction of
        ' every ElementClassFilter on ElementType built later.
        Dim UseElementTypes As Boolean = CheckBoxUseElementTypes.Checked

        'Don't allow this for initialization of Form...
        If FinishedInitializing = False Then Exit Sub

        ' ExcludeCurrent becomes True only when both boxes are ticked. With linked files unticked,
        ' the exclude box has no effect, so the active model's elements are always kept in that
        ' case.
        Dim ExcludeCurrent As Boolean = False

        If CheckBoxExcludeCurrentModel.Checked = True And IncludeLinkedFilesCheckBox.Checked = True Then
            ExcludeCurrent = True
        End If

        ' The application and document are read again on every refresh, so a change of active
        ' document or view between refreshes shows up in the collectors below.
        MyApp = RevitData.Application
        Dim UIDoc As UIDocument = MyApp.ActiveUIDocument
        ' MyDoc is the shared field the tree-building helpers receive later; it always holds the
        ' active document, not a linked one.
        MyDoc = MyApp.ActiveUIDocument.Document

        ' IncludeLinkedFiles governs both the gathering of linked documents just below and every
        ' linked collection pass inside the presets and the category branch.
        Dim IncludeLinkedFiles As Boolean = IncludeLinkedFilesCheckBox.Checked

        'Create a global list of linked files to work thru...
        Dim LinkedFilesToModify As New DocumentSet

        If IncludeLinkedFiles = True Then
            ' The checked entries are document names. GetDocumentFromDocumentName turns each one
            ' into a Document, and an entry for which it returns Nothing is skipped without a
            ' message.
            For Each itm As String In CheckedListBoxLinks.CheckedItems
                Dim mydoc2 As Document
                mydoc2 = GetDocumentFromDocumentName(itm)
                If Not mydoc2 Is Nothing Then
                    ' A checked entry whose PathName equals the active document's is skipped, so
                    ' the active model's elements are not collected a second time through the
                    ' linked loops. The empty Then branch is what performs the skip.
                    If mydoc2.PathName = MyDoc.PathName Then
                    Else
                        ' This DocumentSet holds the documents that every later linked pass
                        ' iterates over, in the presets and in the category branch alike.
                        LinkedFilesToModify.Insert(mydoc2)
                    End If
                End If
            Next
        End If

        'End of adding linked files to global list.

        'Get pre-selected elements into a selection set for use in filtering...
        Dim selset As ICollection(Of ElementId)
        ' These are the ids selected in the active document, and selection-only mode matches
        ' active-model elements against them by ElementId. Linked elements are instead matched by
        ' membership of the Element itself in LinkedElementsToModify.
        selset = UIDoc.Selection.GetElementIds

        'Get the collector...for categories and view...
        Dim Collector As FilteredElementCollector
        ' Scope choice for the active document. With the current-view button the collector sees
        ' only elements in the active view; otherwise the whole active document is searched.
        If RadioButton_CurrentView.Checked = True Then
            Collector = New FilteredElementCollector(MyDoc, MyDoc.ActiveView.Id)
        Else
            Collector = New FilteredElementCollector(MyDoc)
        End If

        'Filter for Family (all instances)
        Dim IFamFilter As New ElementClassFilter(GetType(FamilyInstance))
        ' An OR of a filter with itself passes the same elements as the filter alone, here
        ' FamilyInstance objects. This gives LogicalOrFilter7 a starting value. The category
        ' branch sets it to Nothing before building its own chain, but only when categories are
        ' listed.
        Dim LogicalOrFilter7 As New LogicalOrFilter(IFamFilter, IFamFilter)

        'To start, test for selected items only... Return with nothing if selected items only and nothing is selected...
        If RadioButton_selecteditemsonly.Checked = True Then
            ' With selection-only on, an empty active selection and no stored linked elements mean
            ' nothing could pass the later membership tests. So the tree, the list and the label
            ' are cleared and nothing is collected. For example, zero selected ids and
            ' LinkedElementsToModify.Size = 0 give "0 Elements in Filtered Selection".
            If selset.Count = 0 And LinkedElementsToModify.Size = 0 Then
                TreeViewFamilyAndTypes.Nodes.Clear()
                ElementsToModifyList.Clear()
                ItemCountLabel.Text = "0 Elements in Filtered Selection"
                Exit Sub
            End If
        End If

        'Setup initial collector for only current model for either types or instances...
        Dim ElementCollection As ICollection(Of Element)
        ' This is the base candidate set for the active document. The "All Items(Non-System)"
        ' preset and the presets that only test Category use it as is. The "All Items", Circuits,
        ' Spaces, Views and Sheets presets and the category branch replace it with their own
        ' collection.
        If UseElementTypes = True Then
            ElementCollection = Collector.WhereElementIsElementType.ToElements
        Else
            ElementCollection = Collector.WhereElementIsNotElementType.ToElements
        End If

        ' The collection is built and then emptied, so the linked elements appended next become
        ' the only candidates.
        If ExcludeCurrent = True Then ElementCollection.Clear() 'Allow for excluding working file...

        'Add any linked elements
        If IncludeLinkedFiles = True Then
            ' Each linked document is collected in full and its elements are appended. If one
            ' document fails, a message is shown and the loop moves on to the next, keeping
            ' everything gathered so far.
            For Each doc2 As Document In LinkedFilesToModify
                Dim Collector11 As FilteredElementCollector
                If RadioButton_CurrentView.Checked = True Then
                    Collector11 = New FilteredElementCollector(doc2)
                Else
                    Collector11 = New FilteredElementCollector(doc2)
                End If
                Try
                    If RadioButton_selecteditemsonly.Checked = True Then
                        'Make sure linked elements are supported...
                        If selset.Count = 0 And LinkedElementsToModify.Size = 0 Then
                            TreeViewFamilyAndTypes.Nodes.Clear()
                            ElementsToModifyList.Clear()
                            ItemCountLabel.Text = "0 Elements in Filtered Selection"
                            Exit Sub
                        End If
                    End If
                    ' The same type-or-instance choice applies to linked documents, so active and
                    ' linked candidates are always on the same side of that split.
                    Dim Collection As ICollection(Of Element)
                    If UseElementTypes = True Then
                        Collection = Collector11.WhereElementIsElementType.ToElements
                    Else
                        Collection = Collector11.WhereElementIsNotElementType.ToElements
                    End If
                    ' Linked elements go into the same collection as active-model elements, so the
                    ' later category tests and the tree grouping treat both alike.
                    For Each elem As Element In Collection
                        ElementCollection.Add(elem)
                    Next
                Catch ex As Exception
                    ' The message does not name the document that failed. Candidates added from
                    ' earlier documents remain in the collection.
                    MsgBox("Unable to filter one of the selected categories.")
                End Try
            Next
        End If

        ' The list is cleared before each refill, so the result reflects only this run.
        ' LinkedElementsToModify is not cleared here; it is only pruned after filtering.
        ElementsToModifyList.Clear()

        'Here we have the various presets so we don't have to re-select a lot of items all the time...
        'The below code is for each category with the selected family/instance and filtered set...

        If PresetsRadioButton.Checked = True Then

            ' Presets are matched by exact ComboBox text. A text that matches none of the ElseIf
            ' branches falls through all of them and leaves ElementsToModifyList empty.
            If PresetsComboBox.Text = "All Items(Non-System)" Then
                'Note: This is very weird logic but it works...

                'To start, test for selected items only...
                If RadioButton_selecteditemsonly.Checked = True Then
                    'Get all elements from the filtered collector that intersect with the selection set...
                    For Each currentElement In ElementCollection
                        ' This is the membership test for selection-only mode. Active-model
                        ' elements match by id in selset, and linked elements match by presence in
                        ' LinkedElementsToModify. An element passes if either test is true.
                        If selset.Contains(currentElement.Id) Or LinkedElementsToModify.Contains(currentElement) Then
                            ElementsToModifyList.Add(currentElement)
                        End If
                    Next
                Else
                    'If not, just add items from the filtered collector...
                    For Each currentElement In ElementCollection
                        ' Without selection-only mode every candidate is taken, including elements
                        ' that have no category.
                        ElementsToModifyList.Add(currentElement)
                    Next
                End If

            ElseIf PresetsComboBox.Text = "All Items" Then
                'Note: This is very weird logic but it works...  All elements of all categories...

                If RadioButton_CurrentView.Checked = True Then
                    ' This preset discards the candidates built earlier and collects again from
                    ' scratch with the same scope and type choice. It then re-adds the linked
                    ' documents below, so its result has the same makeup as the base collection.
                    Collector = New FilteredElementCollector(MyDoc, MyDoc.ActiveView.Id)
                Else
                    Collector = New FilteredElementCollector(MyDoc)
                End If

                If UseElementTypes = True Then
                    ElementCollection = Collector.WhereElementIsElementType.ToElements
                Else
                    ElementCollection = Collector.WhereElementIsNotElementType.ToElements
                End If

                If ExcludeCurrent = True Then ElementCollection.Clear() 'Allow for excluding working file...

                'Add any linked elements
                If IncludeLinkedFiles = True Then

                    ' This repeats the linked pass from the top of the method for the freshly
                    ' built collection, with the same per-document error handling.
                    For Each doc2 As Document In LinkedFilesToModify
                        Dim Collector11 As FilteredElementCollector
                        If RadioButton_CurrentView.Checked = True Then
                            Collector11 = New FilteredElementCollector(doc2)
                        Else
                            Collector11 = New FilteredElementCollector(doc2)
                        End If
                        Try
                            Dim Collection As ICollection(Of Element)
                            If UseElementTypes = True Then
                                Collection = Collector11.WhereElementIsElementType.ToElements
                            Else
                                Collection = Collector11.WhereElementIsNotElementType.ToElements
                            End If
                            For Each elem As Element In Collection
                                ElementCollection.Add(elem)
                            Next
                        Catch ex As Exception
                            MsgBox("Unable to filter one of the selected categories.")
                        End Try
                    Next

                End If

                'To start, test for selected items only...
                If RadioButton_selecteditemsonly.Checked = True Then
                    'Get all elements in the filtered collector that intersect with the selection set...
                    For Each currentElement In ElementCollection
                        ' The selection test here is identical to the "All Items(Non-System)"
                        ' branch. The two presets therefore differ only in which collection they
                        ' start from.
                        If selset.Contains(currentElement.Id) Or LinkedElementsToModify.Contains(currentElement) Then
                            ElementsToModifyList.Add(currentElement)
                        End If
                    Next
                Else
                    'If not, just add items from the filtered collector...
                    For Each currentElement In ElementCollection
                        ElementsToModifyList.Add(currentElement)
                    Next
                End If

            ElseIf PresetsComboBox.Text = "Mechanical Equipment" Then

                'Filter for category

                'To start, test for selected items only...
                If RadioButton_selecteditemsonly.Checked = True Then
                    'Get all elements from the filtered collector that intersect with the selection set...
                    For Each currentElement In ElementCollection
                        ' Elements with no Category are skipped before Category.Id is read,
                        ' because reading it on Nothing would fail. Every category preset below
                        ' has the same guard.
                        If currentElement.Category Is Nothing Then
                            'Do Nothing...
                        Else
                            If selset.Contains(currentElement.Id) Or LinkedElementsToModify.Contains(currentElement) Then
                                ' Category.Id.IntegerValue is compared directly with a
                                ' BuiltInCategory value; the enum converts to its integer for the
                                ' comparison. The selection test runs first, so elements outside
                                ' the selection are never checked for category.
                                If currentElement.Category.Id.IntegerValue = BuiltInCategory.OST_MechanicalEquipment Then
                                    ElementsToModifyList.Add(currentElement)
                                End If
                            End If
                        End If
                    Next
                Else
                    'If not, just add items from the filtered collector...
                    For Each currentElement In ElementCollection
                        If currentElement.Category Is Nothing Then
                            'Do Nothing...
                        Else
                            If currentElement.Category.Id.IntegerValue = BuiltInCategory.OST_MechanicalEquipment Then
                                ElementsToModifyList.Add(currentElement)
                            End If
                        End If
                    Next

                End If

            ElseIf PresetsComboBox.Text = "Mechanical Equip w/Elec Connectors" Then

                'Filter for category

                'To start, test for selected items only...
                If RadioButton_selecteditemsonly.Checked = True Then
                    'Get all elements from the filtered collector that intersect with the selection set...
                    For Each currentElement In ElementCollection
                        ' This preset narrows Mechanical Equipment to family instances whose MEP
                        ' model has an electrical-domain connector carrying one of three system
                        ' type values.
                        If currentElement.Category Is Nothing Then
                            'Do Nothing...
                        Else
                            If selset.Contains(currentElement.Id) Or LinkedElementsToModify.Contains(currentElement) Then

                                If currentElement.Category.Id.IntegerValue = BuiltInCategory.OST_MechanicalEquipment Then

                                    ' TryCast yields Nothing for elements that are not
                                    ' FamilyInstance, so those elements are skipped rather than
                                    ' raising an exception.
                                    Dim objFamInst1 As FamilyInstance = TryCast(currentElement, FamilyInstance)
                                    If objFamInst1 Is Nothing Then Continue For

                                    ' MEPModel can be Nothing; the Else branch below then adds
                                    ' nothing for that element.
                                    Dim objMEPModel As MEPModel = objFamInst1.MEPModel
                                    If Not objMEPModel Is Nothing Then

                                        Dim objElectricalSystemSet As HashSet(Of ElectricalSystem) = objMEPModel.GetElectricalSystems

                                        Dim objConnMan As ConnectorManager
                                        Dim objConnSet As ConnectorSet = Nothing
                                        ' If reading ConnectorManager throws, Continue For moves
                                        ' straight to the next candidate and the element is left
                                        ' out.
                                        Try
                                            objConnMan = objMEPModel.ConnectorManager
                                        Catch ex As Exception
                                            Continue For
                                        End Try

                                        If Not objConnMan Is Nothing Then
                                            ' If reading Connectors fails, objConnSet stays
                                            ' Nothing, and the check below treats that the same as
                                            ' having no matching connector.
                                            Try
                                                objConnSet = objConnMan.Connectors
                                            Catch
                                                Dim test8 As String = ""
                                            End Try
                                        End If

                                        ' The flag starts False for each element, so one element's
                                        ' result never carries over to the next.
                                        Dim blnHasSpeakersElecSystems As Boolean = False
                                        If Not objConnSet Is Nothing Then
                                            ' Connectors outside the electrical domain are passed
                                            ' over. The loop stops at the first electrical
                                            ' connector whose system type equals any of the three
                                            ' values. For example, a piping connector followed by
                                            ' an electrical connector with type 6 sets the flag on
                                            ' the second connector.
                                            For Each objTestConn As Connector In objConnSet
                                                If objTestConn.Domain = Domain.DomainElectrical Then
                                                    ' ElectricalSystemType is compared as a number
                                                    ' against three fixed values. Or evaluates all three
                                                    ' comparisons, and any single match is enough.
                                                    If objTestConn.ElectricalSystemType = 30 Or objTestConn.ElectricalSystemType = 6 Or objTestConn.ElectricalSystemType = 31 Then
                                                        blnHasSpeakersElecSystems = True
                                                        Exit For
                                                    End If
                                                End If
                                            Next
                                        End If
                                        'This looks to be an electrical element...
                                        If blnHasSpeakersElecSystems = True Then
                                            ' Only a connector match adds the element. Mechanical
                                            ' equipment that has an MEP model but no matching
                                            ' connector is left out of the list.
                                            ElementsToModifyList.Add(currentElement)
                                        Else
                                            'Do nothing...
                                        End If

                                    Else
                                        'Do nothing...
                                    End If
                                End If
                            End If
                        End If
                    Next
                Else
                    'If not, just add items from the filtered collector...
                    For Each currentElement In ElementCollection
                        ' This is the same connector test without the selection check. Any change
                        ' to the test must be made in both loops to keep the two modes consistent.
                        If currentElement.Category Is Nothing Then
                            'Do Nothing...
                        Else
                            If currentElement.Category.Id.IntegerValue = BuiltInCategory.OST_MechanicalEquipment Then

                                ' As in the selection-only loop, an element that is not a
                                ' FamilyInstance is skipped here, before its MEP model is read.
                                Dim objFamInst1 As FamilyInstance = TryCast(currentElement, FamilyInstance)
                                If objFamInst1 Is Nothing Then Continue For

                                Dim objMEPModel As MEPModel = objFamInst1.MEPModel
                                If Not objMEPModel Is Nothing Then
                                    Dim objElectricalSystemSet As HashSet(Of ElectricalSystem) = objMEPModel.GetElectricalSystems

                                    Dim objConnMan As ConnectorManager
                                    Dim objConnSet As ConnectorSet = Nothing
                                    Try
                                        ' If the ConnectorManager read throws, only this element
                                        ' is skipped; the loop carries on with the rest of the
                                        ' collection.
                                        objConnMan = objMEPModel.ConnectorManager
                                    Catch ex As Exception
                                        Continue For
                                    End Try

                                    If Not objConnMan Is Nothing Then
                                        Try
                                            objConnSet = objConnMan.Connectors
                                        Catch
                                            Dim test8 As String = ""
                                        End Try

                                    End If

                                    Dim blnHasSpeakersElecSystems As Boolean = False
                                    If Not objConnSet Is Nothing Then
                                        For Each objTestConn As Connector In objConnSet
                                            If objTestConn.Domain = Domain.DomainElectrical Then
                                                ' These are the same three values as in the
                                                ' selection-only loop; the two lists must match, or
                                                ' the modes will disagree about which equipment
                                                ' qualifies.
                                                If objTestConn.ElectricalSystemType = 30 Or objTestConn.ElectricalSystemType = 6 Or objTestConn.ElectricalSystemType = 31 Then
                                                    blnHasSpeakersElecSystems = True
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                    End If
                                    'This looks to be an electrical element...
                                    If blnHasSpeakersElecSystems = True Then
                                        ElementsToModifyList.Add(currentElement)
                                    Else
                                        'Do nothing...
                                    End If
                                Else
                                    'Do nothing
                                End If
                            End If
                        End If
                    Next
                End If

            ElseIf PresetsComboBox.Text = "Electrical Equipment" Then

                'Filter for category

                'To start, test for selected items only...
                If RadioButton_selecteditemsonly.Checked = True Then
                    'Get all elements from the filtered collector that intersect with the selection set...
                    For Each currentElement In ElementCollection
                        ' The Electrical Equipment, Electrical Fixtures, Lighting Devices,
                        ' Lighting Fixtures, Air Terminals and Plumbing Fixtures presets share one
                        ' structure. Each uses the base candidate set and differs only in the
                        ' BuiltInCategory tested.
                        If currentElement.Category Is Nothing Then
                            'Do Nothing...
                        Else
                            If selset.Contains(currentElement.Id) Or LinkedElementsToModify.Contains(currentElement) Then
                                If currentElement.Category.Id.IntegerValue = BuiltInCategory.OST_ElectricalEquipment Then
                                    ElementsToModifyList.Add(currentElement)
                                End If
                            End If
                        End If
                    Next
                Else
                    'If not, just add items from the filtered collector...
                    For Each currentElement In ElementCollection
                        If currentElement.Category Is Nothing Then
                            'Do Nothing...
                        Else
                            ' Without the selection test, every candidate of this category is
                            ' taken, whether it came from the active document or a linked one.
                            If currentElement.Category.Id.IntegerValue = BuiltInCategory.OST_ElectricalEquipment Then
                                ElementsToModifyList.Add(currentElement)
                            End If
                        End If
                    Next
                End If

            ElseIf PresetsComboBox.Text = "Electrical Fixtures" Then

                'Filter for category

                'To start, test for selected items only...
                If RadioButton_selecteditemsonly.Checked = True Then
                    'Get all elements from the filtered collector that intersect with the selection set...
                    For Each currentElement In ElementCollection
                        If currentElement.Category Is Nothing Then
                            'Do Nothing...
                        Else
                            If selset.Contains(currentElement.Id) Or LinkedElementsToModify.Contains(currentElement) Then
                                ' The selection test comes before the category test here too,
                                ' matching the ordering of the other presets.
                                If currentElement.Category.Id.IntegerValue = BuiltInCategory.OST_ElectricalFixtures Then
                                    ElementsToModifyList.Add(currentElement)
                                End If
                            End If
                        End If
                    Next
                Else
                    'If not, just add items from the filtered collector...
                    For Each currentElement In ElementCollection
                        If currentElement.Category Is Nothing Then
                            'Do Nothing...
                        Else
                            If currentElement.Category.Id.IntegerValue = BuiltInCategory.OST_ElectricalFixtures Then
                                ElementsToModifyList.Add(currentElement)
                            End If
                        End If
                    Next
                End If

            ElseIf PresetsComboBox.Text = "Lighting Devices" Then

                'Filter for category

                'To start, test for selected items only...
                If RadioButton_selecteditemsonly.Checked = True Then
                    'Get all elements from the filtered collector that intersect with the selection set...
                    For Each currentElement In ElementCollection
                        If currentElement.Category Is Nothing Then
                            'Do Nothing...
                        Else
                            If selset.Contains(currentElement.Id) Or LinkedElementsToModify.Contains(currentElement) Then
                                ' An element whose category id differs is ignored silently;
                                ' nothing is counted or reported for it.
                                If currentElement.Category.Id.IntegerValue = BuiltInCategory.OST_LightingDevices Then
                                    ElementsToModifyList.Add(currentElement)
                                End If
                            End If
                        End If
                    Next
                Else
                    'If not, just add items from the filtered collector...
                    For Each currentElement In ElementCollection
                        If currentElement.Category Is Nothing Then
                            'Do Nothing...
                        Else
                            If currentElement.Category.Id.IntegerValue = BuiltInCategory.OST_LightingDevices Then
                                ElementsToModifyList.Add(currentElement)
                            End If
                        End If
                    Next
                End If

            ElseIf PresetsComboBox.Text = "Lighting Fixtures" Then

                'Filter for category

                'To start, test for selected items only...
                If RadioButton_selecteditemsonly.Checked = True Then
                    'Get all elements from the filtered collector that intersect with the selection set...
                    For Each currentElement In ElementCollection
                        If currentElement.Category Is Nothing Then
                            'Do Nothing...
                        Else
                            If selset.Contains(currentElement.Id) Or LinkedElementsToModify.Contains(currentElement) Then
                                ' The lighting fixtures category is a separate id from lighting
                                ' devices, so the two presets never overlap.
                                If currentElement.Category.Id.IntegerValue = BuiltInCategory.OST_LightingFixtures Then
                                    ElementsToModifyList.Add(currentElement)
                                End If
                            End If
                        End If
                    Next
                Else
                    'If not, just add items from the filtered collector...
                    For Each currentElement In ElementCollection
                        If currentElement.Category Is Nothing Then
                            'Do Nothing...
                        Else
                            If currentElement.Category.Id.IntegerValue = BuiltInCategory.OST_LightingFixtures Then
                                ElementsToModifyList.Add(currentElement)
                            End If
                        End If
                    Next
                End If

            ElseIf PresetsComboBox.Text = "Air Terminals" Then

                'Filter for category
                'To start, test for selected items only...
                If RadioButton_selecteditemsonly.Checked = True Then
                    'Get all elements from the filtered collector that intersect with the selection set...
                    For Each currentElement In ElementCollection
                        If currentElement.Category Is Nothing Then
                            'Do Nothing...
                        Else
                            If selset.Contains(currentElement.Id) Or LinkedElementsToModify.Contains(currentElement) Then
                                ' Air Terminals are matched through the duct terminal category id.
                                If currentElement.Category.Id.IntegerValue = BuiltInCategory.OST_DuctTerminal Then
                                    ElementsToModifyList.Add(currentElement)
                                End If
                            End If
                        End If
                    Next
                Else
                    'If not, just add items from the filtered collector...
                    For Each currentElement In ElementCollection
                        If currentElement.Category Is Nothing Then
                            'Do Nothing...
                        Else
                            If currentElement.Category.Id.IntegerValue = BuiltInCategory.OST_DuctTerminal Then
                                ElementsToModifyList.Add(currentElement)
                            End If
                        End If
                    Next
                End If

            ElseIf PresetsComboBox.Text = "Plumbing Fixtures" Then

                'Filter for category

                'To start, test for selected items only...
                If RadioButton_selecteditemsonly.Checked = True Then
                    'Get all elements from the filtered collector that intersect with the selection set...
                    For Each currentElement In ElementCollection
                        If currentElement.Category Is Nothing Then
                            'Do Nothing...
                        Else
                            If selset.Contains(currentElement.Id) Or LinkedElementsToModify.Contains(currentElement) Then
                                ' Plumbing fixtures follow the same pattern, matched on their own
                                ' category id.
                                If currentElement.Category.Id.IntegerValue = BuiltInCategory.OST_PlumbingFixtures Then
                                    ElementsToModifyList.Add(currentElement)
                                End If
                            End If
                        End If
                    Next
                Else
                    'If not, just add items from the filtered collector...
                    For Each currentElement In ElementCollection
                        If currentElement.Category Is Nothing Then
                            'Do Nothing...
                        Else
                            If currentElement.Category.Id.IntegerValue = BuiltInCategory.OST_PlumbingFixtures Then
                                ElementsToModifyList.Add(currentElement)
                            End If
                        End If
                    Next
                End If

            ElseIf PresetsComboBox.Text = "Circuits" Then 'Caution needed here, if start and end connectors are orphaned...

                ' The Circuits preset builds its own collection, limited to electrical circuit and
                ' conduit run elements. If building it throws, a message is shown and
                ' ElementCollection keeps the base candidates. The category test in the final
                ' loops then narrows those to the same two categories.
                Try
                    'Filter for category
                    If RadioButton_CurrentView.Checked = True Then
                        Collector = New FilteredElementCollector(MyDoc, MyDoc.ActiveView.Id)
                    Else
                        Collector = New FilteredElementCollector(MyDoc)
                    End If
                    Dim catFilterA As New ElementCategoryFilter(BuiltInCategory.OST_ElectricalCircuit)
                    Dim catFilterB As New ElementCategoryFilter(BuiltInCategory.OST_ConduitRun)
                    ' An element passes if it belongs to either of the two categories.
                    Dim comboFilter1 As New LogicalOrFilter(catFilterA, catFilterB)
                    Dim nametypeFilter As ElementClassFilter
                    If UseElementTypes = True Then
                        nametypeFilter = New ElementClassFilter(GetType(ElementType))
                    Else
                        ' Passing True inverts the ElementClassFilter, so it passes everything
                        ' that is not an ElementType, that is, instances. Without True it keeps
                        ' only types. This same pairing picks the side of the split in every
                        ' filtered collection below.
                        nametypeFilter = New ElementClassFilter(GetType(ElementType), True)
                    End If
                    ' An element must be in one of the two categories and also on the chosen side
                    ' of the type or instance split.
                    Dim LogicalAndFilter As New LogicalAndFilter(comboFilter1, nametypeFilter)
                    ElementCollection = Collector.WherePasses(LogicalAndFilter).ToElements
                Catch ex As Exception
                    MsgBox("Unable to filter selected category.")
                End Try

                ' Exclusion happens after the active-document collection and before the linked
                ' pass, so the linked results appended below are unaffected.
                If ExcludeCurrent = True Then ElementCollection.Clear() 'Allow for excluding working file...

                'Add any linked elements
                If IncludeLinkedFiles = True Then
                    ' Each linked document gets its own category and class filters, built inside
                    ' its Try. A failure therefore loses only that document's results.
                    For Each doc2 As Document In LinkedFilesToModify

                        Dim Collector11 As FilteredElementCollector
                        If RadioButton_CurrentView.Checked = True Then
                            Collector11 = New FilteredElementCollector(doc2)
                        Else
                            Collector11 = New FilteredElementCollector(doc2)
                        End If
                        Try
                            'Filter for category
                            Dim catFilterA As New ElementCategoryFilter(BuiltInCategory.OST_ElectricalCircuit)
                            Dim catFilterB As New ElementCategoryFilter(BuiltInCategory.OST_ConduitRun)
                            Dim comboFilter1 As New LogicalOrFilter(catFilterA, catFilterB)
                            Dim nametypeFilter As ElementClassFilter
                            If UseElementTypes = True Then
                                nametypeFilter = New ElementClassFilter(GetType(ElementType))
                            Else
                                nametypeFilter = New ElementClassFilter(GetType(ElementType), True)
                            End If
                            Dim LogicalAndFilter As New LogicalAndFilter(comboFilter1, nametypeFilter)
                            Dim Collection As ICollection(Of Element) = Collector11.WherePasses(LogicalAndFilter).ToElements
                            For Each elem As Element In Collection
                                ElementCollection.Add(elem)
                            Next
                        Catch ex As Exception
                            MsgBox("Unable to filter one of the selected categories.")
                        End Try
                    Next
                End If

                'To start, test for selected items only...
                If RadioButton_selecteditemsonly.Checked = True Then
                    'Get all elements from the filtered collector that intersect with the selection set...
                    For Each currentElement In ElementCollection
                        If currentElement.Category Is Nothing Then
                            'Do Nothing...
                        Else
                            If selset.Contains(currentElement.Id) Or LinkedElementsToModify.Contains(currentElement) Then
                                ' Either category id is accepted, matching the pair used in the
                                ' collector filter. Elements outside both categories are dropped
                                ' even if they are selected.
                                If currentElement.Category.Id.IntegerValue = BuiltInCategory.OST_ElectricalCircuit Or currentElement.Category.Id.IntegerValue = BuiltInCategory.OST_ConduitRun Then
                                    ElementsToModifyList.Add(currentElement)
                                End If
                            End If
                        End If
                    Next
                Else
                    'If not, just add items from the filtered collector...
                    For Each currentElement In ElementCollection
                        If currentElement.Category Is Nothing Then
                            'Do Nothing...
                        Else
                            If currentElement.Category.Id.IntegerValue = BuiltInCategory.OST_ElectricalCircuit Or currentElement.Category.Id.IntegerValue = BuiltInCategory.OST_ConduitRun Then
                                ElementsToModifyList.Add(currentElement)
                            End If
                        End If
                    Next
                End If

            ElseIf PresetsComboBox.Text = "Spaces" Then

                ' The Spaces preset follows the Circuits structure with the single MEP spaces
                ' category. On failure, the base candidates are narrowed by the category test in
                ' the final loops.
                Try
                    'Filter for category
                    If RadioButton_CurrentView.Checked = True Then
                        Collector = New FilteredElementCollector(MyDoc, MyDoc.ActiveView.Id)
                    Else
                        Collector = New FilteredElementCollector(MyDoc)
                    End If
                    Dim catFilter1 As New ElementCategoryFilter(BuiltInCategory.OST_MEPSpaces)
                    'Filter for category
                    Dim nametypeFilter As ElementClassFilter
                    If UseElementTypes = True Then
                        nametypeFilter = New ElementClassFilter(GetType(ElementType))
                    Else
                        nametypeFilter = New ElementClassFilter(GetType(ElementType), True)
                    End If
                    ' The space category is combined with the type or instance choice, so the
                    ' collection is restricted on both axes.
                    Dim LogicalAndFilter As New LogicalAndFilter(catFilter1, nametypeFilter)
                    ElementCollection = Collector.WherePasses(LogicalAndFilter).ToElements
                Catch ex As Exception
                    MsgBox("Unable to filter selected category.")
                End Try

                ' As in the other presets, only the active document's part is emptied; the linked
                ' spaces added next are kept.
                If ExcludeCurrent = True Then ElementCollection.Clear() 'Allow for excluding working file...

                'Add any linked elements
                If IncludeLinkedFiles = True Then
                    For Each doc2 As Document In LinkedFilesToModify

                        Dim Collector11 As FilteredElementCollector
                        If RadioButton_CurrentView.Checked = True Then
                            Collector11 = New FilteredElementCollector(doc2)
                        Else
                            Collector11 = New FilteredElementCollector(doc2)
                        End If
                        Try
                            'Filter for category
                            Dim catFilter1 As New ElementCategoryFilter(BuiltInCategory.OST_MEPSpaces)
                            'Filter for category
                            Dim nametypeFilter As ElementClassFilter
                            If UseElementTypes = True Then
                                nametypeFilter = New ElementClassFilter(GetType(ElementType))
                            Else
                                nametypeFilter = New ElementClassFilter(GetType(ElementType), True)
                            End If
                            Dim LogicalAndFilter As New LogicalAndFilter(catFilter1, nametypeFilter)
                            Dim Collection As ICollection(Of Element) = Collector11.WherePasses(LogicalAndFilter).ToElements
                            For Each elem As Element In Collection
                                ElementCollection.Add(elem)
                            Next
                        Catch ex As Exception
                            ' One linked document failing does not stop the other linked documents
                            ' from being collected.
                            MsgBox("Unable to filter one of the selected categories.")
                        End Try
                    Next
                End If

                'To start, test for selected items only...
                If RadioButton_selecteditemsonly.Checked = True Then
                    'Get all elements in the filtered collector that intersect with the selection set...
                    For Each currentElement In ElementCollection
                        ' The category test repeats what the collector filter already applied. It
                        ' matters when the filtered collection failed and ElementCollection still
                        ' holds the base candidates.
                        If currentElement.Category Is Nothing Then
                            'Do Nothing...
                        Else
                            If selset.Contains(currentElement.Id) Or LinkedElementsToModify.Contains(currentElement) Then
                                If currentElement.Category.Id.IntegerValue = BuiltInCategory.OST_MEPSpaces Then
                                    ElementsToModifyList.Add(currentElement)
                                End If
                            End If
                        End If
                    Next
                Else
                    'If not, just add items from the filtered collector...
                    For Each currentElement In ElementCollection
                        If currentElement.Category Is Nothing Then
                            'Do Nothing...
                        Else
                            If currentElement.Category.Id.IntegerValue = BuiltInCategory.OST_MEPSpaces Then
                                ElementsToModifyList.Add(currentElement)
                            End If
                        End If
                    Next
                End If

            ElseIf PresetsComboBox.Text = "Views" Then

                ' The Views preset collects only the views category, with the same scope and type
                ' choice as the other presets.
                Try
                    'Filter for category
                    If RadioButton_CurrentView.Checked = True Then
                        Collector = New FilteredElementCollector(MyDoc, MyDoc.ActiveView.Id)
                    Else
                        Collector = New FilteredElementCollector(MyDoc)
                    End If
                    Dim catFilter1 As New ElementCategoryFilter(BuiltInCategory.OST_Views)
                    Dim nametypeFilter As ElementClassFilter
                    If UseElementTypes = True Then
                        nametypeFilter = New ElementClassFilter(GetType(ElementType))
                    Else
                        nametypeFilter = New ElementClassFilter(GetType(ElementType), True)
                    End If
                    Dim LogicalAndFilter As New LogicalAndFilter(catFilter1, nametypeFilter)
                    ' With the current-view button, the collector is scoped to the active view, so
                    ' only the view elements found in that scope are returned.
                    ElementCollection = Collector.WherePasses(LogicalAndFilter).ToElements
                Catch ex As Exception
                    MsgBox("Unable to filter selected category.")
                End Try

                ' Exclusion and the linked pass behave as in the other presets.
                If ExcludeCurrent = True Then ElementCollection.Clear() 'Allow for excluding working file...

                'Add any linked elements
                If IncludeLinkedFiles = True Then
                    For Each doc2 As Document In LinkedFilesToModify
                        Dim Collector11 As FilteredElementCollector
                        If RadioButton_CurrentView.Checked = True Then
                            Collector11 = New FilteredElementCollector(doc2)
                        Else
                            Collector11 = New FilteredElementCollector(doc2)
                        End If
                        Try
                            'Filter for category
                            Dim catFilter1 As New ElementCategoryFilter(BuiltInCategory.OST_Views)
                            Dim nametypeFilter As ElementClassFilter
                            If UseElementTypes = True Then
                                nametypeFilter = New ElementClassFilter(GetType(ElementType))
                            Else
                                nametypeFilter = New ElementClassFilter(GetType(ElementType), True)
                            End If
                            Dim LogicalAndFilter As New LogicalAndFilter(catFilter1, nametypeFilter)
                            Dim Collection As ICollection(Of Element) = Collector11.WherePasses(LogicalAndFilter).ToElements
                            For Each elem As Element In Collection
                                ElementCollection.Add(elem)
                            Next
                        Catch ex As Exception
                            MsgBox("Unable to filter one of the selected categories.")
                        End Try
                    Next
                End If

                'To start, test for selected items only...
                If RadioButton_selecteditemsonly.Checked = True Then
                    'Get all elements in the filtered collector that intersect with the selection set...
                    For Each currentElement In ElementCollection
                        ' Unlike the other category presets, the final loops here apply no
                        ' Category test. Every element in ElementCollection is taken, subject only
                        ' to the selection test.
                        If selset.Contains(currentElement.Id) Or LinkedElementsToModify.Contains(currentElement) Then
                            ElementsToModifyList.Add(currentElement)
                        End If
                    Next
                Else
                    'If not, just add items from the filtered collector...
                    For Each currentElement In ElementCollection
                        ElementsToModifyList.Add(currentElement)
                    Next
                End If

            ElseIf PresetsComboBox.Text = "Sheets" Then

                ' The Sheets preset follows the same pattern with the sheets category, and its
                ' final loops keep the category test.
                Try
                    'Filter for category
                    If RadioButton_CurrentView.Checked = True Then
                        Collector = New FilteredElementCollector(MyDoc, MyDoc.ActiveView.Id)
                    Else
                        Collector = New FilteredElementCollector(MyDoc)
                    End If
                    ' Sheets are matched by their category id alone; the class filter then picks
                    ' types or instances.
                    Dim catFilter1 As New ElementCategoryFilter(BuiltInCategory.OST_Sheets)
                    Dim nametypeFilter As ElementClassFilter
                    If UseElementTypes = True Then
                        nametypeFilter = New ElementClassFilter(GetType(ElementType))
                    Else
                        nametypeFilter = New ElementClassFilter(GetType(ElementType), True)
                    End If
                    Dim LogicalAndFilter As New LogicalAndFilter(catFilter1, nametypeFilter)
                    ElementCollection = Collector.WherePasses(LogicalAndFilter).ToElements
                Catch ex As Exception
                    MsgBox("Unable to filter selected category.")
                End Try

                ' Only the active document's sheets are dropped; the linked sheets appended next
                ' are kept.
                If ExcludeCurrent = True Then ElementCollection.Clear() 'Allow for excluding working file...

                'Add any linked elements
                If IncludeLinkedFiles = True Then
                    For Each doc2 As Document In LinkedFilesToModify
                        Dim Collector11 As FilteredElementCollector
                        If RadioButton_CurrentView.Checked = True Then
                            Collector11 = New FilteredElementCollector(doc2)
                        Else
                            Collector11 = New FilteredElementCollector(doc2)
                        End If
                        Try
                            'Filter for category
                            Dim catFilter1 As New ElementCategoryFilter(BuiltInCategory.OST_Sheets)
                            Dim nametypeFilter As ElementClassFilter
                            If UseElementTypes = True Then
                                nametypeFilter = New ElementClassFilter(GetType(ElementType))
                            Else
                                nametypeFilter = New ElementClassFilter(GetType(ElementType), True)
                            End If
                            Dim LogicalAndFilter As New LogicalAndFilter(catFilter1, nametypeFilter)
                            Dim Collection As ICollection(Of Element) = Collector11.WherePasses(LogicalAndFilter).ToElements
                            For Each elem As Element In Collection
                                ElementCollection.Add(elem)
                            Next
                        Catch ex As Exception
                            MsgBox("Unable to filter one of the selected categories.")
                        End Try
                    Next
                End If

                'To start, test for selected items only...
                If RadioButton_selecteditemsonly.Checked = True Then
                    'Get all elements in the filtered collector that intersect with the selection set...
                    For Each currentElement In ElementCollection
                        ' Elements with a null Category are skipped; the rest are kept only if
                        ' they are in the sheets category.
                        If currentElement.Category Is Nothing Then
                            'Do Nothing...
                        Else
                            If selset.Contains(currentElement.Id) Or LinkedElementsToModify.Contains(currentElement) Then
                                If currentElement.Category.Id.IntegerValue = BuiltInCategory.OST_Sheets Then
                                    ElementsToModifyList.Add(currentElement)
                                End If
                            End If
                        End If
                    Next
                Else
                    'If not, just add items from the filtered collector...
                    For Each currentElement In ElementCollection
                        If currentElement.Category Is Nothing Then
                            'Do Nothing...
                        Else
                            If currentElement.Category.Id.IntegerValue = BuiltInCategory.OST_Sheets Then
                                ElementsToModifyList.Add(currentElement)
                            End If
                        End If
                    Next
                End If

            End If

        ElseIf OtherRadioButton.Checked Then 'OtherRadioButton

            'Get the collector...
            Dim Collector2 As FilteredElementCollector
            ' The category branch gets its own collector over the active document with the same
            ' view or document scope.
            If RadioButton_CurrentView.Checked = True Then
                Collector2 = New FilteredElementCollector(MyDoc, MyDoc.ActiveView.Id)
            Else
                Collector2 = New FilteredElementCollector(MyDoc)
            End If

            ' With an empty category list, no OR chain is built. The final step of this branch
            ' then adds nothing, so the result stays empty.
            If CategoriesToUseListBox.Items.Count > 0 Then
                'Get the filter
                Try

                    ' The reset keeps the FamilyInstance seed from the top of the method out of
                    ' the chain, so only listed categories count.
                    LogicalOrFilter7 = Nothing
                    'Put ALL category filters on this LogicalOrFilter7...
                    For Each Item As String In CategoriesToUseListBox.Items

                        ' GetCategoryFromString maps each list entry to a Category. An entry that
                        ' maps to Nothing adds no category filter to the chain.
                        Dim currentCategory2 As Category = GetCategoryFromString(Item)
                        If Not currentCategory2 Is Nothing Then
                            Try
                                Dim cat2filter As New ElementCategoryFilter(currentCategory2.Id)
                                ' The first category seeds the chain as an OR with itself, and the
                                ' next line ORs it in again. Repeating a filter inside an OR does
                                ' not change what passes. For example, entries A and B give ((A or
                                ' A) or A) or B, which passes exactly A or B.
                                If LogicalOrFilter7 Is Nothing Then
                                    LogicalOrFilter7 = New LogicalOrFilter(cat2filter, cat2filter)
                                End If
                                LogicalOrFilter7 = New LogicalOrFilter(LogicalOrFilter7, cat2filter)
                            Catch ex As Exception
                                ' A failure on one category is swallowed, so the remaining
                                ' categories still join the chain.
                                Dim test12 As String = ""
                            End Try
                        End If

                    Next

                Catch ex As Exception
                    MsgBox("Unable to filter one of the selected categories.")
                End Try
            End If

            'Create list of Category-Levels that will be covered under the System_Other_Links Category...
            Dim ExcludedFromSystemLinks As New List(Of String)
            ' This list holds category strings that the System_Links_Other scan must skip. An
            ' element whose category string is in it is not added by that scan.
            ExcludedFromSystemLinks = GetListofCategoriesAndSubcategories()

            Try

                ' This type or instance filter is shared by the listed categories and by each
                ' special entry added below.
                Dim nametypeFilter As ElementClassFilter
                If UseElementTypes = True Then
                    nametypeFilter = New ElementClassFilter(GetType(ElementType))
                Else
                    nametypeFilter = New ElementClassFilter(GetType(ElementType), True)
                End If


                ' LogicalAndFilter43 combines the listed categories with the type or instance
                ' choice, and each special entry present below extends it with an OR. It stays
                ' Nothing when no category filter exists and no special entry is listed.
                Dim LogicalAndFilter43 As LogicalAndFilter
                If Not LogicalOrFilter7 Is Nothing Then
                    LogicalAndFilter43 = New LogicalAndFilter(LogicalOrFilter7, nametypeFilter)
                End If
                Dim IncrementUndoVariable As Integer = 0

                ' collection99 gathers elements for the System_Links_Other entry. They are
                ' appended after the filtered collection is taken, so they never go through
                ' LogicalAndFilter43.
                Dim collection99 As New List(Of Element)
                collection99.Clear()

                ' This entry is not a filter. It scans every type or instance in scope and picks
                ' elements by their category string.
                If CategoriesToUseListBox.Items.Contains("System_Links_Other") Then
                    'Add all system links first...
                    Dim Collector11 As FilteredElementCollector
                    If RadioButton_CurrentView.Checked = True Then
                        Collector11 = New FilteredElementCollector(MyDoc, MyDoc.ActiveView.Id)
                    Else
                        Collector11 = New FilteredElementCollector(MyDoc)
                    End If
                    Dim ElementCollection11 As ICollection(Of Element)
                    If UseElementTypes = True Then
                        ElementCollection11 = Collector11.WhereElementIsElementType.ToElements
                    Else
                        ElementCollection11 = Collector11.WhereElementIsNotElementType.ToElements
                    End If
                    For Each elem As Element In ElementCollection11
                        ' Element has no category info
                        Dim strCategory As String
                        ' An element without a Category is always taken by this scan, since no
                        ' category filter could match it.
                        If elem.Category Is Nothing Then
                            collection99.Add(elem)
                        Else
                            ' An element whose category string comes back as Nothing is skipped
                            ' entirely.
                            strCategory = GetCategoryString(elem, MyDoc)
                            If strCategory Is Nothing Then
                                Continue For
                            End If
                            ' For "Views" and "Cameras", the element is added when its family
                            ' string is "Element". It then still goes on to the excluded-list test
                            ' below. Other categories whose string starts with "Views" are
                            ' skipped.
                            If strCategory = "Views" Or strCategory = "Cameras" Then
                                If GetFamilyStringFromElement(elem, MyDoc) = "Element" Then
                                    collection99.Add(elem)
                                End If
                            ElseIf strCategory.StartsWith("Views") Then
                                Continue For
                            End If
                            'Make sure the system link isn't in the excluded list...
                            If Not ExcludedFromSystemLinks.Contains(strCategory) Then
                                ' Any remaining element whose category string is not in
                                ' ExcludedFromSystemLinks is taken. For example, if the list holds
                                ' "Walls", a wall is not added here, while an element with an
                                ' unlisted category string is.
                                collection99.Add(elem)  'Passed all tests
                            End If
                        End If
                    Next
                End If

                'MODIFICATION TO FILTERS
                'Add wall reveals to filter (does not appear under System family category...)
                If CategoriesToUseListBox.Items.Contains("Wall Reveals") Then
                    ' Reveals get their own category filter ANDed with the type choice, and the
                    ' result is ORed onto any existing filter. Wrapping an OR in an AND with
                    ' itself keeps the LogicalAndFilter type without changing what passes.
                    Dim LogicalAndFilterRevBoards As New LogicalAndFilter(New ElementCategoryFilter(BuiltInCategory.OST_Reveals), nametypeFilter)
                    If LogicalAndFilter43 Is Nothing Then
                        ' With no earlier filter, the reveal filter stands alone as an OR with
                        ' itself.
                        Dim LogicalOrFilterRevBoards As New LogicalOrFilter(LogicalAndFilterRevBoards, LogicalAndFilterRevBoards)
                        LogicalAndFilter43 = New LogicalAndFilter(LogicalOrFilterRevBoards, LogicalOrFilterRevBoards)
                    Else
                        Dim LogicalOrFilterRevBoards As New LogicalOrFilter(LogicalAndFilter43, LogicalAndFilterRevBoards)
                        LogicalAndFilter43 = New LogicalAndFilter(LogicalOrFilterRevBoards, LogicalOrFilterRevBoards)
                    End If
                End If

                'MODIFICATION TO FILTERS
                'Add wall openings to filter (does not appear under System family category...)
                If CategoriesToUseListBox.Items.Contains("Wall Openings") Then
                    ' The two wall opening categories are ORed together, then added the same way
                    ' as reveals.
                    Dim ComboFilterRevisionInstances As New LogicalOrFilter(New ElementCategoryFilter(BuiltInCategory.OST_SWallRectOpening), New ElementCategoryFilter(BuiltInCategory.OST_ArcWallRectOpening))
                    Dim LogicalAndFilterRevisions As New LogicalAndFilter(ComboFilterRevisionInstances, nametypeFilter)
                    If LogicalAndFilter43 Is Nothing Then
                        Dim LogicalOrFilterRevisions As New LogicalOrFilter(LogicalAndFilterRevisions, LogicalAndFilterRevisions)
                        LogicalAndFilter43 = New LogicalAndFilter(LogicalOrFilterRevisions, LogicalOrFilterRevisions)
                    Else
                        Dim LogicalOrFilterRevisions As New LogicalOrFilter(LogicalAndFilter43, LogicalAndFilterRevisions)
                        LogicalAndFilter43 = New LogicalAndFilter(LogicalOrFilterRevisions, LogicalOrFilterRevisions)
                    End If
                End If

                'MODIFICATION TO FILTERS
                'Add Electrical Circuits to filter
                If CategoriesToUseListBox.Items.Contains("Electrical Circuits") Then
                    ' The circuit and conduit run categories are added by the same pattern, each
                    ' half limited by the type choice.
                    Dim ComboFilterCircuits As New LogicalOrFilter(New ElementCategoryFilter(BuiltInCategory.OST_ElectricalCircuit), New ElementCategoryFilter(BuiltInCategory.OST_ConduitRun))
                    Dim LogicalAndFilterCircuits As New LogicalAndFilter(ComboFilterCircuits, nametypeFilter)
                    If LogicalAndFilter43 Is Nothing Then
                        Dim LogicalOrFilterCircuits As New LogicalOrFilter(LogicalAndFilterCircuits, LogicalAndFilterCircuits)
                        LogicalAndFilter43 = New LogicalAndFilter(LogicalOrFilterCircuits, LogicalOrFilterCircuits)
                    Else
                        Dim LogicalOrFilterCircuits As New LogicalOrFilter(LogicalAndFilter43, LogicalAndFilterCircuits)
                        LogicalAndFilter43 = New LogicalAndFilter(LogicalOrFilterCircuits, LogicalOrFilterCircuits)
                    End If
                End If

                'MODIFICATION TO FILTERS
                'Add other link types to filter
                If CategoriesToUseListBox.Items.Contains("Imported Categories CAD Links") Then
                    'Add Imported Categories CAD Links to filter...
                    If LogicalAndFilter43 Is Nothing Then
                        ' The ImportInstance class filter is added without the type or instance
                        ' filter. It therefore contributes import instances whichever way
                        ' UseElementTypes is set.
                        Dim LogicalOrFilterOtherLinks As New LogicalOrFilter(New ElementClassFilter(GetType(Autodesk.Revit.DB.ImportInstance)), New ElementClassFilter(GetType(Autodesk.Revit.DB.ImportInstance)))
                        LogicalAndFilter43 = New LogicalAndFilter(LogicalOrFilterOtherLinks, LogicalOrFilterOtherLinks)
                    Else
                        Dim LogicalOrFilterOtherLinks As New LogicalOrFilter(LogicalAndFilter43, New ElementClassFilter(GetType(Autodesk.Revit.DB.ImportInstance)))
                        LogicalAndFilter43 = New LogicalAndFilter(LogicalOrFilterOtherLinks, LogicalOrFilterOtherLinks)
                    End If
                End If

                'Clear out ElementCollection and add back only non-link items in collector
                ElementCollection.Clear()
                'Filter by assembled filters up to this point (before adding excluded links)...
                If Not LogicalAndFilter43 Is Nothing Then
                    ' ElementCollection was cleared just before this. If no filter was built, it
                    ' stays empty and only the collection99 elements are added.
                    ElementCollection = Collector2.WherePasses(LogicalAndFilter43).ToElements
                End If

                'Add items to collector that are excluded by category...
                If collection99.Count > 0 Then
                    ' Elements from the System_Links_Other scan are appended without a second
                    ' filter pass.
                    For Each item As Element In collection99
                        ElementCollection.Add(item)
                    Next
                End If

            Catch ex As Exception
                ' One message covers a failure anywhere in the filter build. Whatever
                ' ElementCollection holds at that point goes on to the next steps.
                MsgBox("Unable to filter one or more of the selected categories.")
            End Try

            ' Clearing here removes both the filtered active elements and the System_Links_Other
            ' elements. The linked results follow.
            If ExcludeCurrent = True Then ElementCollection.Clear() 'Allow for excluding working file...

            'Add any linked elements
            If IncludeLinkedFiles = True Then
                ' For each linked document, the category chain, the special entries and the
                ' System_Links_Other scan are rebuilt and run against that document. The results
                ' are appended to ElementCollection.
                For Each mydoc2 As Document In LinkedFilesToModify
                    Dim Collector11 As FilteredElementCollector
                    If RadioButton_CurrentView.Checked = True Then
                        Collector11 = New FilteredElementCollector(mydoc2)
                    Else
                        Collector11 = New FilteredElementCollector(mydoc2)
                    End If

                    If CategoriesToUseListBox.Items.Count > 0 Then
                        'Get the filter
                        Try

                            ' LogicalOrFilter7 is rebuilt from the list for each linked document,
                            ' so the filter does not carry over from the active-document pass.
                            LogicalOrFilter7 = Nothing
                            'Put ALL category filters on this LogicalOrFilter7...
                            For Each Item As String In CategoriesToUseListBox.Items

                                Dim currentCategory2 As Category = GetCategoryFromString(Item)
                                If Not currentCategory2 Is Nothing Then
                                    Try
                                        Dim cat2filter As New ElementCategoryFilter(currentCategory2.Id)
                                        If LogicalOrFilter7 Is Nothing Then
                                            LogicalOrFilter7 = New LogicalOrFilter(cat2filter, cat2filter)
                                        End If
                                        LogicalOrFilter7 = New LogicalOrFilter(LogicalOrFilter7, cat2filter)
                                    Catch ex As Exception
                                        Dim test11 As String = ""
                                    End Try
                                End If

                            Next

                        Catch ex As Exception
                            MsgBox("Unable to filter one of the linked categories")
                        End Try
                    End If


                    Try
                        Dim nametypeFilter As ElementClassFilter
                        If UseElementTypes = True Then
                            nametypeFilter = New ElementClassFilter(GetType(ElementType))
                        Else
                            nametypeFilter = New ElementClassFilter(GetType(ElementType), True)
                        End If


                        ' LogicalAndFilter43B is the per-document counterpart of
                        ' LogicalAndFilter43 and follows the same rules for staying Nothing.
                        Dim LogicalAndFilter43B As LogicalAndFilter
                        If Not LogicalOrFilter7 Is Nothing Then
                            LogicalAndFilter43B = New LogicalAndFilter(LogicalOrFilter7, nametypeFilter)
                        End If

                        Dim collection100 As New List(Of Element)
                        collection100.Clear()

                        ' This scan passes mydoc2 to the string helpers, so category and family
                        ' names are read from the document that owns the element.
                        If CategoriesToUseListBox.Items.Contains("System_Links_Other") Then
                            'Add all system links first...
                            Dim Collector12 As FilteredElementCollector
                            If RadioButton_CurrentView.Checked = True Then
                                Collector12 = New FilteredElementCollector(mydoc2)
                            Else
                                Collector12 = New FilteredElementCollector(mydoc2)
                            End If
                            Dim ElementCollection12 As ICollection(Of Element)
                            If UseElementTypes = True Then
                                ElementCollection12 = Collector12.WhereElementIsElementType.ToElements
                            Else
                                ElementCollection12 = Collector12.WhereElementIsNotElementType.ToElements
                            End If
                            For Each elem As Element In ElementCollection12
                                ' Element has no category info
                                Dim strCategory As String
                                If elem.Category Is Nothing Then
                                    collection100.Add(elem)
                                Else
                                    strCategory = GetCategoryString(elem, mydoc2)
                                    If strCategory Is Nothing Then
                                        Continue For
                                    End If
                                    If strCategory = "Views" Or strCategory = "Cameras" Then
                                        If GetFamilyStringFromElement(elem, mydoc2) = "Element" Then
                                            collection100.Add(elem)
                                        End If
                                    ElseIf strCategory.StartsWith("Views") Then
                                        Continue For
                                    End If
                                    'Make sure the system link isn't in the excluded list...
                                    If Not ExcludedFromSystemLinks.Contains(strCategory) Then
                                        collection100.Add(elem)  'Passed all tests
                                    End If
                                End If
                            Next
                        End If
                        'MODIFICATION TO FILTERS
                        'Add wall reveals to filter (does not appear under System family category...)
                        If CategoriesToUseListBox.Items.Contains("Wall Reveals") Then
                            ' The special entries extend LogicalAndFilter43B exactly as they
                            ' extend the active-document filter.
                            Dim LogicalAndFilterRevBoards As New LogicalAndFilter(New ElementCategoryFilter(BuiltInCategory.OST_Reveals), nametypeFilter)
                            If LogicalAndFilter43B Is Nothing Then
                                Dim LogicalOrFilterRevBoards As New LogicalOrFilter(LogicalAndFilterRevBoards, LogicalAndFilterRevBoards)
                                LogicalAndFilter43B = New LogicalAndFilter(LogicalOrFilterRevBoards, LogicalOrFilterRevBoards)
                            Else
                                Dim LogicalOrFilterRevBoards As New LogicalOrFilter(LogicalAndFilter43B, LogicalAndFilterRevBoards)
                                LogicalAndFilter43B = New LogicalAndFilter(LogicalOrFilterRevBoards, LogicalOrFilterRevBoards)
                            End If
                        End If

                        'MODIFICATION TO FILTERS
                        'Add wall openings to filter (does not appear under System family category...)
                        If CategoriesToUseListBox.Items.Contains("Wall Openings") Then
                            Dim ComboFilterRevisionInstances As New LogicalOrFilter(New ElementCategoryFilter(BuiltInCategory.OST_SWallRectOpening), New ElementCategoryFilter(BuiltInCategory.OST_ArcWallRectOpening))
                            Dim LogicalAndFilterRevisions As New LogicalAndFilter(ComboFilterRevisionInstances, nametypeFilter)

                            If LogicalAndFilter43B Is Nothing Then
                                Dim LogicalOrFilterRevisions As New LogicalOrFilter(LogicalAndFilterRevisions, LogicalAndFilterRevisions)
                                LogicalAndFilter43B = New LogicalAndFilter(LogicalOrFilterRevisions, LogicalOrFilterRevisions)
                            Else
                                Dim LogicalOrFilterRevisions As New LogicalOrFilter(LogicalAndFilter43B, LogicalAndFilterRevisions)
                                LogicalAndFilter43B = New LogicalAndFilter(LogicalOrFilterRevisions, LogicalOrFilterRevisions)
                            End If
                        End If

                        ' The circuit and conduit run categories are ORed and limited by the type
                        ' choice, as in the active-document pass.
                        If CategoriesToUseListBox.Items.Contains("Electrical Circuits") Then
                            'Add Circuits to filter (they are System families)...
                            Dim ComboFilterCircuits As New LogicalOrFilter(New ElementCategoryFilter(BuiltInCategory.OST_ElectricalCircuit), New ElementCategoryFilter(BuiltInCategory.OST_ConduitRun))
                            Dim LogicalAndFilterCircuits As New LogicalAndFilter(ComboFilterCircuits, nametypeFilter)

                            If LogicalAndFilter43B Is Nothing Then
                                Dim LogicalOrFilterCircuits As New LogicalOrFilter(LogicalAndFilterCircuits, LogicalAndFilterCircuits)
                                LogicalAndFilter43B = New LogicalAndFilter(LogicalOrFilterCircuits, LogicalOrFilterCircuits)
                            Else
                                Dim LogicalOrFilterCircuits As New LogicalOrFilter(LogicalAndFilter43B, LogicalAndFilterCircuits)
                                LogicalAndFilter43B = New LogicalAndFilter(LogicalOrFilterCircuits, LogicalOrFilterCircuits)
                            End If
                        End If

                        ' Import instances again bypass the type or instance filter.
                        If CategoriesToUseListBox.Items.Contains("Imported Categories CAD Links") Then
                            'Add Imported Categories CAD Links to filter...
                            If LogicalAndFilter43B Is Nothing Then
                                Dim LogicalOrFilterOtherLinks As New LogicalOrFilter(New ElementClassFilter(GetType(Autodesk.Revit.DB.ImportInstance)), New ElementClassFilter(GetType(Autodesk.Revit.DB.ImportInstance)))
                                LogicalAndFilter43B = New LogicalAndFilter(LogicalOrFilterOtherLinks, LogicalOrFilterOtherLinks)
                            Else
                                Dim LogicalOrFilterOtherLinks As New LogicalOrFilter(LogicalAndFilter43B, New ElementClassFilter(GetType(Autodesk.Revit.DB.ImportInstance)))
                                LogicalAndFilter43B = New LogicalAndFilter(LogicalOrFilterOtherLinks, LogicalOrFilterOtherLinks)
                            End If
                        End If

                        ' Elems2 is filled only when a combined filter exists, and the Nothing
                        ' check below skips the loop otherwise.
                        Dim Elems2 As ICollection(Of Element)
                        If Not LogicalAndFilter43B Is Nothing Then
                            Elems2 = Collector11.WherePasses(LogicalAndFilter43B).ToElements
                        End If
                        If Not Elems2 Is Nothing Then
                            For Each elem As Element In Elems2
                                ElementCollection.Add(elem)
                            Next
                        End If

                        'Add item to collector that are excluded by category...
                        If collection100.Count > 0 Then
                            ' The scan results for this document are appended after its filtered
                            ' elements.
                            For Each item As Element In collection100
                                ElementCollection.Add(item)
                            Next
                        End If

                    Catch ex As Exception
                        ' If one linked document fails partway, whatever it added before the
                        ' failure stays in the collection.
                        MsgBox("Unable to filter one or more of the linked categories.")
                    End Try

                Next

            End If

            ' The selection test and the copy into ElementsToModifyList run only when at least one
            ' category is listed.
            If CategoriesToUseListBox.Items.Count > 0 Then

                'To start, test for selected items only...
                If RadioButton_selecteditemsonly.Checked = True Then
                    'Get all elements in the filtered collector that intersect with the selection set...
                    For Each currentElement In ElementCollection
                        ' The selection membership test matches the one used by the presets.
                        If selset.Contains(currentElement.Id) Or LinkedElementsToModify.Contains(currentElement) Then
                            ElementsToModifyList.Add(currentElement)
                        End If
                    Next
                Else
                    'If not, just add items from the filtered collector...
                    For Each currentElement In ElementCollection
                        ElementsToModifyList.Add(currentElement)
                    Next
                End If

            End If
        Else

        End If  'End of categories radiobuttons

        'We have reached the end of element collection for the current model or linked models...

        'Remove excess links from the links selection in cases where you make changes to the main set or to 
        'save time on applying changes to the data grid view.

        If IncludeLinkedFilesCheckBox.Checked = True Then
            ' LinkedElementsToModify is pruned to the linked elements that passed filtering, so
            ' any later use of that set matches what the tree shows. This method never adds to it.
            For Each myelement As Element In LinkedElementsToModify
                If ElementsToModifyList.Contains(myelement) Then
                Else
                    LinkedElementsToModify.Erase(myelement)
                End If
            Next
        End If

        'Display element count
        ItemCountLabel.Text = ElementsToModifyList.Count & " Elements in Filtered Selection"

        'Begin updating display tree
        TreeViewFamilyAndTypes.BeginUpdate()

        'Clear Tree
        TreeViewFamilyAndTypes.SuspendLayout()
        ' Nodes are rebuilt from scratch between BeginUpdate and EndUpdate, so the tree is redrawn
        ' once rather than once per node.
        TreeViewFamilyAndTypes.Nodes.Clear()

        ' These three lists record which category, family and type nodes exist. The same strings
        ' are the TreeNode keys, so Nodes.Item(key) finds the node created earlier.
        Dim listofcategoriesstrings As New List(Of String)
        Dim ListofFamilyStrings As New List(Of String)
        Dim ListofFamilyAndTypeCombos As New List(Of String)


        ' Maximum equals the element count and Value grows by one per element, so Value never
        ' passes Maximum.
        ProgressBar1.Maximum = ElementsToModifyList.Count
        ProgressBar1.Value = 0
        ProgressBar1.Visible = True
        ExcelCancelButton.Visible = True
        HasCancelled = False
        Dim IncrementUndoVariable2 As Integer = 0

        For Each elem As Element In ElementsToModifyList  'All valid filtered elements

            ' HasCancelled is checked before each element. On cancel, the flag is reset, the
            ' progress controls are hidden and the loop ends, so the tree shows only the elements
            ' handled so far. The count label still shows the full count.
            If HasCancelled = True Then
                MsgBox("User Cancelled.", MsgBoxStyle.OkOnly, "User Cancelled")
                HasCancelled = False
                ProgressBar1.Visible = False
                ExcelCancelButton.Visible = False
                ProgressBar1.Value = 0
                Me.Refresh()
                Exit For
            End If

            IncrementUndoVariable2 = IncrementUndoVariable2 + 1
            ProgressBar1.Value = IncrementUndoVariable2
            ' Every 1000th element, the bar is repainted and DoEvents runs pending messages. This
            ' is the only point in the loop where a click handler can run and set HasCancelled.
            ' For example, 2500 elements give pauses at 1000 and 2000.
            If IncrementUndoVariable2 Mod 1000 = 0 Then
                ProgressBar1.Refresh()
                System.Windows.Forms.Application.DoEvents()
            End If

            ' These three strings are the grouping keys; elements that share all three land on the
            ' same type node.
            Dim strCategory As String = GetCategoryString(elem, MyDoc)
            Dim strFamily As String = GetFamilyStringFromElement(elem, MyDoc)
            Dim strType As String = GetTypeStringFromElement(elem, MyDoc)

            Dim catname As TreeNode
            ' The first element of a category creates its node; later elements reuse it.
            If Not listofcategoriesstrings.Contains(strCategory) Then
                'Create top level items (unique Categories)

                catname = TreeViewFamilyAndTypes.Nodes.Add(strCategory, strCategory)
                ' ImageIndex acts as this node's element counter. It starts at 1 and grows by one
                ' for each further element of the category. For example, three doors give
                ' ImageIndex 3 and the root text "Doors (3)".
                catname.ImageIndex = 1
                catname.NodeFont = New Font(TreeViewFamilyAndTypes.Font, FontStyle.Bold)
                catname.BackColor = System.Drawing.Color.WhiteSmoke
                listofcategoriesstrings.Add(strCategory)
            Else
                ' On a repeat visit the existing node is found by key and its counter grows by
                ' one.
                catname = TreeViewFamilyAndTypes.Nodes.Item(strCategory)
                catname.ImageIndex = catname.ImageIndex + 1
            End If

            'Create a new level for the items with categories...
            Dim FamilyTreeString1 As String = "[" & strCategory & "] " & strFamily
            ' Family keys include the category in brackets, so the same family name in two
            ' categories gets two nodes, for example "[Doors] Single" and "[Windows] Single".
            Dim familyname As TreeNode
            If Not ListofFamilyStrings.Contains(FamilyTreeString1) Then

                ' Create sub-level items (unique Families)
                familyname = catname.Nodes.Add(FamilyTreeString1, strFamily)

                ' The family counter starts at 1, like the category counter.
                familyname.ImageIndex = 1
                ListofFamilyStrings.Add(FamilyTreeString1)

            Else
                'Find sub-level items (unique Families)
                familyname = catname.Nodes.Item(FamilyTreeString1)

                ' Each further element of the same category and family adds one to this family's
                ' count.
                familyname.ImageIndex = familyname.ImageIndex + 1
            End If

            'Create a new level for the items with categories, And families...
            Dim StringLevel3FamilyAndType As String = "[" & strCategory & "] " + strFamily & "->" & strType

            Dim Typename As TreeNode
            ' Type keys join category, family and type, so a type name is unique only within its
            ' family.
            If Not ListofFamilyAndTypeCombos.Contains(StringLevel3FamilyAndType) Then
                ' When the family and type strings are equal, no type node is made and the key is
                ' not recorded. Each such element comes back here and is counted only on its
                ' family node.
                If strFamily = strType Then
                Else
                    'Create sub-sub-level items (unique Family and Types within Families)
                    Typename = familyname.Nodes.Add(StringLevel3FamilyAndType, strType)

                    Typename.ImageIndex = 1
                    ' The italic font marks the third level apart from the bold category nodes.
                    Typename.NodeFont = New Font(TreeViewFamilyAndTypes.Font, FontStyle.Italic)
                    ListofFamilyAndTypeCombos.Add(StringLevel3FamilyAndType)
                End If
            Else
                ' On a repeat visit the existing type node's counter grows by one.
                Typename = familyname.Nodes.Item(StringLevel3FamilyAndType)

                Typename.ImageIndex = Typename.ImageIndex + 1
            End If

        Next

        ' While the flag is False, RefreshItemList returns at its guard, so the node Checked
        ' changes below cannot start another refresh.
        FinishedInitializing = False
        For Each root4 As TreeNode In TreeViewFamilyAndTypes.Nodes
            ' The count is appended to root nodes only. For example, "Doors" with ImageIndex 3
            ' becomes "Doors (3)".
            root4.Text = root4.Text + " (" & root4.ImageIndex.ToString & ")"
            ' Every root starts checked after a refresh, whatever its check state was before.
            root4.Checked = True
            ' Only roots that have children are passed to SetAllNodeQuantities.
            If root4.Nodes.Count > 0 Then
                SetAllNodeQuantities(root4)
            End If
            root4.Expand()  'Allow default expansion for all nodes in case I change my mind...
        Next

        'Re-Enable Event Handling
        FinishedInitializing = True

        'End Update to Tree
        TreeViewFamilyAndTypes.Sort()

        ' Done updating display tree
        TreeViewFamilyAndTypes.ResumeLayout()

        ' EndUpdate comes after Sort and ResumeLayout, so the sorted tree, with counts already in
        ' its root text, is drawn once.
        TreeViewFamilyAndTypes.EndUpdate()
        ExcelCancelButton.Visible = False
        ProgressBar1.Visible = False
        ProgressBar1.Value = 0
        ' A failure while repainting is swallowed, so the parameter lists below still load.
        Try
            Me.Refresh()
            System.Windows.Forms.Application.DoEvents()
        Catch ex As Exception
            Dim test8 As String = ""
            'Do nothing
        End Try

        ' This is called only after filtering and tree building are done. Its result is then
        ' copied into all seven parameter pickers below.
        ListOfParamsForUse = GetListOfPropertiesAndParametersFromSet()

        'Add default list of parameters to combobox

        FilterByParamComboBox.Items.Clear()
        ' Each picker is cleared before AddRange, so no names from the previous selection remain.
        FilterByParamComboBox.Items.AddRange(ListOfParamsForUse)
        textbox_byname.Items.Clear()
        textbox_byname.Items.AddRange(ListOfParamsForUse)

        'For Listbox
        ListBoxParams.Items.Clear()
        ListBoxParams.Items.AddRange(ListOfParamsForUse)

        'Prefix
        textbox_useparamasprefix.Items.Clear()
        textbox_useparamasprefix.Items.AddRange(ListOfParamsForUse)

        ' The copy and transfer pickers get the same list as the filter pickers, so every
        ' parameter choice on the form draws from one source.
        ComboBox_CopyFromParameter.Items.Clear()
        ComboBox_CopyFromParameter.Items.AddRange(ListOfParamsForUse)
        ComboBoxTransferFromParameter.Items.Clear()
        ComboBoxTransferFromParameter.Items.AddRange(ListOfParamsForUse)
        ComboBoxTransfer2Parameter.Items.Clear()
        ComboBoxTransfer2Parameter.Items.AddRange(ListOfParamsForUse)

    End Sub

#End Region

End Class
