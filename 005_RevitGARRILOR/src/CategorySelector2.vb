' Implements a Windows Forms dialog that lets the user pick Revit categories from the active model
' or from one of its loaded links. On load, it fills a combo box with the current model and the
' linked documents it can match by name. It also lists model categories that accept bound
' parameters and pre-checks the duct, pipe, conduit and cable tray ones. Changing the combo box
' repoints SelectedDoc and rebuilds the list. OK resolves the checked names back to Category
' objects in SelectedDoc, Cancel empties the result, and callers read SelectedCategories and
' SelectedDocument after the dialog closes.
Imports System.IO
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Public Class CategorySelector2

  Private SelectedCategoriesList As IList(Of Category) = New List(Of Category)
  ''' <summary>
  ''' Filled by GetListofCategoriesAndSubcategories and read only in the Load handler, so
  ''' pre-checking happens for the first list only; it is never cleared.
  ''' </summary>
  Private ListOfPreCheckedCategories As List(Of String) = New List(Of String)
  Private revit As ExternalCommandData
  Private MyApp As UIApplication
  Private MyUIDoc As UIDocument
  Private MyDoc As Document
  Private SelectedDoc As Document
  Private ListOfLinkedDocs As DocumentSet = New DocumentSet


  ''' <summary>
  ''' The setter body is empty, so outside assignments are ignored and the list changes only through
  ''' OKButton_Click and CancelButton_Click.
  ''' </summary>
  Public Property SelectedCategories() As IList(Of Category)
    Get
      Return SelectedCategoriesList
    End Get

    Set(ByVal value As IList(Of Category))
    End Set
  End Property

  Public Property SelectedDocument() As Document
    Get
      Return SelectedDoc
    End Get

    Set(ByVal value As Document)
    End Set
  End Property

  ''' <summary>
  ''' All document fields start at the active document, so if the combo box is never changed,
  ''' categories are resolved in the active model.
  ''' </summary>
  Public Sub New(ByVal RevitData As ExternalCommandData)
    ' This call is required by the Windows Form Designer.
    revit = RevitData
    Me.InitializeComponent()

    MyApp = revit.Application
    MyUIDoc = MyApp.ActiveUIDocument
    MyDoc = MyApp.ActiveUIDocument.Document
    SelectedDoc = MyApp.ActiveUIDocument.Document
    
    ' Add any initialization after the InitializeComponent() call.

  End Sub

  Private Sub CategorySelector2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    ModelSelectComboBox.Items.Clear()

    ModelSelectComboBox.Items.Add("<Current Model>")
    ' Display names come from GetDocCentralName, which GetDocumentFromDocumentName also uses, so a
    ' chosen entry can be matched back to its document case-insensitively.
    ListOfLinkedDocs = GetLinkedDocuments(MyDoc)
    For Each CurrentDoc As Document In ListOfLinkedDocs
      Dim DocName As String = GetDocCentralName(CurrentDoc)
      ModelSelectComboBox.Items.Add(DocName)
    Next
    Dim i As Integer

    CategoryCheckedListBox.Items.Clear()

    Dim CategoryList As List(Of String) = GetListofCategoriesAndSubcategories()

    CategoryCheckedListBox.Items.AddRange(CategoryList.ToArray)

    ' Pre-checking needs an exact match between the display string and a name collected during the
    ' list build.
    For i = 0 To CategoryCheckedListBox.Items.Count - 1
      If ListOfPreCheckedCategories.Contains(CategoryCheckedListBox.Items.Item(i).ToString) Then
        CategoryCheckedListBox.SetItemChecked(i, True)
      End If
    Next
    CategoryCountLabel.Text = CategoryCheckedListBox.CheckedItems.Count & " Categories Selected"

    Try
      ' A translation failure only shows a message; the form stays usable in its untranslated
      ' state.
      FileRoutines.TranslateThisForm(Me, True)
    Catch ex As Exception
      MsgBox("Unable to load Language Translations: " & ex.Message, , "Language Translation Error")
    End Try

  End Sub

  Private Sub CheckAllButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckAllButton.Click
    Dim i As Integer
    For i = 0 To CategoryCheckedListBox.Items.Count - 1
      CategoryCheckedListBox.SetItemChecked(i, True)
    Next
    CategoryCountLabel.Text = CategoryCheckedListBox.CheckedItems.Count & " Categories Selected"

  End Sub

  Private Sub CheckNoneButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckNoneButton.Click
    Dim i As Integer
    For i = 0 To CategoryCheckedListBox.Items.Count - 1
      CategoryCheckedListBox.SetItemChecked(i, False)
    Next
    CategoryCountLabel.Text = CategoryCheckedListBox.CheckedItems.Count & " Categories Selected"

  End Sub

  ''' <summary>
  ''' Checked names are resolved by GetCategoryFromString in SelectedDoc. Names with no
  ''' match are dropped without notice.
  ''' </summary>
  Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
    Dim OpenCats As Categories = SelectedDoc.Settings.Categories
    For Each SelectedCategoryString As String In CategoryCheckedListBox.CheckedItems
      Dim SelectedCategory As Category = GetCategoryFromString(SelectedCategoryString)
      If Not SelectedCategory Is Nothing Then SelectedCategoriesList.Add(SelectedCategory)
    Next

    Me.Close()
  End Sub

  Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click

    ' Clearing here means a cancelled dialog hands the caller an empty category list.
    SelectedCategoriesList.Clear()
    Me.Close()

  End Sub

  Private Function GetListofCategoriesAndSubcategories() As List(Of String)

    Dim CategoryList As List(Of String) = New List(Of String)
    For Each cat As Category In SelectedDoc.Settings.Categories
      Try
        Dim OpenCat As String = cat.Name
        ' Names containing ".dwg" are skipped in any letter case.
        If OpenCat.ToLower.Contains(".dwg") Then Continue For
        ' Only the first category with a given name is kept, so duplicate names appear once.
        If Not CategoryList.Contains(OpenCat) Then
          ' Only top-level model categories that allow bound parameters are listed; subcategories
          ' are never added here.
          If cat.CategoryType = CategoryType.Model And cat.AllowsBoundParameters Then

            ' The integer id is compared with each BuiltInCategory value; these ten categories are
            ' remembered for pre-checking and are also listed.
            If cat.Id.IntegerValue = BuiltInCategory.OST_DuctCurves Or _
               cat.Id.IntegerValue = BuiltInCategory.OST_DuctFitting Or _
               cat.Id.IntegerValue = BuiltInCategory.OST_FlexDuctCurves Or _
               cat.Id.IntegerValue = BuiltInCategory.OST_FlexPipeCurves Or _
               cat.Id.IntegerValue = BuiltInCategory.OST_PipeCurves Or _
               cat.Id.IntegerValue = BuiltInCategory.OST_PipeFitting Or _
               cat.Id.IntegerValue = BuiltInCategory.OST_Conduit Or _
               cat.Id.IntegerValue = BuiltInCategory.OST_ConduitFitting Or _
               cat.Id.IntegerValue = BuiltInCategory.OST_CableTrayFitting Or _
               cat.Id.IntegerValue = BuiltInCategory.OST_CableTray _
            Then
              ListOfPreCheckedCategories.Add(OpenCat)
            End If
            CategoryList.Add(OpenCat)
          End If
        End If
      Catch ex As Exception
        Dim strMsg As String = ""
      End Try


    Next

    Return CategoryList

  End Function

  ''' <summary>
  ''' Names are looked up in SelectedDoc only.
  ''' Subcategories match as "Parent: Sub". Returns Nothing when no name matches.
  ''' </summary>
  Private Function GetCategoryFromString(ByVal CurrentCategory As String) As Category
    GetCategoryFromString = Nothing

    ' The single-element array makes this loop run once, over SelectedDoc.
    For Each currdoc As Document In New Document() {SelectedDoc}
      For Each cat As Category In currdoc.Settings.Categories
        Try
          If cat.Name = CurrentCategory Then
            GetCategoryFromString = cat
            Exit Function
          End If
          For Each catsub As Category In cat.SubCategories
            Try
              ' For example, a parent "Doors" with subcategory "Frame" matches the string "Doors:
              ' Frame".
              If cat.Name & ": " & catsub.Name = CurrentCategory Then
                GetCategoryFromString = catsub
                Exit Function
              End If
            Catch ex As Exception
              Dim strMsg As String = ""
            End Try
          Next
        Catch ex As Exception
          Dim strMsg As String = ""
        End Try
      Next
    Next

  End Function

  Private Sub ModelSelectComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModelSelectComboBox.SelectedIndexChanged

    ' Text such as "<Current Model>" matches no document name and falls back to MyDoc.
    SelectedDoc = GetDocumentFromDocumentName(ModelSelectComboBox.Text)

    CategoryCheckedListBox.Items.Clear()

    Dim CategoryList As List(Of String) = GetListofCategoriesAndSubcategories()

    CategoryCheckedListBox.Items.AddRange(CategoryList.ToArray)

    ' The rebuilt list has nothing checked, so the label reads 0 until the user checks items.
    CategoryCountLabel.Text = CategoryCheckedListBox.CheckedItems.Count & " Categories Selected"

  End Sub

  Private Function GetLinkedDocuments(ByVal MyCurrentDocument As Document) As DocumentSet

    Dim ListOfLinkedDocs As DocumentSet = New DocumentSet


    Dim FEC As FilteredElementCollector = New FilteredElementCollector(MyCurrentDocument)
    Dim LoadedLinks As IList(Of Element) = FEC.OfCategory(BuiltInCategory.OST_RvtLinks).OfClass(GetType(RevitLinkType)).ToElements

    For Each CurrentElement As Element In LoadedLinks
      Try
        Dim CurrentRvtLink As RevitLinkType = TryCast(CurrentElement, RevitLinkType)
        With CurrentRvtLink
          ' The first open document whose title begins the link name is taken; for example, a link
          ' named "Structure.rvt" matches an open document titled "Structure".
          For Each VDoc As Document In MyApp.Application.Documents
            If CurrentRvtLink.Name.StartsWith(VDoc.Title) Then
              ListOfLinkedDocs.Insert(VDoc)
              Exit For
            End If
          Next
        End With
      Catch ex As Exception

      End Try




    Next

    Return ListOfLinkedDocs

  End Function

  Private Function GetDocCentralName(ByVal CurrentDoc As Document) As String
    ' Prefers the central model path for workshared documents, otherwise the local PathName, and
    ' keeps only the file name; for example, "C:\Proj\Arch.rvt" becomes "Arch.rvt".
    GetDocCentralName = Nothing

    If CurrentDoc.IsWorkshared Then
      If Not CurrentDoc.GetWorksharingCentralModelPath Is Nothing Then
        GetDocCentralName = ModelPathUtils.ConvertModelPathToUserVisiblePath(CurrentDoc.GetWorksharingCentralModelPath)
      End If
    End If
    If GetDocCentralName = Nothing Then GetDocCentralName = CurrentDoc.PathName
    If Not GetDocCentralName = Nothing Then GetDocCentralName = Path.GetFileName(GetDocCentralName)

  End Function

  Private Function GetDocumentFromDocumentName(ByVal DocName As String) As Document

    ' A missing name, or one matching no open document, resolves to the active model.
    If DocName Is Nothing Then Return MyDoc

    Dim CurrentDocSet As DocumentSet = MyApp.Application.Documents

    For Each CurrentDoc As Document In CurrentDocSet

      Dim CurrentDocName As String = GetDocCentralName(CurrentDoc)
      If CurrentDocName.ToLower = DocName.ToLower Then Return CurrentDoc
    Next

    Return MyDoc

  End Function


  ''' <summary>
  ''' Refreshes the count after each mouse release, because checking items does not update the label
  ''' elsewhere.
  ''' </summary>
  Private Sub CategoryCheckedListBox_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CategoryCheckedListBox.MouseUp

    CategoryCountLabel.Text = CategoryCheckedListBox.CheckedItems.Count & " Categories Selected"

  End Sub
End Class
