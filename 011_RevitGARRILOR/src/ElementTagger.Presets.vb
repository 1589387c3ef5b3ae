#Region "Namespaces"
Imports System.IO

Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

#End Region

Partial Public Class ElementTagger
    Inherits System.Windows.Forms.Form

#Region "Class Variables"

#End Region

#Region "Form Subroutines"
    Private Sub ElementTagger_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'Do all initial loading of form information
PrepareForItemLoading:
        ' This must be cleared before the combo boxes are filled. Setting their text fires change
        ' handlers that call StartedCustomEdit, which does nothing until this is True again.
        DoneInitializing = False
        ComboBoxCategory.Items.Clear()

        For Each MyCat As Category In MyDoc.Settings.Categories
            Try
                If MyCat.IsTagCategory Then
                    Dim MyCatName As String = MyCat.Name
                    ' Room and space categories are left out by a case-insensitive match on the
                    ' name, so any tag category whose name contains either word is also left out.
                    If Not MyCatName.ToLower.Contains("room") And Not MyCatName.ToLower.Contains("space") Then
                        ComboBoxCategory.Items.Add(MyCatName)
                    End If
                End If
            Catch ex As Exception
                Dim MyString As String = ""
            End Try
        Next
        If ComboBoxCategory.Items.Count > 0 Then
            ' Setting the text selects the first category, which fires FilterFamilyTypeList
            ' through SelectedIndexChanged.
            ComboBoxCategory.Text = ComboBoxCategory.Items(0)
        End If

        'Make a filtered element collector to look for Linked Revit Models
        Dim MyCol As New FilteredElementCollector(MyDoc)
        ' OST_RvtLinks returns both link types and link instances. GetLinkTransform keeps only the
        ' instances.
        ListOfLinkedModelElements = MyCol.OfCategory(BuiltInCategory.OST_RvtLinks).ToElements

PopulateMainForm:

        ReadElementTaggerPresetsFromTextFile(CurrentTemplateFileBox.Text)
        SetListBoxesFromPresets("<None>")
        RefreshTagListFromSelectedPreset()

        ' This is the selection count at the moment the form loads.
        Dim MyElemArray As List(Of Autodesk.Revit.DB.ElementId) = MyUIDoc.Selection.GetElementIds
        LabelNumElementsSelected.Text = MyElemArray.Count & " Elements in Selection"

        ' This is set last, so selection changes made during loading are not treated as manual
        ' edits.
        DoneInitializing = True

    End Sub

    ''' <summary>
    ''' Both lists are cleared first, so a missing file leaves no presets at all.
    ''' </summary>
    Private Sub ReadElementTaggerPresetsFromTextFile(ByVal MyFileName As String)
        'Clear the variables that will hold the preset information
        ListOfPresetNames.Clear()
        AllTagCreationProperties.Clear()

        ' Open the file to read from.
        Dim MyArray As Array
        Dim TextFileLines As New List(Of String)
        If File.Exists(MyFileName) Then
            MyArray = File.ReadAllLines(MyFileName)
            TextFileLines.AddRange(MyArray)

            Try
                For j = 0 To TextFileLines.Count - 1
                    Try
                        ' Blank lines are skipped. Lines whose first field is not "TagPreset" are
                        ' ignored.
                        If TextFileLines.Item(j).Trim = "" Then
                            Continue For
                        End If

                        ' Any missing field from index 1 to 30 throws on the index lookup, so the
                        ' whole line is skipped and reported by the catch below. Only the fields
                        ' from 31 on fall back to defaults on shorter lines.
                        Dim MyString As String() = TextFileLines.Item(j).Split(ControlChars.Tab)

                        If MyString(0) = "TagPreset" Then

                            'New view found- parse and add the data to the view information
                            Dim MyPresetDefinition As New TagCreationProperty
                            With MyPresetDefinition
                                .PresetName = MyString(1)
                                'Remove any duplicate representation
                                If ListOfPresetNames.Contains(.PresetName) = False Then ListOfPresetNames.Add(.PresetName)

                                .TagPresetDescription = MyString(2)

                                .Category = MyString(3)
                                .FamilyType = MyString(4)
                                .Orientation = MyString(5)

                                'Tag offset and placement data
                                Try
                                    ' Text that CBool cannot convert leaves the flag False instead
                                    ' of dropping the line.
                                    .HasLeader = CBool(MyString(6))
                                Catch ex As Exception
                                    .HasLeader = False
                                End Try
                                .LeaderType = MyString(7)
                                .OffsetFrom = MyString(8)
                                .OffsetUnits = MyString(9)

                                .OffsetX = MyString(10)
                                .OffsetXOperand = MyString(11)
                                .OffsetXParameter = MyString(12)
                                .XFactor = MyString(13)
                                .OffsetY = MyString(14)
                                .OffsetYOperand = MyString(15)
                                .OffsetYParameter = MyString(16)
                                .Yfactor = MyString(17)

                                Try
                                    .RelativeToRotation = CBool(MyString(18))
                                Catch ex As Exception
                                    .RelativeToRotation = False
                                End Try

                                Try
                                    .OnlyTagIf = CBool(MyString(19))
                                Catch ex As Exception
                                    .OnlyTagIf = False
                                End Try

                                'Tag parameters for enabling
                                .Param1 = MyString(20)
                                .Param1Operator = MyString(21)
                                .CompareValue1 = MyString(22)
                                .Param2 = MyString(23)
                                .Param2Operator = MyString(24)
                                .CompareValue2 = MyString(25)

                                Try
                                    .Rotation180DegreeLimit = CBool(MyString(26))
                                Catch ex As Exception
                                    .Rotation180DegreeLimit = False
                                End Try

                                Try
                                    .ParametersAreDistanceType = CBool(MyString(27))
                                Catch ex As Exception
                                    .ParametersAreDistanceType = False
                                End Try

                                Try
                                    .UseScaleFactor = CBool(MyString(28))
                                Catch ex As Exception
                                    .UseScaleFactor = False
                                End Try

                                .BaseScaleFactor = MyString(29)

                                Try
                                    .RotationSameSideLimit = CBool(MyString(30))
                                Catch ex As Exception
                                    .RotationSameSideLimit = False
                                End Try

                                'Now accommodate some potential missing parameters
                                Try
                                    .UseORforParams = CBool(MyString(31))
                                Catch ex As Exception
                                    .UseORforParams = False
                                End Try

                                ' If any of indexes 32 to 37 is missing, all six fields are reset
                                ' to "", so a line that holds only Param3 loads none of them.
                                Try
                                    .Param3 = MyString(32)
                                    .Param3Operator = MyString(33)
                                    .CompareValue3 = MyString(34)
                                    .Param4 = MyString(35)
                                    .Param4Operator = MyString(36)
                                    .CompareValue4 = MyString(37)

                                Catch ex As Exception
                                    .Param3 = ""
                                    .Param3Operator = ""
                                    .CompareValue3 = ""
                                    .Param4 = ""
                                    .Param4Operator = ""
                                    .CompareValue4 = ""
                                End Try

                            End With
                            AllTagCreationProperties.Add(MyPresetDefinition)
                        End If

                    Catch ex As Exception
                        ' The reported line number is one-based, and reading continues with the
                        ' next line.
                        TaskDialog.Show("Read Error", "Error reading line " & j + 1 & " of file: " & MyFileName & " .  This line will be skipped." & vbCrLf & vbCrLf & "Contents of entry with error: " & TextFileLines.Item(j) & vbCrLf & vbCrLf & ex.Message)
                    End Try

                Next j
            Catch ex As Exception
                MsgBox(ex.Message, Title:="Read Error")
            End Try

        End If

    End Sub

    Public Sub WriteTextFileFromPresets()
        Dim FileNameAndPath As String = CurrentTemplateFileBox.Text
        Dim MyArray As Array
        Dim StringList As New List(Of String)
        For Each item In AllTagCreationProperties
            Dim LineText As String = ""
            With item
                ' Fields are written in the same order as the reader's indexes 0 to 37, so a new
                ' field must be added at the same position in both places. Booleans concatenate as
                ' "True" or "False", which CBool reads back. The five trailing tabs leave empty
                ' columns after CompareValue4.
                LineText = "TagPreset" & vbTab & .PresetName & vbTab & .TagPresetDescription & vbTab & .Category & vbTab & .FamilyType & vbTab & .Orientation & vbTab & .HasLeader & vbTab & .LeaderType & vbTab & .OffsetFrom & vbTab & .OffsetUnits & vbTab & .OffsetX & vbTab & .OffsetXOperand & vbTab & .OffsetXParameter & vbTab & .XFactor & vbTab & .OffsetY & vbTab & .OffsetYOperand & vbTab & .OffsetYParameter & vbTab & .Yfactor & vbTab & .RelativeToRotation & vbTab & .OnlyTagIf & vbTab & .Param1 & vbTab & .Param1Operator & vbTab & .CompareValue1 & vbTab & .Param2 & vbTab & .Param2Operator & vbTab & .CompareValue2 & vbTab & .Rotation180DegreeLimit & vbTab & .ParametersAreDistanceType & vbTab & .UseScaleFactor & vbTab & .BaseScaleFactor & vbTab & .RotationSameSideLimit & vbTab & .UseORforParams & vbTab & .Param3 & vbTab & .Param3Operator & vbTab & .CompareValue3 & vbTab & .Param4 & vbTab & .Param4Operator & vbTab & .CompareValue4 & vbTab & vbTab & vbTab & vbTab & vbTab
            End With
            StringList.Add(LineText)
        Next

        MyArray = StringList.ToArray()

        'Do write
        Try
            ' Encoding.Unicode writes UTF-16 with a byte order mark, and File.ReadAllLines detects
            ' it when the file is read back.
            System.IO.File.WriteAllLines(FileNameAndPath, TryCast(MyArray, IEnumerable(Of String)), System.Text.Encoding.Unicode)
        Catch ex As Exception
            TaskDialog.Show("Unable to Write Templates File", "Unable to Write Templates File.  Folder may be read-only.")
        End Try

    End Sub

    Private Sub SetListBoxesFromPresets(ByVal PresetNameToselect As Object)
        'Populate the Preset List Box (where it selects the tag types to select and update)
        ListBoxPresets.Items.Clear()
        For Each MyString In ListOfPresetNames
            ListBoxPresets.Items.Add(MyString)
        Next
        ' "<None>" is always the last item, so a count above 1 means at least one preset exists.
        ' Index 0 is the first preset when one exists, otherwise "<None>".
        ListBoxPresets.Items.Add("<None>")
        'Try to select the appropriate set index in the Listbox.  If no presets, then automatically select the <None> item.
        If ListBoxPresets.Items.Contains(PresetNameToselect) Then
            ListBoxPresets.SetSelected(ListBoxPresets.Items.IndexOf(PresetNameToselect), True)
        Else
            ListBoxPresets.SetSelected(0, True)
        End If

    End Sub

    Private Sub RefreshTagListFromSelectedPreset()
        'Make sure the correct "No presets yet" label is in place
        If ListBoxPresets.Items.Count > 1 Then
            NoPresetsLabel.Visible = False
        Else
            NoPresetsLabel.Visible = True
        End If

        'Depending on the selection of the Preset Listbox, this prepopulates the 
        'selections of the CheckBoxedListboxTag list with the selection index and tag name
        CheckedListBoxTags.Items.Clear()
        'Add the default option (current settings)
        CheckedListBoxTags.Items.Add("<Current Selected Settings>")
        Dim MissingTagsInViewInd As Boolean = False
        'Then add the tag description (which is indexed)
        For Each MyPreset In AllTagCreationProperties
            If ListBoxPresets.SelectedItems.Contains(MyPreset.PresetName) Then
                Dim MyTagID As ElementId = GetTagIDFromLoadedTags(MyPreset)
                If MyTagID Is Nothing Then
                    'This indicates that we need a new Tag type that is not loaded
                    'This can happen when using loading a new template or if storing this type of preset Is deliberate (inactive)
                    'Give a warning to the user using a label
                    MissingTagsInViewInd = True
                Else
                    'This element type is loaded
                End If
                ' The description is listed even when its tag type is not loaded. A missing type
                ' only raises the warning label.
                CheckedListBoxTags.Items.Add(MyPreset.TagPresetDescription)
            End If
        Next
        'Make the "missing tag type" label visible
        LabelTagWarning.Visible = MissingTagsInViewInd
        'And set all items to checked by default
        For J = 1 To CheckedListBoxTags.Items.Count - 1
            CheckedListBoxTags.SetItemChecked(J, True)
        Next
        ' The current-settings entry is checked only when "<None>" is the single selected preset.
        If ListBoxPresets.SelectedItems.Count = 1 And ListBoxPresets.SelectedItems.Contains("<None>") Then
            CheckedListBoxTags.SetItemChecked(0, True)
        Else
            CheckedListBoxTags.SetItemChecked(0, False)
        End If

        If CheckedListBoxTags.Items.Count > 1 Then
            CheckedListBoxTags.SetSelected(1, True)
        End If

    End Sub

    Private Sub CheckBoxLeader_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxLeader.CheckedChanged
        ' The free and attached leader end options only apply when a leader is drawn.
        RadioButtonAttachedEnd.Enabled = CheckBoxLeader.Checked
        RadioButtonFreeEnd.Enabled = CheckBoxLeader.Checked
        StartedCustomEdit()
    End Sub

    Private Function GetListofCategoriesAndSubcategories() As List(Of String)
        Dim FamilyCategories As New List(Of String)

        ' This walks every open document, so duplicate names from different documents are added
        ' only once. This local MyDoc hides the form's field.
        For Each MyDoc As Document In MyApp.Application.Documents
            For Each cat As Category In MyDoc.Settings.Categories
                Try
                    Dim MyCatName As String = cat.Name
                    ' Categories whose name contains ".dwg" are skipped, along with all their
                    ' subcategories.
                    If MyCatName.ToLower.Contains(".dwg") Then Continue For
                    If Not FamilyCategories.Contains(MyCatName) Then FamilyCategories.Add(MyCatName)

                    'Now for the sub
                    For Each subcat As Category In cat.SubCategories
                        Try
                            'Add the new subcategories to the list of family categories, but with the main category in the name
                            If Not FamilyCategories.Contains(MyCatName & ": " & subcat.Name) Then FamilyCategories.Add(MyCatName & ": " & subcat.Name)
                        Catch ex As Exception
                            Dim MyString As String = ""
                        End Try
                    Next

                Catch ex As Exception
                    Dim MyString As String = ""
                End Try
            Next
        Next

        Return FamilyCategories

    End Function

    Private Sub StartedCustomEdit()
        'This subroutine shows the "changes not compared with a detected tag type" label when the user starts playing with settings
        If DoneInitializing = False Then Exit Sub
        'Make sure that there is at least one item in the checked listbox
        If CheckedListBoxTags.Items.Count > 0 Then
            'If any of the settings change manually, make sure that the default set of tags is checked
            CheckedListBoxTags.SetItemChecked(CheckedListBoxTags.Items.IndexOf("<Current Selected Settings>"), True)

            'Now, set that the correct basescale if a view is activated.
            If Not LabelCustomActive.Visible Then
                If MyUIDoc.ActiveView.ViewType = Autodesk.Revit.DB.ViewType.ProjectBrowser Then
                    TextBoxBaseScale.Text = 96
                Else
                    TextBoxBaseScale.Text = MyUIDoc.ActiveView.Scale
                End If

            End If

            LabelCustomActive.Visible = True

        End If
    End Sub

    Private Sub ComboBoxCategory_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxCategory.SelectedIndexChanged
        FilterFamilyTypeList()
        StartedCustomEdit()
    End Sub

    Private Sub FilterFamilyTypeList()
        'Find all element types that are members of the selected categories
        ComboBoxTagType.Items.Clear()
        Dim MyCat As Category = GetCategoryFromString(ComboBoxCategory.Text)
        Dim MyCol As ICollection(Of Element)
        Dim ElemNames() As String
        Dim i As Integer

        ' Get all family symbols included in the specified category
        Try
            Dim filteredElementCollector As New FilteredElementCollector(MyDoc)
            Dim elementCategoryFilter As New ElementCategoryFilter(MyCat.Id)
            Dim ElementClassFilter As New ElementClassFilter(GetType(ElementType))
            Dim logicalAndFilter As New LogicalAndFilter(elementCategoryFilter, ElementClassFilter)
            MyCol = filteredElementCollector.WherePasses(logicalAndFilter).ToElements
        Catch ex As Exception
            MsgBox("Unable to filter selected category.")
            Exit Sub
        End Try

        'Loop through the collector to add all of the family types in that category to the ComboBox
        i = 0
        For Each elem As Element In MyCol
            ' FamilySymbol is tested first because it is also an ElementType. A symbol of family
            ' "Door Tag" and type "Standard" becomes "[Door Tag]Standard".
            Dim TestFSym As FamilySymbol = TryCast(elem, FamilySymbol)
            If Not TestFSym Is Nothing Then
                ' The array grows by one entry per type and stays Nothing when the category has no
                ' types.
                ReDim Preserve ElemNames(i)
                ElemNames(i) = "[" & TestFSym.Family.Name & "]" & TestFSym.Name
                i += 1
            Else
                Dim TestEType As ElementType = TryCast(elem, ElementType)
                If Not TestEType Is Nothing Then
                    ReDim Preserve ElemNames(i)
                    ElemNames(i) = "[" & TestEType.FamilyName & "]" & TestEType.Name
                    i += 1
                Else
                    'Error- unspecified element type found
                End If
            End If
        Next

        If ElemNames Is Nothing Then
            ComboBoxTagType.Text = ""
            Exit Sub
        End If

        ComboBoxTagType.Items.AddRange(ElemNames)
        ' Selecting index 0 fires ComboBoxTagType_SelectedIndexChanged, which calls
        ' StartedCustomEdit.
        ComboBoxTagType.SelectedIndex = 0

    End Sub

    Private Sub ComboBoxCategory_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComboBoxCategory.KeyDown
        ' Typing closes the drop-down list so it does not cover the text being entered.
        ComboBoxCategory.DroppedDown = False
    End Sub

    Private Sub ComboBoxTagType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxTagType.SelectedIndexChanged
        StartedCustomEdit()
    End Sub

    Private Sub ComboBoxTagType_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComboBoxTagType.KeyDown
        ComboBoxTagType.DroppedDown = False
    End Sub

    Private Function GetLinkTransform(ByVal MyLink As Document) As Transform
        'This sub gets the transformation of a specific RVT link
        Dim MyTransform As Transform = Transform.Identity
        For Each item In ListOfLinkedModelElements
            Dim MyInstance As Instance = TryCast(item, Instance)
            If Not MyInstance Is Nothing Then
                Dim MyTypeElement As Element = MyDoc.GetElement(MyInstance.GetTypeId)
                Dim ItemName As String = MyTypeElement.Name

                ' A link is matched when its type name appears anywhere in the document path, and
                ' the first match wins. A link that matches nothing keeps the identity transform,
                ' meaning no offset.
                If MyLink.PathName.Contains(ItemName) Then  'The symbol instance of the element type is the only way to tell which is which
                    MyTransform = MyInstance.GetTotalTransform
                    Exit For
                End If
            End If
        Next

        Return MyTransform
    End Function

#End Region

End Class
