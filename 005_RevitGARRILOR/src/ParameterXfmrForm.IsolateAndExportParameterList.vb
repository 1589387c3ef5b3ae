' These are event handlers for a modeless Revit form that edits parameters. They narrow the
' elements in ElementsToModifyList down to those whose category and family, or category, family
' and type, are checked in TreeViewFamilyAndTypes. Matching elements from the active model become
' the Revit selection, and matches from other files are set aside in LinkedElementsToModify when
' linked files are included. The remaining handlers keep the ordered ListBoxParamsToExport list in
' step with ListBoxParams, and re-run the item refresh when a parameter-source radio button
' becomes checked.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.ApplicationServices

'class defined for form to run in modeless 
Partial Public Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each element gets two keys, for example category Doors, family Single and type 900 give
    ''' "[Doors] Single" and "[Doors] Single-&gt;900". An element matches when a checked
    ''' second-level node has the first key as its Name, or a checked third-level node has the
    ''' second key.
    ''' </summary>
    Private Sub FilterWholeSelectionButton_Click(sender As Object, e As EventArgs) Handles FilterWholeSelectionButton.Click
        'compare and filter items selected in the active model only that match family and available types in list
        'user can then use this list and run other buttons to modify item info and parameters of active model elements

        MyApp = RevitData.Application
        MyDoc = MyApp.ActiveUIDocument.Document
        Dim CentralPath As String
        If MyDoc.IsWorkshared Then
            If Not MyDoc.GetWorksharingCentralModelPath Is Nothing Then
                CentralPath = ModelPathUtils.ConvertModelPathToUserVisiblePath(MyDoc.GetWorksharingCentralModelPath())
            End If
        End If
        ' If the active document is not workshared, or has no central model path, its own PathName
        ' is used as the identity that elements are compared against.
        If CentralPath = Nothing Then CentralPath = MyDoc.PathName
        'CentralPath returns Null if filename is not workshared but returns Revit filename if workshared but not yet saved to central or saved locally or not workshared
        'remove the old list of linked elements to modify in case user switched files since last time they filtered
        LinkedElementsToModify.Clear()

        MyApp = RevitData.Application
        MyDoc = MyApp.ActiveUIDocument.Document
        Dim curDoc As UIDocument = MyApp.ActiveUIDocument

        Dim newSelection As ICollection(Of ElementId) = New List(Of ElementId)

        ' The transaction is started before the loop and committed only after the new selection
        ' has been applied.
        Dim tran As New Transaction(MyDoc, "Parameter Transformer")
        tran.Start()

        Dim counter As Integer = 0
        Dim arrTypeNames(10000) As String
        Dim ArrCounter As Integer = 0

        For Each currentElement In ElementsToModifyList
            Dim myCategory As String = GetCategoryString(currentElement, MyDoc)
            Dim myFamily As String = GetFamilyStringFromElement(currentElement, MyDoc)
            Dim myType As String = GetTypeStringFromElement(currentElement, MyDoc)

            Dim foundYet As Boolean = False

            Dim foundCategoryFamilyString As String = "[" & myCategory & "] " & myFamily
            Dim foundCategoryFamilyTypeString As String = "[" & myCategory & "] " & myFamily & "->" & myType

            ' A checked family node accepts every type under it, even when the type nodes
            ' themselves are unchecked.
            For Each fullNode As System.Windows.Forms.TreeNode In TreeViewFamilyAndTypes.Nodes
                For Each ChildNode As System.Windows.Forms.TreeNode In fullNode.Nodes
                    If ChildNode.Name = foundCategoryFamilyString And ChildNode.Checked Then
                        foundYet = True
                        Exit For
                    End If

                    For Each FamilySymNode As System.Windows.Forms.TreeNode In ChildNode.Nodes
                        If FamilySymNode.Name = foundCategoryFamilyTypeString And FamilySymNode.Checked Then
                            foundYet = True
                            Exit For
                        End If
                    Next
                    ' Exit For only leaves the innermost loop, so foundYet is checked again at
                    ' each outer level to stop the whole search at the first match.
                    If foundYet = True Then
                        Exit For
                    End If
                Next
                If foundYet = True Then
                    Exit For
                End If

            Next

            If foundYet = True Then

                ' The element's owning document is identified by its central path if it has one,
                ' otherwise by its file path. If that path differs from the active model's
                ' CentralPath, the element goes to LinkedElementsToModify instead of the
                ' selection, because a Revit selection can only hold ids from the active document.
                If IncludeLinkedFilesCheckBox.Checked Then
                    Dim CurrentElementCentralPath As String = Nothing
                    If currentElement.Document.IsWorkshared Then
                        If Not currentElement.Document.GetWorksharingCentralModelPath Is Nothing Then

                            CurrentElementCentralPath = ModelPathUtils.ConvertModelPathToUserVisiblePath(currentElement.Document.GetWorksharingCentralModelPath())
                        End If
                    End If
                    Dim CurrentElementFilename As String = currentElement.Document.PathName

                    Dim TestPath As String
                    If Not CurrentElementCentralPath = Nothing Then
                        TestPath = CurrentElementCentralPath
                    Else
                        TestPath = CurrentElementFilename
                    End If

                    If Not TestPath = CentralPath Then
                        LinkedElementsToModify.Insert(currentElement)
                    Else
                        newSelection.Add(currentElement.Id)
                    End If
                Else
                    ' With linked files excluded, every match is added by id without any check of
                    ' which document it came from.
                    newSelection.Add(currentElement.Id)
                End If

            End If
        Next

        ' This replaces the whole current selection. If nothing matched, the selection ends up
        ' empty.
        curDoc.Selection.SetElementIds(newSelection)
        tran.Commit()


        FilterWholeSelectionButton.BackColor = System.Drawing.Color.Empty
        ' Setting Checked to a value it already has raises no CheckedChanged event, so when the
        ' radio is already on, the list is refreshed directly instead.
        If RadioButton_selecteditemsonly.Checked = False Then
            RadioButton_selecteditemsonly.Checked = True
        Else
            RefreshItemList() 'refresh to show new selected elements
        End If


        Dim myVar As String = "Done filtering selection."
        Dim myTitle As String = "Selection Filter"
        Dim myTime As Double = 0.8
        Dim myForm As New ModelessMessage(myVar, myTitle, myTime, 4)
        myForm.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        ' If the working area cannot be found, the exception is swallowed and the message still
        ' shows, at whatever location the form already has.
        Try
            Dim WorkArea As System.Drawing.Rectangle = System.Windows.Forms.Screen.GetWorkingArea(myForm)
            myForm.Location = New System.Drawing.Point(WorkArea.Right - myForm.Size.Width, WorkArea.Bottom - myForm.Size.Height)
        Catch ex As Exception
            Dim myException As String = ex.Message
        End Try

        myForm.Show()

    End Sub

    ''' <summary>
    ''' A radio switch raises CheckedChanged on both the button being cleared and the one being set.
    ''' Acting only when Checked is true runs RunRadioRefresh once per switch.
    ''' </summary>
    Private Sub RadioButtonSelectedParams_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonSelectedParams.CheckedChanged
        'refresh item list on radio button to show selected only in active model that matches filter
        'dependent code assumes always getting full selected set for checks to determine if they come from active model

        If RadioButtonSelectedParams.Checked Then RunRadioRefresh()

    End Sub

    Private Sub RadioButtonScheduledParams_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonScheduledParams.CheckedChanged

        If RadioButtonScheduledParams.Checked Then RunRadioRefresh()

    End Sub

    Private Sub RadioButtonExistingTemplate_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonExistingTemplate.CheckedChanged
        If RadioButtonExistingTemplate.Checked Then RunRadioRefresh()

    End Sub

    Private Sub EditExistingButton_Click(sender As Object, e As EventArgs) Handles EditExistingButton.Click
        SetupTemplateExisting()
    End Sub
    Private Sub ListBoxParams_DoubleClick(sender As Object, e As EventArgs) Handles ListBoxParams.DoubleClick
        'add to export if double-clicked
        'assume one selected item (ignore others)
        If ListBoxParams.SelectedItem IsNot Nothing Then
            ' The export list stays free of duplicates, because an item is added only when
            ' Contains does not already find it.
            If ListBoxParamsToExport.Items.Contains(ListBoxParams.SelectedItem) Then
                'do nothing because already exists in export list
            Else
                ListBoxParamsToExport.Items.Add(ListBoxParams.SelectedItem)
            End If
        End If
        ' The data validation checkbox is hidden and disabled whenever the export list holds
        ' neither "Type" nor "View.VisualStyle". None of these handlers turn it back on.
        If (ListBoxParamsToExport.Items.Contains("Type") Or ListBoxParamsToExport.Items.Contains("View.VisualStyle")) = False Then
            EnableDataValidationCheckbox.Enabled = False
            EnableDataValidationCheckbox.Visible = False
        End If

    End Sub

    Private Sub AddToListButton_Click(sender As Object, e As EventArgs) Handles AddToListButton.Click
        If ListBoxParams.SelectedItem IsNot Nothing Then
            ' Every selected item is added in selection order, each cast to String, and items
            ' already in the export list are skipped.
            For Each SelItem As String In ListBoxParams.SelectedItems
                'do for all selected items
                If ListBoxParamsToExport.Items.Contains(SelItem) Then
                    'do nothing because already exists in export list
                Else
                    ListBoxParamsToExport.Items.Add(SelItem)
                End If
            Next
        End If
        If (ListBoxParamsToExport.Items.Contains("Type") Or ListBoxParamsToExport.Items.Contains("View.VisualStyle")) = False Then
            EnableDataValidationCheckbox.Enabled = False
            EnableDataValidationCheckbox.Visible = False
        End If

    End Sub

    Private Sub RemoveFromListButton_Click(sender As Object, e As EventArgs) Handles RemoveFromListButton.Click
        'remove from export if clicked
        'only one item can be removed at a time
        If ListBoxParamsToExport.SelectedItem IsNot Nothing Then
            ' The old index is kept so that the item sliding into the vacated slot becomes
            ' selected. For example, removing index 2 of 5 selects the former index 3, now at 2.
            ' Removing index 4 of 5 leaves nothing selected, because 4 is not less than the new
            ' count of 4.
            Dim origLocation As Integer = ListBoxParamsToExport.SelectedIndex
            ListBoxParamsToExport.Items.Remove(ListBoxParamsToExport.SelectedItem)

            If origLocation < ListBoxParamsToExport.Items.Count Then ListBoxParamsToExport.SetSelected(origLocation, True)

        End If
        If (ListBoxParamsToExport.Items.Contains("Type") Or ListBoxParamsToExport.Items.Contains("View.VisualStyle")) = False Then
            EnableDataValidationCheckbox.Enabled = False
            EnableDataValidationCheckbox.Visible = False
        End If

    End Sub

    Private Sub MoveUpButton_Click(sender As Object, e As EventArgs) Handles MoveUpButton.Click
        Dim origLocation As Integer = ListBoxParamsToExport.SelectedIndex
        Dim stringLocation As String = CStr(ListBoxParamsToExport.SelectedItem)
        ' Index 0 (already at the top) and -1 (nothing selected) are ignored. For example, index 3
        ' is removed and reinserted at 2, then selected, so repeated clicks keep moving the same
        ' item up.
        If origLocation >= 1 Then
            ListBoxParamsToExport.Items.RemoveAt(origLocation)
            ListBoxParamsToExport.Items.Insert(origLocation - 1, stringLocation)
            ListBoxParamsToExport.SetSelected(origLocation - 1, True)
        End If
    End Sub

    Private Sub MoveDownButton_Click(sender As Object, e As EventArgs) Handles MoveDownButton.Click
        Dim origLocation As Integer = ListBoxParamsToExport.SelectedIndex
        Dim stringLocation As String = CStr(ListBoxParamsToExport.SelectedItem)
        ' The handler does nothing when nothing is selected or the last item is selected. For
        ' example, with 5 items, index 4 exits, while index 1 moves to 2 and stays selected.
        If origLocation = -1 Or origLocation = ListBoxParamsToExport.Items.Count - 1 Then Exit Sub

        ListBoxParamsToExport.Items.RemoveAt(origLocation)
        ' The item is reinserted as the string captured before removal, so after a move the list
        ' holds a String in that position.
        ListBoxParamsToExport.Items.Insert(origLocation + 1, stringLocation)
        ListBoxParamsToExport.SetSelected(origLocation + 1, True)

    End Sub


End Class
