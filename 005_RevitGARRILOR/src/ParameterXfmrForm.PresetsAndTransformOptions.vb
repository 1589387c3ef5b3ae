' Saves and loads filter presets for the parameter transformer form, and sets up the options used
' when creating elements. Saving copies the current categories and filter settings into a
' ManagePresets dialog. Loading parses a tab-separated line from RFSettings.ini in the Documents
' folder back into the same controls. Several option handlers show, hide or enable groups of
' controls, and once FinishedInitializing is set they colour a recalculation or filter button
' light pink. The family-and-type tree keeps parent and child check marks consistent. The type
' lookups turn "Category::[Family]Type" text into element types in MyDoc, matched by name.
Imports Autodesk.Revit
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Events
Imports Autodesk.Revit.Attributes
Imports System.IO
Imports System.Management

Partial Public Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Prepares a ManagePresets dialog prefilled with this form's current categories and filter
    ''' choices; the dialog does the saving, and this form only refreshes its preset list
    ''' afterwards.
    ''' </summary>
    Private Sub SaveAsPresetButton_Click(sender As Object, e As EventArgs) Handles SaveAsPresetButton.Click
        ' The suggested template name is the first listed category followed by " Filter"; for
        ' example, "Furniture" becomes "Furniture Filter".
        Dim ManagePresetsForm As New ManagePresets

        'Make sure that they have selected any categories before dropping into managepresets
        'since it makes no sense to build a filter with no categories.
        If CategoriesToUseListBox.Items.Count < 1 Then
            ' At least one category is required; with an empty list the dialog is never opened.
            MsgBox("Please add categories to your filter before saving as a template.", vbOKOnly, "Specify Categories")
            Exit Sub
        End If

        'Fill in the information from the ParameterXfmrForm
        ManagePresetsForm.TemplateNameTextBox.Text = CategoriesToUseListBox.Items(0) & " Filter"

        'Move over the current categories
        For Each CategoryString As String In CategoriesToUseListBox.Items
            ' Categories are copied in list order, so the first one is still the one the default
            ' name was built from.
            ManagePresetsForm.CategoriesListBox.Items.Add(CategoryString)
        Next

        'Assume if there is a filter parameter, then there is a filter.  Store the rest of the filtering items
        If FilterByParamComboBox.Text <> "" Then
            ' An empty filter-parameter text means no parameter filter is stored with the preset.
            ManagePresetsForm.IncludeParameterFilterCheckBox.Checked = True
        Else
            ManagePresetsForm.IncludeParameterFilterCheckBox.Checked = False
        End If
        ' Run-on-load always starts unchecked; the user must tick it in the dialog for the preset
        ' to rerun the filter when it is loaded.
        ManagePresetsForm.RunFilterCheckBox.Checked = False

        ' The filter fields are copied even when the include box is unchecked, so the dialog
        ' receives the raw values either way.
        ManagePresetsForm.FilterParameterTextBox.Text = FilterByParamComboBox.Text
        ManagePresetsForm.FilterByCompareTypeComboBox.Text = FilterByCompareTypeComboBox.Text
        ManagePresetsForm.FilterByValueTextBox.Text = FilterByValueTextBox.Text
        ' The three scope radio buttons are copied one by one, so whichever is checked here is
        ' also checked in the dialog.
        ManagePresetsForm.FilterByTypeRadioButton.Checked = FilterByTypeRadioButton.Checked
        ManagePresetsForm.FilterByInstanceRadioButton.Checked = FilterByInstanceRadioButton.Checked
        ManagePresetsForm.FilterByEitherRadioButton.Checked = FilterByEitherRadioButton.Checked

        'Launch the managepresets form
        ManagePresetsForm.ShowDialog()
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here
        ' explicitly.
        ManagePresetsForm.Dispose()
        ' Refreshing afterwards lets a preset saved in the dialog appear in this form's preset
        ' list.
        RefreshPresetsCombobox()
    End Sub

    ''' <summary>
    ''' Opens the preset dialog without copying any values from this form, then reloads the preset
    ''' list when it closes.
    ''' </summary>
    Private Sub ManagePresetsButton_Click(sender As Object, e As EventArgs) Handles ManagePresetsButton.Click
        Dim ManagePresetsForm As New ManagePresets
        ' Nothing converts to an empty Color, which returns the name box to its default
        ' background.
        ManagePresetsForm.TemplateNameTextBox.BackColor = Nothing
        ManagePresetsForm.ShowDialog()
        ManagePresetsForm.Dispose()
        RefreshPresetsCombobox()
    End Sub

    ''' <summary>
    ''' Finds the preset named PresetNameToFind in RFSettings.ini and loads its categories and
    ''' filter settings into the form; if the file or the name is absent, the form is left
    ''' unchanged.
    ''' </summary>
    Private Sub SetFieldsFromPresetName(PresetNameToFind As String)
        'First read the settings file from the BradeRia Files folder in Documents
        Dim strFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        strFolder &= "\BradeRia Files\"
        ' Creating the folder first makes sure the path exists on first use; CreateDirectory does
        ' nothing when the folder already exists.
        My.Computer.FileSystem.CreateDirectory(strFolder)
        Dim SettingsFilename As String = strFolder & "RFSettings.ini"
        ' Dir returns an empty string when the file is absent, so a missing settings file skips
        ' all loading.
        If Dir(SettingsFilename) <> "" Then
            'Read entire text file into array in RAM.  
            Dim SettingsArray As Array
            Dim SettingsLines As New List(Of String)
            SettingsArray = File.ReadAllLines(SettingsFilename)
            SettingsLines.AddRange(SettingsArray)
            ' The lines now live in SettingsLines, so the array contents are no longer needed
            ' after the copy.
            Array.Clear(SettingsArray, 0, SettingsArray.Length)
            'Loop through each entry to find the TransformationPreset recods.

            For Line = 0 To SettingsLines.Count - 1

                ' A preset line holds the marker, the preset name, then "]=" and the settings;
                ' lines without the marker are skipped.
                If InStr(SettingsLines(Line), "[ParameterTransformerPreset") <> 0 Then
                    Dim SpanPosition As Integer = SettingsLines(Line).IndexOf("]=")
                    ' The name starts at index 28, one character past the 27-character marker.
                    ' Requiring "]=" beyond index 28 skips lines with an empty name. For example,
                    ' "]=" at index 33 gives a five-character name from index 28 to 32.
                    If SpanPosition > 28 Then
                        ' Only the first line whose name matches is used; the loop exits after
                        ' processing it, so later duplicates are ignored.
                        Dim PresetName As String = SettingsLines(Line).Substring(28, SpanPosition - 28)
                        'Got a Preset Name.  Now test to see if it's a match to our 
                        If PresetName = PresetNameToFind Then
                            'We found the preset we're looking for.  Extract the settings.

                            Dim SettingsText As String = SettingsLines(Line).Substring(SettingsLines(Line).IndexOf("]=") + 2)

                            ' The text after "]=" is tab-separated and read by field number: 1
                            ' categories, 2 include-filter flag, 3 run-filter flag, 4 to 6
                            ' parameter, comparison and value, and 7 the type/instance scope.
                            Dim CategoriesString As String = GetSpecificValueFromString(SettingsText, 1, vbTab)
                            ' Categories are separated by semicolons; empty pieces from a trailing
                            ' or doubled semicolon are skipped below.
                            Dim PreviousCategoriesArray As String() = CategoriesString.Split(";"c)

                            ' Existing categories are replaced, not merged.
                            CategoriesToUseListBox.Items.Clear()
                            For Each Value In PreviousCategoriesArray
                                If Value <> "" Then
                                    CategoriesToUseListBox.Items.Add(Value)
                                End If
                            Next
                            ' The flags are compared with the literal "True", so any other text,
                            ' including an empty field, counts as off.
                            Dim IncludeFilterStatus As String = GetSpecificValueFromString(SettingsText, 2, vbTab) 'IncludeFilterCheckBox
                            Dim RunFilterStatus As String = GetSpecificValueFromString(SettingsText, 3, vbTab)
                            ' When the include flag is off, the filter controls keep whatever
                            ' values they already held.
                            If IncludeFilterStatus = "True" Then
                                FilterByParamComboBox.Text = GetSpecificValueFromString(SettingsText, 4, vbTab) 'FilterByParamComboBox
                                FilterByCompareTypeComboBox.Text = GetSpecificValueFromString(SettingsText, 5, vbTab) 'FilterByCompareTypeComboBox
                                FilterByValueTextBox.Text = GetSpecificValueFromString(SettingsText, 6, vbTab) 'FilterByValueTextBox

                                Dim SubSelection As String = GetSpecificValueFromString(SettingsText, 7, vbTab) 'Type or instance or either.
                                ' Any scope text other than "Type" or "Instance", including an
                                ' empty field, selects Either.
                                If SubSelection = "Type" Then
                                    FilterByTypeRadioButton.Checked = True
                                ElseIf SubSelection = "Instance" Then
                                    FilterByInstanceRadioButton.Checked = True
                                Else
                                    FilterByEitherRadioButton.Checked = True
                                End If
                            End If
                            ' OtherRadioButton is checked for every loaded preset, whether or not
                            ' it carries a filter.
                            OtherRadioButton.Checked = True

                            'Rather than force the user to go re-filter everything, just let
                            'RunFilter do it.  This should set the runfilter flag automatically,
                            'Which will force it to get run in addelements.
                            If RunFilterStatus = "True" Then
                                ' Runs only when the run flag was saved as "True"; otherwise the
                                ' loaded filter is set up but not applied.
                                RunParameterFilter()
                            End If

                            'Once we've found and processed it, exit the loop
                            Exit For
                        End If
                    End If
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Shows the translation dialog for "Parameter Linker", then re-applies translations to this
    ''' form; the message warns that some changes only appear after reopening the tool.
    ''' </summary>
    Private Sub LanguageOptionsButton_Click(sender As Object, e As EventArgs) Handles LanguageOptionsButton.Click
        Dim langForm As New RFTranslate("Parameter Linker")
        langForm.ShowDialog()
        MsgBox("You will need to close and reopen the tool to see all translation changes.", vbOKOnly, "Translation Changes")
        FileRoutines.TranslateThisForm(Me, False)
    End Sub

    ''' <summary>
    ''' Acts only when this option becomes checked; showing the controls again is left to
    ''' RadioButtonRayCast_CheckedChanged.
    ''' </summary>
    Private Sub RadioButtonSamePlace_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonSamePlace.CheckedChanged
        If RadioButtonSamePlace.Checked Then
            ComboBoxGeometryToUse.Visible = False
            LabelGeometryToUse.Visible = False
            GroupBoxPlacementOptions.Visible = False
            If FinishedInitializing Then
                ' The pink colour is applied only after FinishedInitializing is set, so loading
                ' the form's initial state does not mark locations for recalculation.
                ButtonRecalcLocations.BackColor = System.Drawing.Color.LightPink
            End If
        End If
    End Sub

    Private Sub RadioButtonRayCast_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonRayCast.CheckedChanged
        ' During initialization the whole handler is skipped, so neither visibility nor enabled
        ' states change.
        If FinishedInitializing = False Then Exit Sub
        If RadioButtonRayCast.Checked Then
            ComboBoxGeometryToUse.Visible = True
            LabelGeometryToUse.Visible = True
            GroupBoxPlacementOptions.Visible = True

            ' In ray cast mode the path options and the perimeter group exclude each other. With
            ' RadioButtonPerimeter checked only the perimeter group is enabled; otherwise only the
            ' three path check boxes are.
            CheckBoxAlongPath.Enabled = Not RadioButtonPerimeter.Checked
            CheckBoxAtPathStart.Enabled = Not RadioButtonPerimeter.Checked
            CheckBoxAtPatheEnd.Enabled = Not RadioButtonPerimeter.Checked
            GroupBoxPerimeter.Enabled = RadioButtonPerimeter.Checked
            If FinishedInitializing Then
                ButtonRecalcLocations.BackColor = System.Drawing.Color.LightPink
            End If
        Else
            ' When ray casting is turned off, all these controls are re-enabled, and visibility is
            ' left to the handler of the newly chosen option.
            GroupBoxPerimeter.Enabled = True
            CheckBoxAlongPath.Enabled = True
            CheckBoxAtPathStart.Enabled = True
            CheckBoxAtPatheEnd.Enabled = True
        End If
    End Sub

    Private Sub TreeViewFamilyAndTypes_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TreeViewFamilyAndTypes.AfterSelect

    End Sub

    ''' <summary>
    ''' Recursively sets every descendant of treeNode to nodeChecked, depth first. Each assignment
    ''' raises AfterCheck with action Unknown, which TreeViewFamilyAndTypes_AfterCheck ignores.
    ''' </summary>
    Private Sub CheckAllChildNodes(ByVal treeNode As System.Windows.Forms.TreeNode, ByVal nodeChecked As Boolean)
        Dim node As System.Windows.Forms.TreeNode
        For Each node In treeNode.Nodes
            node.Checked = nodeChecked
            If node.Nodes.Count > 0 Then
                CheckAllChildNodes(node, nodeChecked)
            End If
        Next node
    End Sub

    ''' <summary>
    ''' Keeps tree check marks consistent after a user click or key press. Children follow their
    ''' parent, and the parent and grandparent follow their children, up to two levels above the
    ''' changed node.
    ''' </summary>
    Private Sub TreeViewFamilyAndTypes_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewFamilyAndTypes.AfterCheck
        If FinishedInitializing = False Then Exit Sub
        ' Programmatic changes arrive with TreeViewAction.Unknown, so only user actions run this
        ' logic and cascaded changes do not re-enter it.
        If e.Action <> TreeViewAction.Unknown Then
            ' FinishedInitializing is cleared while updating, so AfterCheck events raised by the
            ' parent changes below exit at the first check; it is set back at the end.
            FinishedInitializing = False

            ' Any user change to the tree marks the filter button light pink.
            FilterWholeSelectionButton.BackColor = System.Drawing.Color.LightPink

            If e.Node.Nodes.Count > 0 Then
                'If the user checked the parent node, check all
                '   the children.
                CheckAllChildNodes(e.Node, e.Node.Checked)
            End If

            'Now check on the whether we need to uncheck the parent:
            If e.Node.Checked = False And e.Node.Parent IsNot Nothing Then
                ' Unchecking a node also unchecks its parent and grandparent, since neither can
                ' still have all children checked; ancestors further up are not touched.
                e.Node.Parent.Checked = False
                If e.Node.Parent.Parent IsNot Nothing Then
                    e.Node.Parent.Parent.Checked = False
                End If
            End If

            ' Checking a node re-checks its parent only when every sibling is checked, then the
            ' grandparent only when all of its children are checked too. For example, checking the
            ' last unchecked of three types checks their family.
            If e.Node.Checked = True And e.Node.Parent IsNot Nothing Then
                Dim AllChecked As Boolean = True
                For Each CheckNode As TreeNode In e.Node.Parent.Nodes
                    If CheckNode.Checked = False Then
                        AllChecked = False
                    End If
                Next
                If AllChecked Then
                    e.Node.Parent.Checked = True
                    If e.Node.Parent.Parent IsNot Nothing Then
                        ' AllChecked is still True on entry here, so it ends False only if some
                        ' child of the grandparent is unchecked.
                        For Each CheckNode As TreeNode In e.Node.Parent.Parent.Nodes
                            If CheckNode.Checked = False Then
                                AllChecked = False
                            End If
                        Next
                        If AllChecked Then
                            e.Node.Parent.Parent.Checked = True
                        End If
                    End If
                End If
            End If
            FinishedInitializing = True
        End If
    End Sub

    Private Sub TreeViewFamilyAndTypes_NodeMouseClick(ByVal sender As Object, e As TreeNodeMouseClickEventArgs) Handles TreeViewFamilyAndTypes.NodeMouseClick
    End Sub

    ''' <summary>
    ''' Setting a top-level node raises AfterCheck with action Unknown, which does not cascade, so
    ''' descendants are set through CheckAllChildNodes.
    ''' </summary>
    Private Sub ButtonCheckAll_Click(sender As Object, e As EventArgs) Handles ButtonCheckAll.Click
        For Each treeNode As TreeNode In TreeViewFamilyAndTypes.Nodes
            treeNode.Checked = True
            'Make sure that everything under it is checked.
            CheckAllChildNodes(treeNode, treeNode.Checked)
        Next
    End Sub

    ''' <summary>
    ''' Mirrors ButtonCheckAll_Click, clearing the mark on every node at every depth.
    ''' </summary>
    Private Sub ButtonCheckNone_Click(sender As Object, e As EventArgs) Handles ButtonCheckNone.Click
        For Each treeNode As TreeNode In TreeViewFamilyAndTypes.Nodes
            treeNode.Checked = False
            'Make sure that everything under it is unchecked.
            CheckAllChildNodes(treeNode, treeNode.Checked)
        Next
    End Sub

    Private Sub CheckedListBoxLinks_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CheckedListBoxLinks.SelectedIndexChanged
        ' RefreshItemList runs whenever the highlighted link changes, not only when its check mark
        ' changes.
        RefreshItemList()
    End Sub

    Private Sub ComboBoxCategory_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxCategory.SelectedIndexChanged
        FilterFamilyTypeList()
    End Sub

    ''' <summary>
    ''' Rebuilds ComboBoxFamilyType from the element types in MyDoc that belong to the category
    ''' named in ComboBoxCategory.
    ''' </summary>
    Private Sub FilterFamilyTypeList()

        ' Clearing first means that a failed lookup below leaves the list empty rather than still
        ' showing the previous category's types.
        ComboBoxFamilyType.Items.Clear()
        Dim SelectedCategory As Category = GetCategoryFromString(ComboBoxCategory.Text)

        'Filter the familytypes to only return those that belong to that category and the entered name.
        Dim ModelElements As ICollection(Of Element)
        ' Any exception while building the filters or collecting shows a message and returns with
        ' the type list empty.
        Try
            Dim collector As New FilteredElementCollector(MyDoc)
            Dim catFilter As New ElementCategoryFilter(SelectedCategory.Id)
            ' Combining the category filter with the ElementType class filter returns types, not
            ' placed instances.
            Dim typeFilter As New ElementClassFilter(GetType(ElementType))
            Dim andFilter As New LogicalAndFilter(catFilter, typeFilter)
            ModelElements = collector.WherePasses(andFilter).ToElements()
        Catch ex As Exception
            MsgBox("Unable to filter selected category.")
            Exit Sub
        End Try

        Dim FamilyTypes As String() = Nothing
        Dim lCount As Integer = 0

        'Add each Familytype to the combobox.
        For Each Elem As Element In ModelElements
            Dim AsFamSymbol As FamilySymbol = TryCast(Elem, FamilySymbol)
            If Not AsFamSymbol Is Nothing Then
                ' The array grows by one slot per added name; it stays Nothing when no type
                ' qualifies.
                ReDim Preserve FamilyTypes(lCount)
                ' Entries take the form "[Family]Type"; for example, family "Desk" with type
                ' "Large" gives "[Desk]Large". A FamilySymbol uses its Family's name, other types
                ' use FamilyName. GetListOfElementTypesFromListbox matches this same format later.
                FamilyTypes(lCount) = "[" & AsFamSymbol.Family.Name & "]" & AsFamSymbol.Name
                lCount += 1
            Else
                Dim AsType As ElementType = TryCast(Elem, ElementType)
                If Not AsType Is Nothing Then
                    ReDim Preserve FamilyTypes(lCount)
                    FamilyTypes(lCount) = "[" & AsType.FamilyName & "]" & AsType.Name
                    lCount += 1
                Else
                     'Some element types (Like walls) can't be used in the family type list.  Just skip it.
                End If
            End If
        Next

        ' With no types the text is blanked; otherwise the first type is preselected.
        If FamilyTypes Is Nothing Then
            ComboBoxFamilyType.Text = ""
        Else
            ComboBoxFamilyType.Items.AddRange((FamilyTypes))
            ComboBoxFamilyType.SelectedIndex = 0
        End If

    End Sub

    ''' <summary>
    ''' Preset mode shows the preset picker and hides the category and family-type controls;
    ''' RadioButtonCategorySelect_CheckedChanged does the reverse.
    ''' </summary>
    Private Sub RadioButtonPresetCreate_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonPresetCreate.CheckedChanged
        If RadioButtonPresetCreate.Checked Then
            ComboBoxPresetCreate.Visible = True
            ButtonManagePresetCreate.Visible = True

            ComboBoxCategory.Visible = False
            ComboBoxFamilyType.Visible = False
            LabelFamilyType.Visible = False
            ButtonAddToCreate.Visible = False
        End If
    End Sub

    Private Sub RadioButtonCategorySelect_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonCategorySelect.CheckedChanged
        If RadioButtonCategorySelect.Checked Then
            ComboBoxPresetCreate.Visible = False
            ButtonManagePresetCreate.Visible = False

            ComboBoxCategory.Visible = True
            ComboBoxFamilyType.Visible = True
            LabelFamilyType.Visible = True
            ButtonAddToCreate.Visible = True
        End If
    End Sub

    Private Sub RadioButtonDirection_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonDirection.CheckedChanged
        ' Runs on both check and uncheck, so the six direction check boxes are usable only while
        ' direction mode is selected.
        UpCheckBox.Enabled = RadioButtonDirection.Checked
        DownCheckBox.Enabled = RadioButtonDirection.Checked
        LeftCheckBox.Enabled = RadioButtonDirection.Checked
        RightCheckBox.Enabled = RadioButtonDirection.Checked
        Z_UpCheckBox.Enabled = RadioButtonDirection.Checked
        Z_DnCheckBox.Enabled = RadioButtonDirection.Checked
        If FinishedInitializing Then
            ButtonRecalcLocations.BackColor = System.Drawing.Color.LightPink
        End If
    End Sub

    ''' <summary>
    ''' The spacing, corner-distance and unit controls are enabled only while placing along the
    ''' path.
    ''' </summary>
    Private Sub CheckBoxAlongPath_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxAlongPath.CheckedChanged
        TextBoxDeviceSpacing.Enabled = CheckBoxAlongPath.Checked
        ComboBoxIntervalUnits.Enabled = CheckBoxAlongPath.Checked
        TextBoxMinDistanceFromCorners.Enabled = CheckBoxAlongPath.Checked
        ComboBoxFromCornerUnits.Enabled = CheckBoxAlongPath.Checked
        LabelAlongPath1.Enabled = CheckBoxAlongPath.Checked
        LabelAlongPath2.Enabled = CheckBoxAlongPath.Checked
    End Sub

    ''' <summary>
    ''' Turns each "Category::[Family]Type" entry in ListBoxFamilyTypesToCreate into an
    ''' ElementWithTypeInfo holding the matching type from MyDoc. Entries that cannot be matched are
    ''' left out and listed together in one message.
    ''' </summary>
    Private Function GetListOfElementTypesFromListbox() As List(Of ElementWithTypeInfo)
        'This function returns the list of element types that are actually still in our model.
        'Add in any element that we need from the listbox for creating later.

        Dim ModelElements As ICollection(Of Element)
        Dim ElementTypesInModel As New List(Of Autodesk.Revit.DB.Element)
        Dim ElementsList As New List(Of ElementWithTypeInfo)

        ' When the list is empty, the current category and family-type selection is added as an
        ' entry, so the list box itself gains that item.
        If ListBoxFamilyTypesToCreate.Items.Count = 0 Then
            ListBoxFamilyTypesToCreate.Items.Add(ComboBoxCategory.Text & "::" & ComboBoxFamilyType.Text)
        End If

        Dim FamiliesExcludedList As String = ""
        For Each FamilyTypeInListBox As String In ListBoxFamilyTypesToCreate.Items
            'We need to use everything here instead of using the actual elementID number because the
            'elementID will change if the user creates their template on one model, then open
            'a different model in the same session to apply it to.

            Dim ThisElementWithTypeInfo As New ElementWithTypeInfo

            ' The list is cleared for each entry, so types collected for an earlier entry cannot
            ' match this one.
            ElementTypesInModel.Clear()
            'First we get the category name and family plus type name from the text portion of the list.
            Dim CategoryNameFromListbox As String = FamilyTypeInListBox.Substring(0, FamilyTypeInListBox.IndexOf("::"))
            ' Text before the first "::" is the category name and the rest, trimmed, is the
            ' "[Family]Type" name. For example, "Furniture::[Desk]Large" gives "Furniture" and
            ' "[Desk]Large".
            Dim FamilyAndTypeNameFromListBox As String = Trim(FamilyTypeInListBox.Substring(FamilyTypeInListBox.IndexOf("::") + 2))

            Dim SelectedCategory As Category = GetCategoryFromString(CategoryNameFromListbox)
            'Filter the familytypes to only return those that belong to that category and the entered name.
            Try
                Dim collector As New FilteredElementCollector(MyDoc)
                Dim catFilter As New ElementCategoryFilter(SelectedCategory.Id)
                Dim typeFilter As New ElementClassFilter(GetType(ElementType))
                Dim andFilter As New LogicalAndFilter(catFilter, typeFilter)
                ModelElements = collector.WherePasses(andFilter).ToElements()

                For Each currentElement In ModelElements
                    ElementTypesInModel.Add(currentElement)
                Next
            Catch ex As Exception
                ' Failures are collected rather than shown at once; an entry can appear more than
                ' once if both the category lookup and the type match fail.
                FamiliesExcludedList &= vbCrLf & "Unable to process Category for: " & FamilyTypeInListBox
            End Try

            'Now compare the FamilyAndTypeNameFromListbox to the FamilyTypes we found in the model
            Dim FamilyTypeToLookFor As Element = Nothing
            Dim IsPlaceHolder As Boolean = False
            Dim IsLineStyle As Boolean = False

            Try
                'If it's a duct or pipe place holder, it will probably be many types.  Just use the first one.
                'In these special cases, the ElementTypesInModel was empty, but we have enough info to find the actual types in the loop below.

                If ElementTypesInModel.Count = 0 Then
                    If SelectedCategory.Id.IntegerValue = -2008160 Then
                        'This is the duct place holder type.
                        IsPlaceHolder = True
                        Try
                            Dim collector As New FilteredElementCollector(MyDoc)
                            ' Types are taken from the duct curve category rather than from the
                            ' selected category.
                            Dim catFilter As New ElementCategoryFilter(BuiltInCategory.OST_DuctCurves)
                            Dim typeFilter As New ElementClassFilter(GetType(ElementType))
                            Dim andFilter As New LogicalAndFilter(catFilter, typeFilter)
                            ModelElements = collector.WherePasses(andFilter).ToElements()

                            For Each currentElement In ModelElements
                                ElementTypesInModel.Add(currentElement)
                            Next
                        Catch ex As Exception
                            FamiliesExcludedList &= vbCrLf & "Unable to process type: " & FamilyTypeInListBox
                        End Try
                    ElseIf SelectedCategory.Id.IntegerValue = -2008161 Then
                        'This is the pipe place holder type.
                        IsPlaceHolder = True
                        Try
                            Dim collector As New FilteredElementCollector(MyDoc)
                            Dim catFilter As New ElementCategoryFilter(BuiltInCategory.OST_PipeCurves)
                            Dim typeFilter As New ElementClassFilter(GetType(ElementType))
                            Dim andFilter As New LogicalAndFilter(catFilter, typeFilter)
                            ModelElements = collector.WherePasses(andFilter).ToElements()

                            For Each currentElement In ModelElements
                                ElementTypesInModel.Add(currentElement)
                            Next
                        Catch ex As Exception
                            FamiliesExcludedList &= vbCrLf & "Unable to process type: " & FamilyTypeInListBox
                        End Try
                    ElseIf SelectedCategory.Parent IsNot Nothing Then
                        If SelectedCategory.Parent.Id.IntegerValue = -2000051 Then
                            ' The category name is used as the line style name, and the flag makes
                            ' the loop below take the result without a name comparison.
                            ElementTypesInModel.Add(GetLineStyleByName(MyDoc, SelectedCategory.Name))
                            IsLineStyle = True
                        End If
                    End If
                End If

                For Each currentElement In ElementTypesInModel
                    ' In the placeholder and line style cases the first collected element is taken
                    ' without any name comparison, so the entry's family and type text is not
                    ' checked.
                    If IsPlaceHolder Then
                        FamilyTypeToLookFor = currentElement
                        Exit For
                    End If
                    If IsLineStyle Then
                        FamilyTypeToLookFor = currentElement
                        Exit For
                    End If

                    Dim AsFamSymbol As FamilySymbol = TryCast(currentElement, FamilySymbol)
                    If Not AsFamSymbol Is Nothing Then
                        ' Names are rebuilt in the same "[Family]Type" form that
                        ' FilterFamilyTypeList uses, so only an exact text match, including case,
                        ' is accepted.
                        If "[" & AsFamSymbol.Family.Name & "]" & AsFamSymbol.Name = FamilyAndTypeNameFromListBox Then
                            FamilyTypeToLookFor = AsFamSymbol
                            Exit For
                        End If
                    Else
                        Dim AsType As ElementType = TryCast(currentElement, ElementType)
                        If Not AsType Is Nothing Then
                            If "[" & AsType.FamilyName & "]" & AsType.Name = FamilyAndTypeNameFromListBox Then
                                FamilyTypeToLookFor = AsType
                                Exit For
                            End If
                        End If
                    End If
                Next
            Catch ex As Exception
                FamiliesExcludedList &= vbCrLf & "Unable to process type: " & FamilyTypeInListBox
            End Try

            ' When no match is found, the entry is added to the excluded list and nothing is added
            ' to the result.
            If FamilyTypeToLookFor Is Nothing Then
                FamiliesExcludedList &= vbCrLf & "Unable to process type: " & FamilyTypeInListBox
            Else
                ThisElementWithTypeInfo.SourceElementType = FamilyTypeToLookFor
                ' Only the type and the placeholder flag are stored; IsLineStyle is not recorded
                ' in the result.
                ThisElementWithTypeInfo.IsPlaceHolder = IsPlaceHolder
                ElementsList.Add(ThisElementWithTypeInfo)
            End If
        Next

        If FamiliesExcludedList <> "" Then
            ' All failures are reported in one message box after every entry has been tried.
            MsgBox(FamiliesExcludedList, vbOKOnly, "Types Not Found")
        End If

        ' The list can be empty; its order follows the order of the list box entries that were
        ' matched.
        Return ElementsList
    End Function

End Class
