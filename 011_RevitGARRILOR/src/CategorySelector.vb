Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

''' <summary>
''' Asks which categories a project parameter is bound to (the Parameter Scheduler asks once for all
''' parameters or once for each): the model categories of the active document that allow bound
''' parameters, checked in a list. OK puts the checked ones in SelectedCategories; Cancel or closing the
''' window leaves it empty.
''' </summary>
Public Class CategorySelector
    Inherits System.Windows.Forms.Form

    Public CategoryCheckedListBox As New CheckedListBox
    Public WithEvents CheckAllButton As New Button
    Public WithEvents CheckNoneButton As New Button
    Public WithEvents OKButton As New Button
    Public WithEvents CancelFormButton As New Button
    ''' <summary>
    ''' Holds the filtered categories in the same order as the list box items, so a checked index in
    ''' the list is also the index of its category here.
    ''' </summary>
    Private ReadOnly Categories As New List(Of Category)
    Private ReadOnly SelectedCategoriesList As IList(Of Category) = New List(Of Category)

    ''' <summary>
    ''' Returns the form's own list rather than a copy; it is filled only by the OK handler, so it
    ''' stays empty after Cancel or closing the window.
    ''' </summary>
    Public ReadOnly Property SelectedCategories() As IList(Of Category)
        Get
            Return SelectedCategoriesList
        End Get
    End Property

    Public Sub New(ByVal RevitData As ExternalCommandData, ByVal ParameterName As String)
        Me.Text = "Categories for " & ParameterName
        Me.ClientSize = New Size(340, 400)
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MinimizeBox = False
        Me.MaximizeBox = False
        Me.ShowInTaskbar = False
        CategoryCheckedListBox.SetBounds(10, 10, 320, 340)
        CategoryCheckedListBox.CheckOnClick = True
        CheckAllButton.Text = "All"
        CheckAllButton.SetBounds(10, 362, 60, 25)
        CheckNoneButton.Text = "None"
        CheckNoneButton.SetBounds(76, 362, 60, 25)
        OKButton.Text = "OK"
        OKButton.SetBounds(174, 362, 75, 25)
        OKButton.DialogResult = DialogResult.OK
        CancelFormButton.Text = "Cancel"
        CancelFormButton.SetBounds(255, 362, 75, 25)
        CancelFormButton.DialogResult = DialogResult.Cancel
        Me.Controls.AddRange({CategoryCheckedListBox, CheckAllButton, CheckNoneButton, OKButton, CancelFormButton})
        ' Enter performs a click on OK, so the OK handler also runs then, and Escape acts as
        ' Cancel.
        Me.AcceptButton = OKButton
        Me.CancelButton = CancelFormButton
        For Each cat As Category In RevitData.Application.ActiveUIDocument.Document.Settings.Categories
            ' Both conditions are always evaluated, since And does not short-circuit; only model
            ' categories that accept bound parameters are offered.
            If cat.CategoryType = CategoryType.Model And cat.AllowsBoundParameters Then Categories.Add(cat)
        Next
        ' Sorting by name before filling the list box keeps item indices aligned with Categories,
        ' e.g. item 0 is the alphabetically first category.
        Categories.Sort(Function(a, b) String.Compare(a.Name, b.Name))
        CategoryCheckedListBox.Items.AddRange(Categories.Select(Function(c) c.Name).ToArray())
    End Sub

    ''' <summary>
    ''' One handler serves both buttons: the sender decides the state, so All checks every item and
    ''' None clears every item.
    ''' </summary>
    Private Sub CheckAllButton_Click(sender As Object, e As EventArgs) Handles CheckAllButton.Click, CheckNoneButton.Click
        For i = 0 To CategoryCheckedListBox.Items.Count - 1
            CategoryCheckedListBox.SetItemChecked(i, sender Is CheckAllButton)
        Next
    End Sub

    Private Sub OKButton_Click(sender As Object, e As EventArgs) Handles OKButton.Click
        ' CheckedIndices is in ascending order, so the selection follows the alphabetical order of
        ' the list.
        For Each i As Integer In CategoryCheckedListBox.CheckedIndices
            SelectedCategoriesList.Add(Categories(i))
        Next
    End Sub

End Class
