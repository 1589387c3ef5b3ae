' Builds the category name list, shows or hides option controls as the form's radio buttons and
' check boxes change, and narrows a list of Revit elements to those whose parameter value passes a
' chosen comparison. RunParameterFilter walks the form-level ElementsToModifyList and reads each
' value through GetParameterOrPropertyValue. Matches from the active model become the Revit
' selection, while matches from other model files go to LinkedElementsToModify. The HasCancelled
' flag is shared between that loop and the UI, which gets a chance to run every ten elements.
' After filtering, the item list is refreshed through the selected-items-only option and a
' modeless notice is shown.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.IO
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Events
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Plumbing


Partial Public Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Cleared before the filter loop starts and read at the top of each pass. When true, the loop
    ''' shows a message, resets the flag and the progress controls, and stops. The matches found so
    ''' far are still selected and the transaction is still committed.
    ''' </summary>
    Private HasCancelled As Boolean

#Region "Add Parameters to Category List Box"
    ''' <summary>
    ''' Gathers category names from every document in the application's Documents collection, in
    ''' first-seen order and without duplicates. Each subcategory is listed as "Category:
    ''' Subcategory". Example: a Walls category with a Common Edges subcategory yields "Walls" and
    ''' then "Walls: Common Edges".
    ''' </summary>
    Private Function GetListofCategoriesAndSubcategories() As List(Of String)
        Dim CategoryList As New List(Of String)
        For Each doc As Document In MyApp.Application.Documents
            For Each cat As Category In doc.Settings.Categories
                ' If reading a category throws, the exception is swallowed and only that category
                ' is lost. If its name was already added before the failure, only its remaining
                ' subcategories are lost.
                Try
                    Dim CatName As String = cat.Name
                    ' Any category whose name contains ".dwg", in any letter case, is skipped
                    ' along with its subcategories. One generic entry for imported CAD is appended
                    ' after the loop instead.
                    If CatName.ToLower.Contains(".dwg") Then Continue For
                    If Not CategoryList.Contains(CatName) Then CategoryList.Add(CatName)
                    For Each subcat As Category In cat.SubCategories
                        ' Each subcategory has its own guard, so one unreadable subcategory does
                        ' not stop its siblings from being listed.
                        Try
                            ' The parent name is part of the key, so the same subcategory name
                            ' under two different categories gives two separate entries.
                            If Not CategoryList.Contains(CatName & ": " & subcat.Name) Then CategoryList.Add(CatName & ": " & subcat.Name)
                        Catch ex As Exception
                            Dim errorthing As String = ""
                        End Try
                    Next
                Catch ex As Exception
                    Dim errorthing As String = ""
                End Try
            Next
        Next
        ' This entry is appended without a duplicate check. The four below are added only when no
        ' document supplied them, so when missing they close the list in this order.
        CategoryList.Add("Imported Categories CAD Links")
        If Not CategoryList.Contains("System_Links_Other") Then CategoryList.Add("System_Links_Other")
        If Not CategoryList.Contains("Wall Reveals") Then CategoryList.Add("Wall Reveals")
        If Not CategoryList.Contains("Wall Openings") Then CategoryList.Add("Wall Openings")
        If Not CategoryList.Contains("Electrical Circuits") Then CategoryList.Add("Electrical Circuits")
        Return CategoryList
    End Function
#End Region

#Region "Modify Length Value Changed To Sequential"
    ''' <summary>
    ''' Shows the sequence settings in place of the single value box and its true/false labels. The
    ''' value radio button's handler sets the mirror image, so the controls end up in the same state
    ''' whichever of the two events fires.
    ''' </summary>
    Private Sub RadioButton_sequential_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton_sequential.CheckedChanged

        If RadioButton_sequential.Checked Then
            SequenceGroup.Visible = True
            textbox_value.Visible = False
            Label_truefalse.Visible = False
            Label_truefalse2.Visible = False
        Else
            SequenceGroup.Visible = False
            textbox_value.Visible = True
            Label_truefalse.Visible = True
            Label_truefalse2.Visible = True

        End If
    End Sub
#End Region

#Region "Modify Length Value Changed From Sequential"
    ''' <summary>
    ''' The reverse of the sequential handler: the value box and its labels show, and the sequence
    ''' group hides, whenever this option is checked.
    ''' </summary>
    Private Sub RadioButton_value_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton_value.CheckedChanged

        If RadioButton_value.Checked Then
            SequenceGroup.Visible = False
            textbox_value.Visible = True
            Label_truefalse.Visible = True
            Label_truefalse2.Visible = True
        Else

            SequenceGroup.Visible = True
            textbox_value.Visible = False
            Label_truefalse.Visible = False
            Label_truefalse2.Visible = False
        End If
    End Sub
#End Region

#Region "Refresh ItemList by name"
    ''' <summary>
    ''' Has an empty body, so switching to this option changes no other control.
    ''' </summary>
    Private Sub RadioButton_byname_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton_byname.CheckedChanged


    End Sub

#End Region

#Region "Prefix Checked"
    ''' <summary>
    ''' The prefix text box is visible only while the box is checked. Hiding it does not clear what
    ''' was typed.
    ''' </summary>
    Private Sub CheckBox_Prefix_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_Prefix.CheckedChanged

        If CheckBox_Prefix.Checked Then
            textbox_prefix.Visible = True
        Else
            textbox_prefix.Visible = False
        End If
    End Sub
#End Region

#Region "UseParamAsPrefix Checked"
    ''' <summary>
    ''' Same pattern as the prefix option: the parameter-name box for the prefix is shown only while
    ''' this box is checked.
    ''' </summary>
    Private Sub CheckBox_useparamasprefix_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_useparamasprefix.CheckedChanged
        If CheckBox_useparamasprefix.Checked Then
            textbox_useparamasprefix.Visible = True
        Else
            textbox_useparamasprefix.Visible = False
        End If
    End Sub
#End Region

#Region "Check Force Zeros"
    ''' <summary>
    ''' The digits box and its two labels appear and disappear together. Hiding them leaves the
    ''' typed digit count in place.
    ''' </summary>
    Private Sub CheckBox_ForceZeros_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_ForceZeros.CheckedChanged

        If CheckBox_ForceZeros.Checked Then
            Label_Maintain.Visible = True
            TextBox_digits.Visible = True
            Label_digits.Visible = True
        Else
            Label_Maintain.Visible = False
            TextBox_digits.Visible = False
            Label_digits.Visible = False
        End If
    End Sub
#End Region

#Region "Filter By Selection"

    ''' <summary>
    ''' Delegates entirely to RunParameterFilter, which does its own check for a missing filter
    ''' parameter.
    ''' </summary>
    Private Sub FilterSelectionButton_Click(sender As Object, e As EventArgs) Handles FilterSelectionButton.Click

        RunParameterFilter()
    End Sub
    ''' <summary>
    ''' Keeps only the elements of ElementsToModifyList whose chosen parameter passes the chosen
    ''' comparison with FilterByValueTextBox, and makes them the active selection. When linked files
    ''' are included, a matching element whose model path differs from the active model's path is
    ''' queued in LinkedElementsToModify instead of being selected. An element that throws during
    ''' its test, such as a non-numeric value under a numeric comparison, is silently left out.
    ''' </summary>
    Private Sub RunParameterFilter()
        Dim CentralModelPathNameForSelection As String
        MyApp = RevitData.Application
        MyDoc = MyApp.ActiveUIDocument.Document
        ' A workshared model is identified by its central model path. This lets a local copy and
        ' its central file count as the same model when compared with each element's document path
        ' below.
        If MyDoc.IsWorkshared Then
            Dim l_WorkSharedDocCentralModelPathStorage As Autodesk.Revit.DB.ModelPath = MyDoc.GetWorksharingCentralModelPath()
            If Not l_WorkSharedDocCentralModelPathStorage Is Nothing Then

                CentralModelPathNameForSelection = ModelPathUtils.ConvertModelPathToUserVisiblePath(MyDoc.GetWorksharingCentralModelPath)
            End If
        End If
        ' In VB, a string equals Nothing both when it is Nothing and when it is empty. So a
        ' non-workshared model, or one without a central path, falls back to its own file path.
        If CentralModelPathNameForSelection = Nothing Then CentralModelPathNameForSelection = MyDoc.PathName
        ' Emptied before the missing-parameter check, so even an aborted run leaves no linked
        ' elements from an earlier filter.
        LinkedElementsToModify.Clear()
        If FilterByParamComboBox.Text = "" Then
            MsgBox("Select a parameter to filter by.", MsgBoxStyle.OkOnly, "Select Parameter")
            Exit Sub
        End If
        'Load in the project preferences
        MyApp = RevitData.Application
        'Set the selection class to the active selection
        MyDoc = MyApp.ActiveUIDocument.Document
        Dim uidoc As UIDocument = MyApp.ActiveUIDocument

        ' Collects only element ids of the active model. It later replaces the whole selection.
        Dim FilteredSelectionSet As System.Collections.Generic.ICollection(Of ElementId) = New List(Of ElementId)

        ' One transaction wraps the loop and the selection change. It is committed after the loop,
        ' also after a cancel.
        Dim t As Transaction
        t = New Transaction(MyDoc, "Parameter Transformer")
        t.Start()

        Dim count As Integer = 0
        ' Holds up to 10001 messages. The variable i is read afterwards as the count of filled
        ' entries, and the error viewer lists entries 0 to i - 1.
        Dim ErrorList(10000) As String
        Dim i As Integer = 0
        Dim CircuitsPhase As String()
        ReDim Preserve CircuitsPhase(1)

        ' Collects sheets. The category filter keeps OST_Sheets, and the class filter, with its
        ' inverted flag set to True, drops ElementType objects. Only sheet instances, not sheet
        ' types, are stored in the shared GlobalSheetElementResult.
        Dim ElemCollector As New FilteredElementCollector(MyDoc)
        Dim catFilter As New ElementCategoryFilter(BuiltInCategory.OST_Sheets)
        Dim classFilter As New ElementClassFilter(GetType(ElementType), True)
        Dim andFilter As New LogicalAndFilter(catFilter, classFilter)
        GlobalSheetElementResult = ElemCollector.WherePasses(andFilter).ToElements()
        ' One progress step per candidate element, counted at the bottom of each pass.
        ProgressBar1.Maximum = ElementsToModifyList.Count
        ProgressBar1.Value = 0

        ProgressBar1.Refresh()

        ExcelCancelButton.Visible = True
        HasCancelled = False

        ProgressBar1.Visible = True

        Dim FilePathName As String
        For Each currentElement In ElementsToModifyList
            If HasCancelled = True Then
                MsgBox("User Cancelled.", MsgBoxStyle.OkOnly, "User Cancelled")
                HasCancelled = False
                Me.ProgressBar1.Visible = False
                Me.ExcelCancelButton.Visible = False
                Me.ProgressBar1.Value = 0
                Me.Refresh()
                Exit For
            End If
            ' FilePathName is assigned, and read, only while linked files are included. It uses
            ' the element document's central path when the document is workshared, otherwise that
            ' document's file path, matching how the active model's path was built.
            If IncludeLinkedFilesCheckBox.Checked Then
                Dim CentralPathFileString As String = Nothing
                'Find out if the current element is in a linked file or its the current document
                If currentElement.Document.IsWorkshared Then
                    Dim l_WorkSharedDocCentralModelPathStorage As Autodesk.Revit.DB.ModelPath = currentElement.Document.GetWorksharingCentralModelPath()
                    If Not l_WorkSharedDocCentralModelPathStorage Is Nothing Then

                        CentralPathFileString = ModelPathUtils.ConvertModelPathToUserVisiblePath(currentElement.Document.GetWorksharingCentralModelPath)
                    End If
                End If
                Dim ModelFullFilePathAndName As String = currentElement.Document.PathName
                If Not CentralPathFileString = Nothing Then
                    FilePathName = CentralPathFileString
                Else
                    FilePathName = ModelFullFilePathAndName
                End If
            End If
            Dim TextBoxValue As String = FilterByValueTextBox.Text
            ' Passed on to GetParameterOrPropertyValue. "Either" is used when neither the type nor
            ' the instance radio button is checked.
            Dim TypeorInstanceString As String
            If FilterByTypeRadioButton.Checked Then
                TypeorInstanceString = "Type"
            ElseIf FilterByInstanceRadioButton.Checked Then
                TypeorInstanceString = "Instance"
            Else
                TypeorInstanceString = "Either"
            End If
            Try
                Dim ElementParameterValue As String = GetParameterOrPropertyValue(currentElement, FilterByParamComboBox.Text, currentElement.Document, TypeorInstanceString, False)
                ' A missing value becomes an empty string, so elements without the parameter can
                ' still pass tests. Example: with an empty filter text and "contains", every
                ' element matches.
                If ElementParameterValue Is Nothing Then
                    ElementParameterValue = ""
                End If
                If Not ElementParameterValue Is Nothing Then
                    ' Text tests lower both sides, so letter case never matters. An empty filter
                    ' text makes contains, begins with and ends with match every element, and
                    ' makes their negations match none.
                    If FilterByCompareTypeComboBox.Text = "contains" Then
                        If ElementParameterValue.ToLower.Contains(FilterByValueTextBox.Text.ToLower) Then
                            If IncludeLinkedFilesCheckBox.Checked Then
                                ' Elements from another model file are told apart by comparing
                                ' full path strings. They are queued for separate handling instead
                                ' of being selected. Continue For also skips the progress step at
                                ' the bottom of the loop.
                                If Not FilePathName = CentralModelPathNameForSelection Then
                                    LinkedElementsToModify.Insert(currentElement)
                                    Continue For
                                Else
                                    FilteredSelectionSet.Add(currentElement.Id)
                                End If
                            Else
                                FilteredSelectionSet.Add(currentElement.Id)
                            End If
                        Else

                        End If
                    ElseIf FilterByCompareTypeComboBox.Text = "begins with" Then
                        If ElementParameterValue.ToLower.StartsWith(FilterByValueTextBox.Text.ToLower) Then
                            If IncludeLinkedFilesCheckBox.Checked Then
                                If Not FilePathName = CentralModelPathNameForSelection Then
                                    LinkedElementsToModify.Insert(currentElement)
                                    Continue For
                                Else
                                    FilteredSelectionSet.Add(currentElement.Id)
                                End If
                            Else
                                FilteredSelectionSet.Add(currentElement.Id)
                            End If
                        Else

                        End If
                    ElseIf FilterByCompareTypeComboBox.Text = "does not begin with" Then
                        ' Negated tests leave the match branch empty and select in the Else. An
                        ' empty element value therefore passes "does not begin with" unless the
                        ' filter text is empty too.
                        If ElementParameterValue.ToLower.StartsWith(FilterByValueTextBox.Text.ToLower) Then

                        Else

                            If IncludeLinkedFilesCheckBox.Checked Then
                                If Not FilePathName = CentralModelPathNameForSelection Then
                                    LinkedElementsToModify.Insert(currentElement)
                                    Continue For
                                Else
                                    FilteredSelectionSet.Add(currentElement.Id)
                                End If
                            Else
                                FilteredSelectionSet.Add(currentElement.Id)
                            End If
                        End If
                    ElseIf FilterByCompareTypeComboBox.Text = "ends with" Then
                        If ElementParameterValue.ToLower.EndsWith(FilterByValueTextBox.Text.ToLower) Then
                            If IncludeLinkedFilesCheckBox.Checked Then
                                If Not FilePathName = CentralModelPathNameForSelection Then
                                    LinkedElementsToModify.Insert(currentElement)
                                    Continue For
                                Else
                                    FilteredSelectionSet.Add(currentElement.Id)
                                End If
                            Else
                                FilteredSelectionSet.Add(currentElement.Id)
                            End If
                        Else

                        End If
                    ElseIf FilterByCompareTypeComboBox.Text = "does not end with" Then
                        If ElementParameterValue.ToLower.EndsWith(FilterByValueTextBox.Text.ToLower) Then

                        Else
                            If IncludeLinkedFilesCheckBox.Checked Then
                                If Not FilePathName = CentralModelPathNameForSelection Then
                                    LinkedElementsToModify.Insert(currentElement)
                                    Continue For
                                Else
                                    FilteredSelectionSet.Add(currentElement.Id)
                                End If
                            Else
                                FilteredSelectionSet.Add(currentElement.Id)
                            End If

                        End If
                    ElseIf FilterByCompareTypeComboBox.Text = "is greater than" Then
                        ' A numeric comparison is used only when the filter text parses as a
                        ' Decimal, and an empty element value counts as 0. Example: filter 5
                        ' against value 7.5 gives 7.5 > 5, a match. A value of "abc" makes CDbl
                        ' throw, and the catch below drops the element.
                        Dim refOut As Decimal
                        Dim isDecimal As Boolean
                        isDecimal = Decimal.TryParse(FilterByValueTextBox.Text, refOut)
                        If isDecimal = True Then
                            If ElementParameterValue = "" Then ElementParameterValue = "0"
                            If CDbl(ElementParameterValue) > CDbl(FilterByValueTextBox.Text) Then
                                If IncludeLinkedFilesCheckBox.Checked Then
                                    If Not FilePathName = CentralModelPathNameForSelection Then
                                        LinkedElementsToModify.Insert(currentElement)
                                        Continue For
                                    Else
                                        FilteredSelectionSet.Add(currentElement.Id)
                                    End If
                                Else
                                    FilteredSelectionSet.Add(currentElement.Id)
                                End If
                            End If
                        Else
                            ' When the filter text is not a number, the two strings are compared
                            ' in VB string order rather than by numeric value. For example, "10"
                            ' sorts before "9".
                            If ElementParameterValue > FilterByValueTextBox.Text Then
                                If IncludeLinkedFilesCheckBox.Checked Then
                                    If Not FilePathName = CentralModelPathNameForSelection Then
                                        LinkedElementsToModify.Insert(currentElement)
                                        Continue For
                                    Else
                                        FilteredSelectionSet.Add(currentElement.Id)
                                    End If
                                Else
                                    FilteredSelectionSet.Add(currentElement.Id)
                                End If
                            End If
                        End If
                    ElseIf FilterByCompareTypeComboBox.Text = "is greater than or equal to" Then
                        Dim refOut As Decimal
                        Dim isDecimal As Boolean
                        isDecimal = Decimal.TryParse(FilterByValueTextBox.Text, refOut)
                        If isDecimal = True Then
                            If ElementParameterValue = "" Then ElementParameterValue = "0"
                            If CDbl(ElementParameterValue) >= CDbl(FilterByValueTextBox.Text) Then
                                If IncludeLinkedFilesCheckBox.Checked Then
                                    If Not FilePathName = CentralModelPathNameForSelection Then
                                        LinkedElementsToModify.Insert(currentElement)
                                        Continue For
                                    Else
                                        FilteredSelectionSet.Add(currentElement.Id)
                                    End If
                                Else
                                    FilteredSelectionSet.Add(currentElement.Id)
                                End If
                            End If
                        Else
                            If ElementParameterValue >= FilterByValueTextBox.Text Then
                                If IncludeLinkedFilesCheckBox.Checked Then
                                    If Not FilePathName = CentralModelPathNameForSelection Then
                                        LinkedElementsToModify.Insert(currentElement)
                                        Continue For
                                    Else
                                        FilteredSelectionSet.Add(currentElement.Id)
                                    End If
                                Else
                                    FilteredSelectionSet.Add(currentElement.Id)
                                End If
                            End If
                        End If
                    ElseIf FilterByCompareTypeComboBox.Text = "is less than" Then
                        Dim refOut As Decimal
                        Dim isDecimal As Boolean
                        isDecimal = Decimal.TryParse(FilterByValueTextBox.Text, refOut)
                        If isDecimal = True Then
                            If ElementParameterValue = "" Then ElementParameterValue = "0"
                            If CDbl(ElementParameterValue) < CDbl(FilterByValueTextBox.Text) Then
                                If IncludeLinkedFilesCheckBox.Checked Then
                                    If Not FilePathName = CentralModelPathNameForSelection Then
                                        LinkedElementsToModify.Insert(currentElement)
                                        Continue For
                                    Else
                                        FilteredSelectionSet.Add(currentElement.Id)
                                    End If
                                Else
                                    FilteredSelectionSet.Add(currentElement.Id)
                                End If
                            End If
                        Else
                            If ElementParameterValue < FilterByValueTextBox.Text Then
                                If IncludeLinkedFilesCheckBox.Checked Then
                                    If Not FilePathName = CentralModelPathNameForSelection Then
                                        LinkedElementsToModify.Insert(currentElement)
                                        Continue For
                                    Else
                                        FilteredSelectionSet.Add(currentElement.Id)
                                    End If
                                Else
                                    FilteredSelectionSet.Add(currentElement.Id)
                                End If
                            End If
                        End If
                    ElseIf FilterByCompareTypeComboBox.Text = "is less than or equal to" Then
                        Dim refOut As Decimal
                        Dim isDecimal As Boolean
                        isDecimal = Decimal.TryParse(FilterByValueTextBox.Text, refOut)
                        If isDecimal = True Then
                            If ElementParameterValue = "" Then ElementParameterValue = "0"
                            If CDbl(ElementParameterValue) <= CDbl(FilterByValueTextBox.Text) Then
                                If IncludeLinkedFilesCheckBox.Checked Then
                                    If Not FilePathName = CentralModelPathNameForSelection Then
                                        LinkedElementsToModify.Insert(currentElement)
                                        Continue For
                                    Else
                                        FilteredSelectionSet.Add(currentElement.Id)
                                    End If
                                Else
                                    FilteredSelectionSet.Add(currentElement.Id)
                                End If
                            End If
                        Else
                            ' "Not greater than" is the same test as "less than or equal to" in
                            ' string order.
                            If Not ElementParameterValue > FilterByValueTextBox.Text Then
                                If IncludeLinkedFilesCheckBox.Checked Then
                                    If Not FilePathName = CentralModelPathNameForSelection Then
                                        LinkedElementsToModify.Insert(currentElement)
                                        Continue For
                                    Else
                                        FilteredSelectionSet.Add(currentElement.Id)
                                    End If
                                Else
                                    FilteredSelectionSet.Add(currentElement.Id)
                                End If
                            End If
                        End If
                    ElseIf FilterByCompareTypeComboBox.Text = "does not equal" Then
                        ' Unlike the equals test at the end, no trimming is done here. So " a" and
                        ' "a" count as different and the element is selected.
                        If ElementParameterValue.ToLower <> FilterByValueTextBox.Text.ToLower Then
                            If IncludeLinkedFilesCheckBox.Checked Then
                                If Not FilePathName = CentralModelPathNameForSelection Then
                                    LinkedElementsToModify.Insert(currentElement)
                                    Continue For
                                Else
                                    FilteredSelectionSet.Add(currentElement.Id)
                                End If
                            Else
                                FilteredSelectionSet.Add(currentElement.Id)
                            End If
                        End If
                    ElseIf FilterByCompareTypeComboBox.Text = "does not contain" Then
                        ' An element passes only when the lowered filter text is absent from its
                        ' lowered value. An empty filter text is contained in every value, so it
                        ' passes nothing.
                        If ElementParameterValue.ToLower.Contains(FilterByValueTextBox.Text.ToLower) Then

                        Else
                            If IncludeLinkedFilesCheckBox.Checked Then
                                If Not FilePathName = CentralModelPathNameForSelection Then
                                    LinkedElementsToModify.Insert(currentElement)
                                    Continue For
                                Else
                                    FilteredSelectionSet.Add(currentElement.Id)
                                End If
                            Else
                                FilteredSelectionSet.Add(currentElement.Id)
                            End If

                        End If
                    Else

                        ' Any other comparison text, including "equals" or an empty combo box,
                        ' lands here. It is an exact match that ignores letter case and outer
                        ' spaces, so " Door " matches "door".
                        If ElementParameterValue.ToLower.Trim = FilterByValueTextBox.Text.ToLower.Trim Then
                            If IncludeLinkedFilesCheckBox.Checked Then
                                If Not FilePathName = CentralModelPathNameForSelection Then
                                    LinkedElementsToModify.Insert(currentElement)
                                    Continue For
                                Else
                                    FilteredSelectionSet.Add(currentElement.Id)
                                End If
                            Else
                                FilteredSelectionSet.Add(currentElement.Id)
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
                ' A failure while reading or comparing a value only drops that element. The loop
                ' carries on and still advances the progress bar.
                Dim errorthing As String = ""
            End Try
            ProgressBar1.Value = ProgressBar1.Value + 1
            ' Repainting and pumping UI messages every tenth element keeps the form responsive and
            ' lets a change to HasCancelled be seen, without paying that cost on every pass.
            If ProgressBar1.Value Mod 10 = 0 Then
                ProgressBar1.Refresh()
                System.Windows.Forms.Application.DoEvents()
            End If
        Next

        ' The selection is replaced, not extended, so with no matches it becomes empty.
        uidoc.Selection.SetElementIds(FilteredSelectionSet)
        t.Commit()
        Me.ProgressBar1.Visible = False
        Me.ExcelCancelButton.Visible = False
        Me.ProgressBar1.Value = 0


        Me.Refresh()
        Try
            ' The viewer opens only when i is above zero, and then lists each stored message in
            ' order.
            If i > 0 Then
                Dim ErrorWindow As New ErrorViewer

                Dim totalcount As Integer = i - 1

                For linenumber = 0 To totalcount
                    ErrorWindow.CircuitsListBox.Items.Add(ErrorList(linenumber))
                Next
                ErrorWindow.ShowDialog()
            End If
        Catch ex As Exception
            MsgBox("Unable to display list of errors.")
        End Try

        ' Checking the radio button raises its CheckedChanged event. When it is already checked,
        ' setting it again raises no event, so the list is refreshed directly instead.
        If RadioButton_selecteditemsonly.Checked = False Then
            RadioButton_selecteditemsonly.Checked = True
        Else
            RefreshItemList()
        End If
        Dim modelessalert As String = "Done filtering selection."
        Dim messagewindow As New ModelessMessage(modelessalert, "Selection Filter", 0.8, 4)
        messagewindow.StartPosition = FormStartPosition.Manual
        Try
            ' Places the notice at the bottom-right corner of the working area of the screen it is
            ' on. Example: a working area ending at right 1920 and bottom 1040, with a 300 by 100
            ' window, gives Location (1620, 940).
            Dim relativeWindow As Rectangle = Screen.GetWorkingArea(messagewindow)


            messagewindow.Location = New Point(relativeWindow.Right - messagewindow.Size.Width, relativeWindow.Bottom - messagewindow.Size.Height)


        Catch ex As Exception
            ' A failure here only leaves the notice at its default location; it is still shown.
            Dim msg As String = ex.Message
            'Do nothing
        End Try
        messagewindow.Show()

    End Sub
    ''' <summary>
    ''' Empty handler, so moving the mouse over the filter button has no effect here.
    ''' </summary>
    Private Sub FilterSelectionButton_MouseMove(sender As Object, e As MouseEventArgs) Handles FilterSelectionButton.MouseMove

    End Sub
    ''' <summary>
    ''' Empty handler, so moving the mouse over the value-changer button has no effect here.
    ''' </summary>
    Private Sub button_runvaluechanger_MouseMove(sender As Object, e As MouseEventArgs) Handles button_runvaluechanger.MouseMove

    End Sub
#End Region

#Region "Event Handlers"

    ''' <summary>
    ''' Choosing the custom option unlocks the category editing controls and locks the preset list.
    ''' It then refreshes the items and puts focus in the category filter box. Any other choice
    ''' reverses each of those enable states, without a refresh.
    ''' </summary>
    Private Sub OtherRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles OtherRadioButton.CheckedChanged

        If OtherRadioButton.Checked = True Then
            CategoryListBox.Enabled = True
            CategoriesToUseListBox.Enabled = True
            AddCategoryToListButton.Enabled = True
            RemoveCategoryFromListButton.Enabled = True
            ClearCategoriesButton.Enabled = True
            DisciplineComboBox.Enabled = True
            SaveAsPresetButton.Enabled = True
            TextBoxCategoryFilter.Enabled = True
            RefreshItemList()
            TextBoxCategoryFilter.Select()
            PresetsComboBox.Enabled = False
        Else
            PresetsComboBox.Enabled = True
            CategoryListBox.Enabled = False
            TextBoxCategoryFilter.Enabled = False
            CategoriesToUseListBox.Enabled = False
            DisciplineComboBox.Enabled = False
            AddCategoryToListButton.Enabled = False
            RemoveCategoryFromListButton.Enabled = False
            ClearCategoriesButton.Enabled = False
            SaveAsPresetButton.Enabled = False
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Refreshes the item list only while the custom category option is on. While presets are in
    ''' use, a change here leaves the list as it is.
    ''' </summary>
    Private Sub CategoriesComboBox_SelectedIndexChanged(sender As Object, e As EventArgs)
        If OtherRadioButton.Checked = True Then
            RefreshItemList()
        End If

    End Sub

End Class
