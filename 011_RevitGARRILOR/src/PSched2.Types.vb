' Declares the parameter-template record types for the PSched2 form, plus the grid,
' template-deletion and language button handlers and a family load option handler. Template
' deletion works on three shared collections: AllParametersFromTemplateList holds rows for every
' template, CurrentParameterList holds rows for the selected template, and CurrentTemplateList
' with ScheduleTypeListBox holds the template names. The delete handler rebuilds the full list
' from whatever remains current and then reselects a listbox entry. LoadFamilyOption answers
' Revit's family-load callbacks by accepting the load.
#Region "Imports"

Imports System.DirectoryServices.AccountManagement
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Windows.Forms.ComboBox
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.DB.Events
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Events
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Exceptions
#End Region

Partial Public Class PSched2
    Inherits System.Windows.Forms.Form
    Public Structure FamilyFormulaPair
        Public Guid As String
        Public Formula As String
    End Structure
    Public Structure GUIDPair
        Public GUIDToFind As String
        Public GUIDNew As String
    End Structure
    ''' <summary>
    ''' Couples a newly created family parameter with the template row it was built from.
    ''' </summary>
    Public Structure ParamDataFormulaGroup
        Public NewParameter As FamilyParameter
        Public ParamInfoToCreate As ParameterInfo
    End Structure
    ''' <summary>
    ''' Every field is held as a string, including flags and numbers such as Visible, GroupNumber
    ''' and SortOrder.
    ''' </summary>
    Public Structure ParameterInfo
        Public TemplateName As String
        Public GUID As String
        Public Name As String
        Public DataType As String
        Public GroupNumber As String
        Public GroupName As String
        Public Visible As String
        Public InstanceOrType As String
        Public GroupUnder As String
        Public Source As String
        Public ParamToReplace As String
        Public MapToElecConnector As String
        Public Data As String
        Public Formula As String
        Public SortOrder As String
        Public Tooltip As String
        Public UserModifiable As String
    End Structure

#Region "Data Grid Events"

    Private Sub SelectedParamsDataGrid_DataError(ByVal sender As System.Object,
                                                ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) _
    Handles SelectedParamsDataGrid.DataError
        ' Suppresses the exception for a cell value the grid cannot convert or validate, so a bad
        ' row does not abort editing.
        e.ThrowException = False
    End Sub

#End Region

#Region "Templates and Parameters"


    Private Sub DeleteTemplateButton_Click(sender As Object, e As EventArgs) Handles DeleteTemplateButton.Click
        Dim result As DialogResult = MessageBox.Show("Are you sure you want to delete the selected template and its parameter settings?", "Confirm Delete", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

        If result = DialogResult.Yes Then
            ' The checks run only after the user confirms, so an empty selection still shows the
            ' prompt first.
            If ScheduleTypeListBox.SelectedItem Is Nothing Then
                Return
            End If

            Dim currentTemplate As String = ScheduleTypeListBox.SelectedItem.ToString()
            If currentTemplate = "" Then
                Return
            End If

            ' Filter OUT all parameters that match the template
            Dim itemsToRemove As IList(Of ParameterInfo) = New List(Of ParameterInfo)()
            For Each t As ParameterInfo In AllParametersFromTemplateList
                If t.TemplateName = currentTemplate Then
                    itemsToRemove.Add(t)
                End If
            Next

            ' List.Remove on a structure compares field by field and removes only the first equal
            ' entry, so duplicate rows need one Remove each.
            For Each itemToRemove In itemsToRemove
                AllParametersFromTemplateList.Remove(itemToRemove)
            Next

            ' Find all parameters within the template that match the current displayed data grid.
            'Get all the parameters currently displayed.
            Dim currentGrid As IList(Of ParameterInfo) = New List(Of ParameterInfo)()
            Dim selectedParamsDataGridCount As Int32 = SPListDataGrid.Rows.Count()
            If selectedParamsDataGridCount <> 0 Then
                ' Collect the displayed parameters from the DataGrid
                For i As Int32 = selectedParamsDataGridCount - 1 To 0 Step -1
                    Dim paramGuid As String = SPListDataGrid.Rows(i).Cells(2).Value.ToString()
                    Dim paramName As String = SPListDataGrid.Rows(i).Cells(0).Value.ToString()
                    For Each t As ParameterInfo In CurrentParameterList
                        If t.GUID = paramGuid And t.Name = paramName And t.TemplateName = currentTemplate Then
                            currentGrid.Add(t)
                            Exit For
                        End If
                    Next
                Next
            End If

            'Remove those parameters that are displayed from the CurrentParameterList
            For Each itemToRemove In currentGrid
                ' After this, CurrentParameterList keeps only the selected template's rows that
                ' are not displayed in the grid.
                CurrentParameterList.Remove(itemToRemove)
            Next


            ' Re-adds the surviving rows, so deleting a template keeps any of its parameters that
            ' are not shown in SPListDataGrid. For example, a template with five rows, three of
            ' them displayed, ends with two rows in both lists.
            For Each t As ParameterInfo In CurrentParameterList
                AllParametersFromTemplateList.Add(t)
            Next


            ' If no more parameters, remove template from listbox and collection.
            If CurrentParameterList.Count = 0 Then
                ScheduleTypeListBox.Items.Remove(currentTemplate)
                CurrentTemplateList.Remove(currentTemplate)
            End If

            ' Populate listbox parameter info
            TransferAllParametersToText()

            ' Reselects the current index or falls back to index 0, so a non-empty listbox keeps a
            ' selection after the removal.
            If ScheduleTypeListBox.Items.Count > 0 Then
                If ScheduleTypeListBox.SelectedIndex >= 0 Then
                    ScheduleTypeListBox.SetSelected(ScheduleTypeListBox.SelectedIndex, True)
                Else
                    ScheduleTypeListBox.SetSelected(0, True)
                End If
            End If

            MsgBox("Selected template has been deleted.", vbOKOnly, "Finished Delete")
        Else
            ' User clicked 'No', do nothing
        End If
    End Sub
    Private Sub DeleteFromFamButton_Click(sender As Object, e As EventArgs)  Handles DeleteFromFamButton.Click
        TransferSelectedCurrentParamsToSelectedParamsList(False, True)
        ' The list transfer runs before the grid transfer, and both receive False as their first
        ' argument.
        TransferSelectedListToSelectedGrid(False)
    End Sub
#End Region

#Region "Languages"
    Private Sub LanguageOptionsButton_Click(sender As Object, e As EventArgs)  Handles LanguageOptionsButton.Click
        ' Pop this form over and let users change their language preferences.
        Dim f As New RFTranslate("Parameter Linker")
        ' ShowDialog blocks until the translation dialog closes, so the message and the
        ' retranslation below run only afterwards.
        f.ShowDialog()

        MsgBox("You will need to close and reopen the tool to see all translation changes.", vbOKOnly, "Translation Changes")

        'Now translate any changes the user just did to the window
        FileRoutines.TranslateThisForm(Me, False)

    End Sub

#End Region

End Class

Public Class LoadFamilyOption
    Implements IFamilyLoadOptions

    Public Function OnFamilyFound(familyInUse As Boolean, ByRef overwriteParameterValues As Boolean) As Boolean Implements IFamilyLoadOptions.OnFamilyFound
        ' Both branches do the same thing: existing parameter values are kept and the load
        ' proceeds.
        If familyInUse Then
            overwriteParameterValues = False
            Return True
        Else
            overwriteParameterValues = False
            Return True
        End If
    End Function

    Public Function OnSharedFamilyFound(sharedFamily As Family, familyInUse As Boolean, ByRef source As FamilySource, ByRef overwriteParameterValues As Boolean) As Boolean Implements IFamilyLoadOptions.OnSharedFamilyFound
        ' Accepts the shared family without assigning source or overwriteParameterValues.
        Return True
    End Function
End Class
