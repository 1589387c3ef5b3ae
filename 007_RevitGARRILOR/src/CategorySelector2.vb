' A Windows form lets the user choose the current model or one of its loaded Revit links, then
' tick model categories from that document. The constructor captures the active document. Load
' fills the model combo box and the category list and pre-ticks a fixed set of categories.
' Changing the model swaps SelectedDoc and rebuilds the list. OK turns the ticked names back into
' Category objects of SelectedDoc, Cancel empties the result, and the caller then reads
' SelectedCategories and SelectedDocument.
Imports System.IO
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.ApplicationServices.Application
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.BuiltInParameter
Imports Autodesk.Revit.UI

Public Class CategorySelector2
    ''' <summary>
    ''' Result list filled by OK and emptied by Cancel. It is exposed through SelectedCategories, so
    ''' callers read it only after the form has closed.
    ''' </summary>
    Dim SelectedCategoriesList As IList(Of Category) = New List(Of Category)
    ''' <summary>
    ''' Filled as a side effect of GetListofCategoriesAndSubcategories and read by Load to decide
    ''' which boxes start ticked.
    ''' </summary>
    Dim ListOfPreCheckedCategories As System.Collections.Generic.List(Of String) = New List(Of String)
    Dim revit As ExternalCommandData
    Dim MyApp As UIApplication
    Dim MyUIDoc As UIDocument
    Dim MyDoc As Document
    ''' <summary>
    ''' Document whose categories are listed and resolved. It starts as the active document and
    ''' changes only through the model combo box.
    ''' </summary>
    Dim SelectedDoc As Document
    ''' <summary>
    ''' Open documents matched to the host's link types. Their order matches the combo box entries
    ''' after "&lt;Current Model&gt;".
    ''' </summary>
    Dim ListOfLinkedDocs As New DocumentSet


    Property SelectedCategories() As IList(Of Category)
        Get
            Return SelectedCategoriesList
        End Get
        Set(ByVal value As IList(Of Category))
        End Set
    End Property

    ''' <summary>
    ''' Still the active document unless the user picked a linked model in the combo box.
    ''' </summary>
    Property SelectedDocument() As Document
        Get
            Return SelectedDoc
        End Get
        Set(ByVal value As Document)
        End Set
    End Property

    ''' <summary>
    ''' Both MyDoc and SelectedDoc start as the active document. MyDoc stays fixed and is used to
    ''' find links and as the fallback when a name cannot be resolved.
    ''' </summary>
    Public Sub New(RevitData As ExternalCommandData)

        revit = RevitData
        ' This call is required by the designer.

        ' Add any initialization after the InitializeComponent() call.
        InitializeComponent()

        MyApp = revit.Application
        MyUIDoc = MyApp.ActiveUIDocument
        MyDoc = MyApp.ActiveUIDocument.Document
        SelectedDoc = MyApp.ActiveUIDocument.Document


    End Sub

    Private Sub CategorySelector2_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ModelSelectComboBox.Items.Clear()
        ModelSelectComboBox.Items.Add("<Current Model>")

        ' Each linked document's display name is a file name from GetDocCentralName, so the same
        ' text can be matched back later by GetDocumentFromDocumentName.
        ListOfLinkedDocs = GetLinkedDocuments(MyDoc)

        For Each MyLinkedDoc As Document In ListOfLinkedDocs
            Dim DocTitle As String = GetDocCentralName(MyLinkedDoc)

            ModelSelectComboBox.Items.Add(DocTitle)
        Next

        CategoryCheckedListBox.Items.Clear()
        ' The list must be built before the pre-check loop, because building it is what fills
        ' ListOfPreCheckedCategories.
        Dim ListOfAllCategories As List(Of String) = GetListofCategoriesAndSubcategories()

        CategoryCheckedListBox.Items.AddRange(ListOfAllCategories.ToArray())

        ' Pre-checking is by display name, so an item is ticked only if its text exactly equals a
        ' recorded name.
        For MyIndex = 0 To CategoryCheckedListBox.Items.Count - 1
            If ListOfPreCheckedCategories.Contains(CategoryCheckedListBox.Items(MyIndex).ToString) Then
                CategoryCheckedListBox.SetItemChecked(MyIndex, True)
            End If
        Next

        CategoryCountLabel.Text = CategoryCheckedListBox.CheckedItems.Count & " Categories Selected"

        Try
            TranslateThisForm(Me, True)
        Catch ex As Exception
            MsgBox("Unable to load Language Translations: " & ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.ApplicationModal, "Language Translation Error")
        End Try


    End Sub


#Region " Check All/Uncheck All Button Clicks "
    'Begin:  Check All/Uncheck All Button Clicks ***************************
    Private Sub CheckAllButton_Click(sender As Object, e As EventArgs) Handles CheckAllButton.Click
        Dim MyCount As Integer = 0
        For MyCount = 0 To CategoryCheckedListBox.Items.Count - 1
            CategoryCheckedListBox.SetItemChecked(MyCount, True)
        Next
        CategoryCountLabel.Text = CategoryCheckedListBox.CheckedItems.Count & " Categories Selected"
    End Sub
    Private Sub CheckNoneButton_Click(sender As Object, e As EventArgs) Handles CheckNoneButton.Click
        Dim MyCount As Integer = 0
        For MyCount = 0 To CategoryCheckedListBox.Items.Count - 1
            CategoryCheckedListBox.SetItemChecked(MyCount, False)
        Next
        CategoryCountLabel.Text = CategoryCheckedListBox.CheckedItems.Count & " Categories Selected"
    End Sub
    'End: Check All/Uncheck All Button Clicks ***************************
#End Region

    Private Sub OKButton_Click(sender As Object, e As EventArgs) Handles OKButton.Click


        ' Names are resolved against SelectedDoc, so the returned categories belong to the model
        ' chosen in the combo box.
        Dim categories As Categories = SelectedDoc.Settings.Categories

        For Each CategoryName In CategoryCheckedListBox.CheckedItems

            ' A name with no match in SelectedDoc returns Nothing and is left out, so the result
            ' can be shorter than the ticked count.
            Dim NextCategory As Category = GetCategoryFromString(CategoryName)
            If NextCategory IsNot Nothing Then
                SelectedCategoriesList.Add(NextCategory)
            End If

        Next
        Me.Close()

    End Sub

    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        ' Emptying the list lets the caller tell a cancelled dialog from a confirmed one.
        SelectedCategoriesList.Clear()
        Me.Close()
    End Sub

    Private Function GetListofCategoriesAndSubcategories() As List(Of String)

        Dim ListOfAllCategories As New List(Of String)

        ' Walks only the top-level categories of SelectedDoc. Any category whose Name or
        ' properties throw is skipped by the Catch, so one bad entry does not stop the list.
        For Each Category As Category In SelectedDoc.Settings.Categories

            Try
                Dim CatName As String = Category.Name

                ' The test is case-insensitive, so a name containing ".DWG" is dropped as well.
                If CatName.ToLower.Contains(".dwg") Then
                    Continue For
                End If

                ' Keeps a name only once, and only for Model-type categories that accept bound
                ' parameters.
                If ListOfAllCategories.Contains(CatName) = False AndAlso (Category.CategoryType = CategoryType.Model And Category.AllowsBoundParameters = True) Then

                    ' These fixed category ids are recorded for pre-ticking. They are still added
                    ' to the list below like any other qualifying category.
                    If Category.Id.IntegerValue = -2008000 Or
                    Category.Id.IntegerValue = -2008010 Or
                    Category.Id.IntegerValue = -2008020 Or
                    Category.Id.IntegerValue = -2008050 Or
                    Category.Id.IntegerValue = -2008044 Or
                    Category.Id.IntegerValue = -2008049 Or
                    Category.Id.IntegerValue = -2008132 Or
                    Category.Id.IntegerValue = -2008128 Or
                    Category.Id.IntegerValue = -2008126 Or
                    Category.Id.IntegerValue = -2008130 Then
                        ListOfPreCheckedCategories.Add(CatName)
                    End If


                    ListOfAllCategories.Add(CatName)

                End If
            Catch ex As Exception
                Dim MyStop = ""
            End Try

        Next

        Return ListOfAllCategories


    End Function

    ''' <summary>
    ''' Looks a name up in SelectedDoc, and the first match wins, so the Category
    ''' returned comes from SelectedDoc. Names of the form "Parent: Sub" match
    ''' subcategories. Returns Nothing when nothing matches.
    ''' </summary>
    Private Function GetCategoryFromString(ByVal CurrentCategory As String) As Category

        Dim CurrentCat As Category = Nothing

        ' The loop runs over a one-element array, so only SelectedDoc is searched.
        For Each MyDoc As Document In New Document() {SelectedDoc}
            For Each Category As Category In MyDoc.Settings.Categories
                Try
                    If Category.Name = CurrentCategory Then
                        CurrentCat = Category
                        Return CurrentCat

                    End If

                    ' Subcategory matches use the form "Parent: Sub". With parent Walls and
                    ' subcategory Common Edges, the text "Walls: Common Edges" returns that
                    ' subcategory.
                    For Each Subcat As Category In Category.SubCategories

                        Try
                            If Category.Name & ": " & Subcat.Name = CurrentCategory Then
                                CurrentCat = Subcat
                                Return CurrentCat

                            End If
                        Catch ex As Exception
                            Dim MyStop = ""
                        End Try

                    Next
                Catch ex As Exception
                    Dim MyStop = ""
                End Try

            Next
        Next

        Return CurrentCat

    End Function

    Private Sub ModelSelectComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ModelSelectComboBox.SelectedIndexChanged

        ' The combo text is resolved by name. An unmatched name, such as "<Current Model>" when no
        ' document bears that name, falls back to MyDoc.
        SelectedDoc = GetDocumentFromDocumentName(ModelSelectComboBox.Text)

        ' The rebuilt items all start unticked, so the count label drops to 0 here.
        CategoryCheckedListBox.Items.Clear()
        Dim ListOfAllCategories As List(Of String) = GetListofCategoriesAndSubcategories()
        CategoryCheckedListBox.Items.AddRange(ListOfAllCategories.ToArray())
        CategoryCountLabel.Text = CategoryCheckedListBox.CheckedItems.Count & " Categories Selected"
    End Sub


    Private Function GetLinkedDocuments(MyCurrentDocument As Document) As DocumentSet

        Dim LinkedDocsSet As New DocumentSet

        Dim collector = New FilteredElementCollector(MyCurrentDocument)
        ' Collects link types, not placed instances, so a link placed several times is seen once.
        Dim MyLinkedList As IList(Of Element) = collector.OfCategory(BuiltInCategory.OST_RvtLinks).OfClass(GetType(Autodesk.Revit.DB.RevitLinkType)).ToElements()
        For Each Revitlink As Element In MyLinkedList

            Try
                Dim linkType As RevitLinkType = TryCast(Revitlink, RevitLinkType)

                ' A match only needs the link type's name to begin with an open document's title,
                ' and the first such document wins. For example, a link type named "Tower.rvt"
                ' matches an open document titled "Tower". A link whose document is not open adds
                ' nothing.
                For Each dc As Document In MyApp.Application.Documents
                    If linkType.Name.StartsWith(dc.Title) Then
                        LinkedDocsSet.Insert(dc)
                        Exit For
                    End If
                Next

            Catch ex As Exception
            End Try

        Next

        Return LinkedDocsSet

    End Function

    Private Function GetDocCentralName(ByVal CurrentDoc As Document) As String

        Dim DocTitle As String = Nothing
        ' Workshared documents are named after their central model, so a local copy shows the same
        ' name as the central model it belongs to.
        If CurrentDoc.IsWorkshared Then
            Dim WorksharingModelPath As ModelPath = CurrentDoc.GetWorksharingCentralModelPath()

            If Not WorksharingModelPath Is Nothing Then
                Dim CentralPath As String = ModelPathUtils.ConvertModelPathToUserVisiblePath(CurrentDoc.GetWorksharingCentralModelPath())
                DocTitle = CentralPath
            End If

        End If
        ' VB's = treats Nothing and an empty string alike, so an empty central path also falls
        ' through to PathName.
        If DocTitle = Nothing Then
            DocTitle = CurrentDoc.PathName
        End If
        If DocTitle <> Nothing Then
            ' Only the file name is kept: a path ending in Tower.rvt yields "Tower.rvt".
            DocTitle = Path.GetFileName(DocTitle)
        End If

        Return DocTitle

    End Function
    Private Function GetDocumentFromDocumentName(ByVal DocName As String) As Document
        If DocName Is Nothing Then

            Return MyDoc
        End If

        Dim AllDocs As DocumentSet = MyApp.Application.Documents
        For Each CurrentDoc As Document In AllDocs
            Dim CurrentDocName As String = GetDocCentralName(CurrentDoc)
            ' The comparison ignores case, and the first open document with a matching name is
            ' returned.
            If CurrentDocName.ToLower = DocName.ToLower Then
                Return CurrentDoc
            End If
        Next

        Return MyDoc

    End Function

    Private Sub CategoryCheckedListBox_MouseUp(sender As Object, e As MouseEventArgs) Handles CategoryCheckedListBox.MouseUp
        ' Refreshes the count after each mouse click in the list, so ticks made with the mouse are
        ' reflected in the label.
        CategoryCountLabel.Text = CategoryCheckedListBox.CheckedItems.Count & " Categories Selected"
    End Sub
End Class
