' Implements a Windows Forms window that lets the user pick a Revit category or subcategory and
' then one of that category's family types. The constructor caches the Revit application and
' document handles and builds the controls. It then fills the category list from every open
' document. Picking an entry runs FilterFamilyTypeList, which turns the entry text back into a
' Category through GetCategoryFromString. It then lists that category's family types from the
' active document only. Both steps depend on the shared "Parent: Sub" naming format.
Imports Autodesk.Revit

Public Class ElementGenerator

   Public Structure LocationInformation
      Property LocationType As String
      Property StartPoint As DB.XYZ
      Property EndPoint As DB.XYZ
      Property CurvePointsString As String
      Property SourceVectorDirection As DB.XYZ
   End Structure

   Public Structure ElementToGenerate
      Property LocationType As String
      Property StartPoint As DB.XYZ
      Property EndPoint As DB.XYZ
      Property CurvePointsString As String
      Property HostingType As String
      Property LevelOffset As Double
      Property RotationVector As DB.XYZ
      Property ParameterToSet As String
      Property ParameterValue As String
   End Structure

   Dim HasCancelled As Boolean = False
   Dim CommandData As UI.ExternalCommandData
   Dim MyDoc As DB.Document
   Dim MyApp As UI.UIApplication
   Dim MyUIDoc As UI.UIDocument
   Dim DoneInitializing As Boolean

   ''' <summary>
   ''' The Revit handles are cached before InitializeComponent. Setting SelectedIndex to 0 raises
   ''' SelectedIndexChanged, so the family type list is filled as soon as the window is built.
   ''' </summary>
   Public Sub New(RevitData As UI.ExternalCommandData)

      CommandData = RevitData
      MyApp = CommandData.Application
      MyUIDoc = MyApp.ActiveUIDocument
      MyDoc = MyApp.ActiveUIDocument.Document
      DoneInitializing = False

      InitializeComponent()

      DoneInitializing = True

      Dim AllCats = New List(Of String)

      AllCats = GetListofCategoriesAndSubcategories()
      CategoriesComboBox.Items.Clear()
      CategoriesComboBox.Items.AddRange(AllCats.ToArray)
      If CategoriesComboBox.Items.Count > 0 Then CategoriesComboBox.SelectedIndex = 0

   End Sub


   ''' <summary>
   ''' Gathers names from all open documents, not just the active one. Subcategories are stored as
   ''' "Parent: Sub", and exact-string checks drop duplicates across documents. A category or
   ''' subcategory whose reading throws is skipped silently.
   ''' </summary>
   Private Function GetListofCategoriesAndSubcategories() As List(Of String)
      Dim AllCategories As New List(Of String)

      For Each ThisDoc As DB.Document In MyApp.Application.Documents
         For Each ThisCategory As DB.Category In ThisDoc.Settings.Categories
            Try
               Dim CatName As String = ThisCategory.Name
               ' The check ignores case. Continue For moves to the next category, so a skipped
               ' category's subcategories are never added either.
               If CatName.ToLower.Contains(".dwg") Then Continue For

               If Not AllCategories.Contains(CatName) Then
                  AllCategories.Add(CatName)
               End If
               'Also add the subcategories
               For Each SubCat As DB.Category In ThisCategory.SubCategories
                  Try
                     If Not AllCategories.Contains(CatName & ": " & SubCat.Name) Then
                        AllCategories.Add(CatName & ": " & SubCat.Name)
                     End If
                  Catch ex As Exception
                     Dim myempty_subcat As String = ""
                  End Try
               Next
            Catch ex As Exception
               Dim myempty_cat As String = ""
            End Try
         Next
      Next

      Return AllCategories

   End Function

   Private Sub ElementGenerator_Load(sender As Object, e As EventArgs) Handles MyBase.Load

   End Sub

   Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click


   End Sub

   Private Sub CategoriesComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CategoriesComboBox.SelectedIndexChanged
      FilterFamilyTypeList()
   End Sub

   ''' <summary>
   ''' Collects ElementType instances whose category matches the selection. Only FamilySymbol
   ''' instances are listed, as "[Family]Type". If the text matches no category, CurrentCategory is
   ''' Nothing, and the resulting exception shows the message and leaves the list empty.
   ''' </summary>
   Private Sub FilterFamilyTypeList()

      FamilyTypeComboBox.Items.Clear()

      Dim CurrentCategory = GetCategoryFromString(CategoriesComboBox.Text)
      Dim FilteredFamilies As ICollection(Of DB.Element)
      Dim FamilyNames() As String
      Dim Ct As Integer
      Try
         Dim FEC = New DB.FilteredElementCollector(MyDoc)
         Dim ecf = New DB.ElementCategoryFilter(CurrentCategory.Id)
         Dim ecft = New DB.ElementClassFilter(GetType(DB.ElementType))
         Dim lgf = New DB.LogicalAndFilter(ecf, ecft)

         FilteredFamilies = FEC.WherePasses(lgf).ToElements
      Catch ex As Exception
         MsgBox("Unable to filter selected category.")
         FamilyTypeComboBox.Text = ""
         Exit Sub
      End Try

      Ct = 0
      For Each Fam In FilteredFamilies
         Dim AFamily As DB.FamilySymbol = TryCast(Fam, DB.FamilySymbol)
         If AFamily Is Nothing Then Continue For
         ' The array grows by one slot per match. It stays Nothing when nothing matched, which the
         ' check below relies on.
         ReDim Preserve FamilyNames(Ct)
         FamilyNames(Ct) = "[" & AFamily.Family.Name & "]" & AFamily.Name
         Ct += 1
      Next

      If FamilyNames Is Nothing Then
         FamilyTypeComboBox.Text = ""
      Else
         FamilyTypeComboBox.Items.AddRange(FamilyNames)
         FamilyTypeComboBox.SelectedIndex = 0
      End If
   End Sub

   ''' <summary>
   ''' Searches documents in collection order and returns the first match. A category's own name is
   ''' tested before its subcategories. For example, "Doors: Panel" resolves to the Panel
   ''' subcategory of Doors. Returns Nothing when no name matches.
   ''' </summary>
   Private Function GetCategoryFromString(CurrentCategory As String) As DB.Category
      Dim Result As DB.Category = Nothing

      For Each ThisDoc As DB.Document In MyApp.Application.Documents
         For Each ThisCategory As DB.Category In ThisDoc.Settings.Categories
            Try
               'Is it a categoryname or subcategory name?
               If ThisCategory.Name = CurrentCategory Then
                  Result = ThisCategory
                  Return Result
               Else
                  For Each SubCat As DB.Category In ThisCategory.SubCategories
                     Try
                        ' This must build the same "Parent: Sub" string as
                        ' GetListofCategoriesAndSubcategories, or subcategory entries will never
                        ' resolve.
                        If ThisCategory.Name & ": " & SubCat.Name = CurrentCategory Then
                           Result = SubCat
                           Return Result
                        End If
                     Catch ex As Exception
                        Dim myempty_subcat As String = ""
                     End Try
                  Next
               End If
            Catch ex As Exception
               Dim myempty_cat As String = ""
            End Try
         Next
      Next
      Return Result
   End Function


End Class
