#Region "Imports"
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports Autodesk.Revit.Attributes
#End Region

Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

#Region "Data"
#End Region

#Region "Controls"
#End Region

#Region "Manage Views Tab"
#Region "Locking View Templates"
    Private Sub ManageViewsLockTemplateButton_Click(sender As Object, e As EventArgs) Handles ManageViewsLockTemplateButton.Click
        'get all view templates
        CurrentListOfViewTemplates.Clear()
        'create filtered element collector to get views
        Dim fec As New FilteredElementCollector(MyDoc)
        Dim AllViewsInProjecct As ICollection(Of Element) = fec.WherePasses(New ElementCategoryFilter(BuiltInCategory.OST_Views)).ToElements


        For Each el As Element In AllViewsInProjecct
            'check if view is template
            If TypeOf el Is View Then
                Dim CurrentView = TryCast(el, View)
                ' The list is rebuilt on every click, and only template views are kept.
                If CurrentView.IsTemplate Then CurrentListOfViewTemplates.Add(CurrentView.Name)

            End If
        Next

        'open form to set
        Dim VTForm As New ViewTemplateSelectorForm
        'assign data
        With VTForm
            .ViewTemplateListBox.Items.Clear()
            .ViewTemplateListBox.Items.AddRange(CurrentListOfViewTemplates.ToArray)
            .ViewTemplateListBox.SelectionMode = System.Windows.Forms.SelectionMode.One
            .ShowDialog()
        End With

        'check if user cancel
        If VTForm.StatusCancel Then Exit Sub

        'start new transaction
        'loop thru each selected cell's row to get view id, then setup view template
        Dim t As New Transaction(MyDoc, "Set View Template")
        t.Start()
        Dim Counter As Integer = 0
        'apply to rows
        Try
            'get selected view ids from datagrid
            Dim SelectedViewIDs As New List(Of ElementId)
            For Each selectedCell As System.Windows.Forms.DataGridViewCell In ManageViewsDataGridView.SelectedCells
                Dim ViewIDString As String = ""
                ' Column 0 of each selected cell's row holds the view id. A non-numeric value
                ' makes CInt throw, and the outer Catch then skips all remaining views.
                ViewIDString = ManageViewsDataGridView.Rows(selectedCell.RowIndex).Cells(0).EditedFormattedValue
                If ViewIDString = "" Then Continue For
                Dim ThisElementID = New ElementId(CInt(ViewIDString))
                'check if already in list of view ids in case selection offset selects two cells on the same row 
                If Not SelectedViewIDs.Contains(ThisElementID) Then SelectedViewIDs.Add(ThisElementID)
            Next
            'apply templates to view ids
            ProgressBottomLabel.Text = "Applying changes.."
            ' Maximum equals the number of distinct ids, so the per-view increment ends exactly at
            ' Maximum.
            ProgressBarBottom.Maximum = SelectedViewIDs.Count
            ProgressBarBottom.Value = 0
            ProgressBottomLabel.Visible = True
            ProgressBarBottom.Visible = True
            ' The loop runs on the UI thread, so Refresh forces the label and bar to repaint.
            ProgressBottomLabel.Refresh()
            For Each ID In SelectedViewIDs
                'increment
                ProgressBarBottom.Value += 1
                ProgressBarBottom.Refresh()
                ' DirectCast passes Nothing through, hence the check below. A non-View element
                ' throws to the outer Catch.
                Dim CurrentView = DirectCast(MyDoc.GetElement(ID), View)
                If CurrentView IsNot Nothing Then
                    ' A failure on one view is swallowed so the remaining views still get the
                    ' template.
                    Try
                        ' Single selection mode means this applies at most one template name.
                        For Each VTName As String In VTForm.ViewTemplateListBox.SelectedItems
                            ApplyViewTemplateToView(CurrentView, VTName, True)
                        Next
                    Catch ex As Exception
                        Dim newtext = ""

                    End Try
                End If

            Next
        Catch ex As Exception
            MsgBox("Unable to complete command: " + ex.Message)
        End Try
        ProgressBottomLabel.Text = "Idle..."
        ProgressBarBottom.Value = 0
        ProgressBottomLabel.Visible = False
        ProgressBarBottom.Visible = False
        ' The transaction is committed even after the outer Catch, so any views updated before an
        ' error keep their template.
        t.Commit()
        'manage viewports
        RefreshProjectViewsLists(ManageViewportLocationsCheckBox.Checked)

        MsgBox("Completed setting view template.", , "Set View Template")
    End Sub
#End Region
#End Region

End Class
