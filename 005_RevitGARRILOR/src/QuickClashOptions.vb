' A Windows Forms dialog for Revit finds geometric clashes between model elements of chosen
' categories, in the current view or in chosen sheets and views, searching the host document and
' its linked documents. The category list comes from a settings ini file or from a built-in list
' of category IDs. The run button turns the checked categories into MyMultiCategoryFilter and
' fills ListOfDocsToClash. It then opens one transaction and calls
' ClashViewAndActivateTempViewTemplate for each view, which paints clashing faces through a
' SpatialFieldManager and adds one ClashTypesPerView record per hit to ListOfAllClashTypesPerView.
' GenerateHTMLFromCurrentClashes groups those records into the HTML that
' DisplayClashDetailedReport shows. The cancel button sets HasCancelled, which the long loops poll
' because DoEvents lets the click through, and the clear buttons remove the painted results and
' temporary view properties.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Analysis
Public Class QuickClashOptions
    ''' <summary>
    ''' Constructor used with a UIApplication and a message string. It builds the category checklist
    ''' itself, the same way the Load handler does, so the list is ready before the form is shown.
    ''' </summary>
    Public Sub New(ByVal uiapp As Autodesk.Revit.UI.UIApplication, ByVal messageString As String)
        InitializeComponent()

        ' Unless the user's domain matches the fixed name or the message string contains the
        ' expected marker, an error box is shown and the constructor returns at once. MyApp, MyDoc
        ' and MyUIDoc then stay unset and FinishedInitializing stays False.
        If System.Environment.UserDomainName.ToUpper <> "TT" Then
            If Not (messageString.Contains("RFProjects")) Then
                MsgBox("Unable to initialize form.", , "ERROR CODE: ID-10-T")
                Exit Sub
            End If
        End If

        ' MyDoc is always the document of the active UI document. Every collector, transaction and
        ' selection in the form works against it, and linked documents are reached only through
        ' it.
        MyApp = uiapp
        MyUIDoc = MyApp.ActiveUIDocument
        MyDoc = MyApp.ActiveUIDocument.Document

        ' Built-in default category IDs. GetListofCategoriesAndSubcategories falls back to this
        ' list when the ini file yields no usable IDs. Several of the same IDs also appear in the
        ' paired exclusions inside ClashViewAndActivateTempViewTemplate.
        ListOfOriginalCategoryIDs.Add(-2008000)
        ListOfOriginalCategoryIDs.Add(-2008010)
        ListOfOriginalCategoryIDs.Add(-2008020)
        ListOfOriginalCategoryIDs.Add(-2008050)
        ListOfOriginalCategoryIDs.Add(-2008044)
        ListOfOriginalCategoryIDs.Add(-2008049)
        ListOfOriginalCategoryIDs.Add(-2008132)
        ListOfOriginalCategoryIDs.Add(-2008128)
        ListOfOriginalCategoryIDs.Add(-2008126)
        ListOfOriginalCategoryIDs.Add(-2008013)
        ListOfOriginalCategoryIDs.Add(-2001040)
        ListOfOriginalCategoryIDs.Add(-2001043)
        ListOfOriginalCategoryIDs.Add(-2001120)
        ListOfOriginalCategoryIDs.Add(-2001140)
        ListOfOriginalCategoryIDs.Add(-2001046)
        ListOfOriginalCategoryIDs.Add(-2008193)
        ListOfOriginalCategoryIDs.Add(-2008208)
        ListOfOriginalCategoryIDs.Add(-2001350)
        ListOfOriginalCategoryIDs.Add(-2001330)
        ListOfOriginalCategoryIDs.Add(-2001300)
        ListOfOriginalCategoryIDs.Add(-2001320)
        ListOfOriginalCategoryIDs.Add(-2001336)
        ListOfOriginalCategoryIDs.Add(-2008130)

        ' Both lists are cleared first because GetListofCategoriesAndSubcategories appends to
        ' ListOfPreCheckedCategories as a side effect, and the loop below reads that list to
        ' decide what to check.
        CategoryCheckedListBox.Items.Clear()
        ListOfPreCheckedCategories.Clear()

        Dim ListOfCategories As List(Of String) = GetListofCategoriesAndSubcategories()

        CategoryCheckedListBox.Items.AddRange(ListOfCategories.ToArray)

        ' The list box holds category names as strings, so pre-checking is done by name. Any item
        ' whose text is in ListOfPreCheckedCategories is checked.
        For i As Integer = 0 To CategoryCheckedListBox.Items.Count - 1
            If ListOfPreCheckedCategories.Contains(CategoryCheckedListBox.Items.Item(i).ToString) Then
                CategoryCheckedListBox.SetItemChecked(i, True)
            End If
        Next

        ' Setting this flag last keeps the radio button and checkbox handlers from reacting to
        ' changes made while the controls are still being filled.
        FinishedInitializing = True
    End Sub
    ''' <summary>
    ''' Constructor used with ExternalCommandData. It only captures the Revit handles, and the Load
    ''' handler builds the category and sheet/view lists.
    ''' </summary>
    Public Sub New(ByVal revit As Autodesk.Revit.UI.ExternalCommandData)
        RevitData = revit
        InitializeComponent()
        MyApp = RevitData.Application
        MyUIDoc = MyApp.ActiveUIDocument
        MyDoc = MyApp.ActiveUIDocument.Document
        FinishedInitializing = True
    End Sub
    ''' <summary>
    ''' Passed to ReportViewer when the report is opened. It is assigned only by the
    ''' ExternalCommandData constructor.
    ''' </summary>
    Private RevitData As ExternalCommandData
    ''' <summary>
    ''' Guards the CheckedChanged handlers and RefreshSheetAndViewList. While it is False they do
    ''' nothing, so events raised during setup have no effect.
    ''' </summary>
    Private FinishedInitializing As Boolean = False
    Private MyApp As UIApplication
    Private MyDoc As Document
    Private MyUIDoc As UIDocument
    ''' <summary>
    ''' Filled from ParamXfmrFunctions.GetLinkedDocuments on each run and copied into
    ''' ListOfDocsToClash.
    ''' </summary>
    Private ListOfLinkedDocs As New DocumentSet
    ''' <summary>
    ''' Set by ExcelCancelButton and polled by the view, viewport and element loops. It is reset to
    ''' False at the start of each run.
    ''' </summary>
    Private HasCancelled As Boolean
    ''' <summary>
    ''' Names of the categories to pre-check. GetListofCategoriesAndSubcategories fills it, and the
    ''' callers then check the matching items.
    ''' </summary>
    Private ListOfPreCheckedCategories As New List(Of String)
    ''' <summary>
    ''' Default category IDs, appended in both the constructor and Load. The list is only tested
    ''' with Contains, so repeated IDs do not change which categories are pre-checked.
    ''' </summary>
    Private ListOfOriginalCategoryIDs As New List(Of Integer)
    ''' <summary>
    ''' View templates found in Load, in the same order as the combo box entries after its leading
    ''' blank. ClashViewAndActivateTempViewTemplate matches the combo text against their names.
    ''' </summary>
    Private CurrentListOfViewTemplates As New List(Of Autodesk.Revit.DB.View)
    ''' <summary>
    ''' One entry per recorded clash across the whole run. It is cleared at the start of each run
    ''' and read by GenerateHTMLFromCurrentClashes.
    ''' </summary>
    Private ListOfAllClashTypesPerView As New List(Of ClashTypesPerView)
    ''' <summary>
    ''' Category IDs of the checked categories, rebuilt on every run and used to build
    ''' MyMultiCategoryFilter.
    ''' </summary>
    Private SelectedCategoryIDS As New List(Of ElementId)
    ''' <summary>
    ''' Helper object that supplies the linked documents and each link's transform.
    ''' </summary>
    Private ParamXfmrFunctions As New ParameterXfmrForm(RevitData)
    ''' <summary>
    ''' Host document plus every linked document, with the host added last. Each clashing solid is
    ''' searched against every document in this list.
    ''' </summary>
    Public ListOfDocsToClash As New List(Of Document)
    ''' <summary>
    ''' Filter built from the checked categories. It limits both the elements taken from a view and
    ''' the elements they can clash with.
    ''' </summary>
    Public MyMultiCategoryFilter As ElementMulticategoryFilter
    ''' <summary>
    ''' Count of sheets added to ListOfSheetsToPrint. It sets the text of the report's print button.
    ''' </summary>
    Private NumberOfSheetsInReport As Integer = 0
    ''' <summary>
    ''' One record per clash hit. Each of the two elements goes into either the host lists or the
    ''' linked lists, depending on whether its document path equals the host's, and the creator name
    ''' goes into the matching user list.
    ''' </summary>
    Public Structure ClashTypesPerView
        Public ViewName As String
        Public ClashType As String
        Public InvolvedElementIDs As List(Of ElementId)
        Public InvolvedLinkedElementIDs As List(Of ElementId)
        Public InvolvedUserIDs As List(Of String)
        Public InvolvedLinkedUserIDs As List(Of String)
    End Structure
    ''' <summary>
    ''' Pending relabel for a sheet/view list item. The item index and its new text are stored so
    ''' the change can be made after the CheckedItems loop has finished.
    ''' </summary>
    Public Structure ChecklistNewName
        Public Index As Integer
        Public Name As String
    End Structure
    ''' <summary>
    ''' Sheet IDs handed to the report so its print button can print the sheets that had clashes.
    ''' </summary>
    Private ListOfSheetsToPrint As New List(Of ElementId)
    ''' <summary>
    ''' Runs when the form loads. It fills the category list, checks every sheet/view entry, and
    ''' loads the view templates into the combo box.
    ''' </summary>
    Private Sub QuickClashOptions_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        ' The same default IDs are appended again here. For a form made by the first constructor
        ' the list then holds each ID twice, which Contains ignores.
        ListOfOriginalCategoryIDs.Add(-2008000)
        ListOfOriginalCategoryIDs.Add(-2008010)
        ListOfOriginalCategoryIDs.Add(-2008020)
        ListOfOriginalCategoryIDs.Add(-2008050)
        ListOfOriginalCategoryIDs.Add(-2008044)
        ListOfOriginalCategoryIDs.Add(-2008049)
        ListOfOriginalCategoryIDs.Add(-2008132)
        ListOfOriginalCategoryIDs.Add(-2008128)
        ListOfOriginalCategoryIDs.Add(-2008126)
        ListOfOriginalCategoryIDs.Add(-2008013)
        ListOfOriginalCategoryIDs.Add(-2001040)
        ListOfOriginalCategoryIDs.Add(-2001043)
        ListOfOriginalCategoryIDs.Add(-2001120)
        ListOfOriginalCategoryIDs.Add(-2001140)
        ListOfOriginalCategoryIDs.Add(-2001046)
        ListOfOriginalCategoryIDs.Add(-2008193)
        ListOfOriginalCategoryIDs.Add(-2008208)
        ListOfOriginalCategoryIDs.Add(-2001350)
        ListOfOriginalCategoryIDs.Add(-2001330)
        ListOfOriginalCategoryIDs.Add(-2001300)
        ListOfOriginalCategoryIDs.Add(-2001320)
        ListOfOriginalCategoryIDs.Add(-2001336)
        ListOfOriginalCategoryIDs.Add(-2008130)

        CategoryCheckedListBox.Items.Clear()
        ListOfPreCheckedCategories.Clear()

        Dim ListOfCategories As List(Of String) = GetListofCategoriesAndSubcategories()

        CategoryCheckedListBox.Items.AddRange(ListOfCategories.ToArray)

        Dim i As Integer
        For i = 0 To CategoryCheckedListBox.Items.Count - 1
            If ListOfPreCheckedCategories.Contains(CategoryCheckedListBox.Items.Item(i).ToString) Then
                CategoryCheckedListBox.SetItemChecked(i, True)
            End If
        Next

        ' Shows the count once, after the pre-checks. The ItemCheck handler keeps it current from
        ' then on.
        CategoryCountLabel.Text = CategoryCheckedListBox.CheckedItems.Count & " Categories Selected"

        ' RefreshSheetAndViewList does nothing unless FinishedInitializing is True, and both
        ' constructors set it before Load runs.
        RefreshSheetAndViewList()

        Dim z As Integer
        ' Every listed sheet and view starts checked, so the selected-views mode covers the whole
        ' list unless the user unchecks items.
        For z = 0 To SheetsViewsCheckedListBox.Items.Count - 1
            SheetsViewsCheckedListBox.SetItemChecked(z, True)
        Next

        ViewCountLabel.Text = SheetsViewsCheckedListBox.CheckedItems.Count & " Items Selected"

        ' Rebuilds the template list and the combo box together. Both start from empty, so entry
        ' k+1 of the combo box matches entry k of CurrentListOfViewTemplates.
        CurrentListOfViewTemplates.Clear()
        ViewTemplateComboBox.Items.Clear()
        ' The leading blank entry lets the user choose no template.
        ViewTemplateComboBox.Items.Add("")
        Dim ViewCollector = New FilteredElementCollector(MyDoc)
        Dim ViewFilter = New ElementCategoryFilter(BuiltInCategory.OST_Views)
        'At this point 'ViewCollector' just collects all Views
        'apply the Filter to it
        Dim ProcessList = ViewCollector.WherePasses(ViewFilter).ToElements

        For Each ViewElement As Element In ProcessList
            ' Only views whose IsTemplate is True are listed. Ordinary views that pass the
            ' category filter are skipped.
            If TypeOf ViewElement Is Autodesk.Revit.DB.View Then
                Dim CurrentView As View = TryCast(ViewElement, Autodesk.Revit.DB.View)
                If CurrentView.IsTemplate = True Then
                    CurrentListOfViewTemplates.Add(CurrentView)
                    ViewTemplateComboBox.Items.Add(CurrentView.Name)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns the names of top-level model categories of the host document that allow bound
    ''' parameters, and skips any name containing ".dwg". Subcategories are never added, whatever
    ''' the name says. As side effects it fills ListOfPreCheckedCategories and may set the template
    ''' checkbox and combo text from the ini file.
    ''' </summary>
    Private Function GetListofCategoriesAndSubcategories() As List(Of String)
        Dim ListOfCategories As New List(Of String)
        Dim ListOfCategoriesIDs As New List(Of Integer)
        Dim DocumentsFolder As String = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Dim RFSettingsFolder As String = DocumentsFolder & "\BradeRia Files\"
        Dim SettingsFile As String = RFSettingsFolder & "RFSettings.ini"
        ' With no settings file, both the ID list and the template controls keep their current
        ' state, and the built-in defaults are used below.
        If System.IO.File.Exists(SettingsFile) = True Then
            Dim ReadCategories As String = FileRoutines.ReadValueFromIni("DefaultClashCategoryIDs", SettingsFile)
            ' The stored value is a comma list of integers. For "-2008000,,abc", the empty part is
            ' skipped and "abc" fails CInt inside the Try, so only -2008000 is kept.
            Dim AllCategoryIDs() As String = ReadCategories.Split(","c)
            For Each CategoryString As String In AllCategoryIDs
                Try
                    If CategoryString <> "" Then
                        Dim CategoryInt As Integer = CInt(CategoryString)
                        ListOfCategoriesIDs.Add(CategoryInt)
                    End If
                Catch ex As Exception
                    Dim happened As String = ""
                End Try
            Next

            Dim ReadTemplate As String = FileRoutines.ReadValueFromIni("DefaultClashViewTemplate", SettingsFile)
            ' A missing key leaves the template controls unchanged. An empty value turns the
            ' temporary template off, and any other value turns it on with that name in the combo
            ' box.
            If ReadTemplate IsNot Nothing Then
                If ReadTemplate = "" Then
                    TemporaryViewTemplateCheckBox.Checked = False
                    ViewTemplateComboBox.Text = ""
                Else
                    TemporaryViewTemplateCheckBox.Checked = True
                    ViewTemplateComboBox.Text = ReadTemplate
                End If
            End If
        End If
        ' When nothing usable came from the file, for example after RestoreDefaultsButton writes
        ' an empty value, the built-in ID list decides which categories are pre-checked.
        If ListOfCategoriesIDs.Count = 0 Then
            For Each CategoryInt As Integer In ListOfOriginalCategoryIDs
                ListOfCategoriesIDs.Add(CategoryInt)
            Next
        End If

        ' Walks the host document's categories only, so categories that exist only in linked
        ' documents are not offered.
        For Each Category As Category In MyDoc.Settings.Categories
            Try
                Dim SingleCategory As String = Category.Name
                If SingleCategory.ToLower.Contains(".dwg") = True Then
                    Continue For
                End If

                ' Skips a name already added, so each category name appears once even if two
                ' categories share it.
                If ListOfCategories.Contains(SingleCategory) = False Then
                    If Category.CategoryType = CategoryType.Model And Category.AllowsBoundParameters = True Then
                        ' Categories are pre-checked by integer ID, but they are stored and later
                        ' looked up by name.
                        If ListOfCategoriesIDs.Contains(Category.Id.IntegerValue) Then
                            ListOfPreCheckedCategories.Add(SingleCategory)
                        End If
                        ListOfCategories.Add(SingleCategory)
                    End If
                End If

            Catch ex As Exception
                Dim happened As String = ""
            End Try
        Next

        Return ListOfCategories
    End Function
    ''' <summary>
    ''' Turns a list box label back into a Category. It searches the categories of every open
    ''' document in turn and returns the first whose name matches. A label of the form "Parent: Sub"
    ''' matches a subcategory. It returns Nothing when no document has a match.
    ''' </summary>
    Public Function GetCategoryFromString(ByVal CurrentCategory As String) As Category
        Dim ReturnCategory As Category = Nothing
        For Each CurrentDoc As Document In MyApp.Application.Documents
            For Each Category As Category In CurrentDoc.Settings.Categories
                Try
                    If Category.Name = CurrentCategory Then
                        ReturnCategory = Category
                        ' The first open document containing the name wins. If two documents both
                        ' define it, the returned Category belongs to whichever comes first in the
                        ' application's document list.
                        Return ReturnCategory
                    End If
                    For Each SubCategory As Category In Category.SubCategories
                        Try
                            If Category.Name & ": " & SubCategory.Name = CurrentCategory Then
                                ReturnCategory = SubCategory
                                Return ReturnCategory
                            End If
                        Catch ex As Exception
                            Dim happened As String = ""
                        End Try
                    Next
                Catch ex As Exception
                    Dim happened As String = ""
                End Try
            Next
        Next
        Return ReturnCategory
    End Function
    ''' <summary>
    ''' Runs a clash pass over either the active view or the checked sheets and views. It records
    ''' the results and relabels the list entries that had clashes, and it shows the report once the
    ''' transaction has committed.
    ''' </summary>
    Private Sub RunQuickClashButton_Click(sender As System.Object, e As System.EventArgs) Handles RunQuickClashButton.Click
        ' Starts at "-1". It changes only when some view is actually clashed, and the report opens
        ' at the end only when it has changed.
        Dim ReturnString As String = "-1"

        ' Results from the previous run are discarded, so the report and the print list always
        ' describe the latest run.
        ListOfAllClashTypesPerView.Clear()
        ViewClashReportLinkLabel.Visible = False
        NumberOfSheetsInReport = 0
        ListOfSheetsToPrint.Clear()

        ProgressBar1.Visible = True
        ExcelCancelButton.Visible = True
        HasCancelled = False

        ' Checked labels are turned back into Category objects. A label that no open document can
        ' resolve is dropped without notice.
        Dim ChosenListOfCategories As IList(Of Category) = New List(Of Category)
        For Each CurrentCategory As String In Me.CategoryCheckedListBox.CheckedItems
            Dim DBCategory As Category = GetCategoryFromString(CurrentCategory)
            If DBCategory IsNot Nothing Then
                ChosenListOfCategories.Add(DBCategory)
            End If
        Next

        SelectedCategoryIDS.Clear()
        For Each Category As Category In ChosenListOfCategories
            SelectedCategoryIDS.Add(Category.Id)
        Next

        ' With no resolvable category there is nothing to filter on, so the method returns before
        ' any transaction is opened.
        If SelectedCategoryIDS.Count = 0 Then
            MsgBox("Select one or more categories to clash against.", , "No Categories Selected")
            Exit Sub
        End If

        MyMultiCategoryFilter = New ElementMulticategoryFilter(SelectedCategoryIDS)

        ' These elements are sheets, whatever the variable name says. The selected-views branch
        ' matches sheet labels against this list.
        Dim ModelCollector = New FilteredElementCollector(MyDoc)
        Dim ModelFilter = New ElementCategoryFilter(BuiltInCategory.OST_Sheets)

        Dim GenericModels = ModelCollector.WherePasses(ModelFilter). _
            WhereElementIsNotElementType.ToElements

        ' All non-type view elements are collected here. View labels in the list box are matched
        ' against their Name.
        Dim ViewsCollector = New FilteredElementCollector(MyDoc)
        Dim ViewsFilter = New ElementCategoryFilter(BuiltInCategory.OST_Views)

        Dim ListOfViews = ViewsCollector.WherePasses(ViewsFilter). _
                             WhereElementIsNotElementType.ToElements

        ' The host is appended after the linked documents, so for each element the links are
        ' searched first and the host last.
        ListOfLinkedDocs = ParamXfmrFunctions.GetLinkedDocuments(MyDoc)
        ListOfDocsToClash.Clear()
        For Each DocLink As Document In ListOfLinkedDocs
            ListOfDocsToClash.Add(DocLink)
        Next
        ListOfDocsToClash.Add(MyDoc)

        ' One transaction covers every view, so the whole run commits as a single undo step.
        ' An exception on the way rolls it back before it is passed on, so no transaction is
        ' left open.
        Dim TransactionMP As New Transaction(MyDoc, "Show Clashes In View")
        TransactionMP.Start()

        Try
        ' In current-view mode the active view is used. When it is a sheet, each placed view is
        ' clashed; otherwise the view itself is clashed.
        If CurrentViewRadioButton.Checked Then
            Dim ViewFound As View = MyDoc.ActiveView
            Dim CheckSheet As ViewSheet = TryCast(ViewFound, ViewSheet)
            If CheckSheet IsNot Nothing Then
                ' The active sheet is queued for printing and counted even if none of its
                ' viewports has a clash.
                ListOfSheetsToPrint.Add(CheckSheet.Id)
                NumberOfSheetsInReport = NumberOfSheetsInReport + 1
                Dim ViewportCount As Integer = 0
                Dim AddToTotalCount As Integer = 0
                ' Each viewport on the sheet is resolved to the view it shows, and that view is
                ' clashed on its own.
                Dim NumberOfSheetElements As ICollection(Of ElementId) = CheckSheet.GetAllViewports
                Dim ViewportIDCount As Integer = 0
                For Each viewportID In NumberOfSheetElements
                    ' Cancelling stops the viewport loop; the transaction still commits the views
                    ' already processed.
                    If HasCancelled = True Then
                        Exit For
                    End If
                    ViewportIDCount = ViewportIDCount + 1
                    Dim Viewport As Viewport = CType(MyDoc.GetElement(viewportID), Viewport)
                    Dim ViewportViewId As ElementId = Viewport.ViewId
                    Dim ViewportView As View = CType(MyDoc.GetElement(ViewportViewId), View)
                    If ViewportView IsNot Nothing Then
                        ViewportCount = ViewportCount + 1
                        ProgressLabel.Text = "Processing Viewport " & ViewportIDCount & " of " & NumberOfSheetElements.Count & "..."
                        ProgressLabel.Visible = True
                        ReturnString = ClashViewAndActivateTempViewTemplate(ViewportView)
                        If ReturnString <> "-1" Then
                            Dim IntAmount As Integer = 0
                            Try
                                ' The returned string is a clash count. Parsing it inside a Try
                                ' means a value that is not a number is simply left out of
                                ' AddToTotalCount.
                                IntAmount = CType(ReturnString, Integer)
                                AddToTotalCount = AddToTotalCount + IntAmount
                            Catch ex As Exception
                                Dim wrong As String = ""
                            End Try
                        Else
                            Exit For
                        End If
                    End If
                Next
                ProgressLabel.Visible = False
            Else
                ProgressLabel.Text = "Processing view..."
                ProgressLabel.Visible = True
                ReturnString = ClashViewAndActivateTempViewTemplate(ViewFound)
                ProgressLabel.Visible = False
            End If
        ElseIf SelectedViewsRadioButton.Checked Then
            'Show Clashing View
            Dim SheetsAndViewsWithClashes As New List(Of ChecklistNewName)
            If SheetsViewsCheckedListBox.CheckedItems.Count = 0 Then
                MsgBox("Please select sheets or views from the list.", , "No Views Selected")
            Else
                Dim i As Integer = 0
                Dim TotalSatisfiedClashes As Integer = 0
                ' Each checked label is handled in turn, and its text shows whether it names a
                ' sheet or a view.
                For Each CurrentDetail As String In SheetsViewsCheckedListBox.CheckedItems
                    Dim CurrentDetailRefined As String
                    ' Removes the clash count left by an earlier run. "View: Level 1 (Clashes: 3)"
                    ' becomes "View: Level 1", so the name comparisons below still match.
                    If CurrentDetail.Contains(" (Clashes:") = True Then
                        CurrentDetailRefined = CurrentDetail.Substring(0, CurrentDetail.IndexOf(" (Clashes:"))
                    Else
                        CurrentDetailRefined = CurrentDetail
                    End If

                    If HasCancelled = True Then
                        Exit For
                    End If
                    i = i + 1
                    ProgressLabel.Text = "Processing item " & i & " of " & SheetsViewsCheckedListBox.CheckedItems.Count & "..."
                    ProgressLabel.Visible = True

                    Try
                        If CurrentDetail.StartsWith("Sheet: ") = True Then
                            ' Substring(7) removes the seven-character "Sheet: " prefix, which
                            ' leaves "number: name" as RefreshSheetAndViewList builds it.
                            Dim CurrentSheet As String = CurrentDetailRefined.Substring(7)
                            'Sheets
                            For Each Sheet As ViewSheet In GenericModels
                                If HasCancelled = True Then
                                    Exit For
                                End If
                                Dim CurrentSheetString As String = Sheet.SheetNumber & ": " & Sheet.Name

                                ' A sheet is found by comparing its "number: name" text with the
                                ' label. Only the first match is processed because of the Exit For
                                ' below.
                                If CurrentSheetString = CurrentSheet Then
                                    Dim CurrentDetailTotalSatisfiedClashes As Integer = 0
                                    Dim NumberOfSheetElements As ICollection(Of ElementId) = Sheet.GetAllViewports
                                    Dim ViewportIDCount As Integer = 0
                                    For Each viewportID In NumberOfSheetElements
                                        If HasCancelled = True Then
                                            Exit For
                                        End If
                                        ViewportIDCount = ViewportIDCount + 1
                                        Dim Viewport As Viewport = CType(MyDoc.GetElement(viewportID), Viewport)
                                        Dim ViewportViewId As ElementId = Viewport.ViewId
                                        Dim ViewportView As View = CType(MyDoc.GetElement(ViewportViewId), View)
                                        If ViewportView IsNot Nothing Then
                                            ReturnString = ClashViewAndActivateTempViewTemplate(ViewportView)
                                            If ReturnString <> "-1" Then
                                                Dim IntAmount As Integer = 0
                                                Try
                                                    IntAmount = CType(ReturnString, Integer)
                                                    TotalSatisfiedClashes = TotalSatisfiedClashes + IntAmount
                                                    CurrentDetailTotalSatisfiedClashes = CurrentDetailTotalSatisfiedClashes + IntAmount
                                                Catch ex As Exception
                                                    Dim wrong As String = ""
                                                End Try
                                            Else
                                                Exit For
                                            End If
                                        End If
                                    Next
                                    ' A sheet is queued for printing and relabelled only when its
                                    ' viewports produced at least one clash in total.
                                    If CurrentDetailTotalSatisfiedClashes > 0 Then
                                        ListOfSheetsToPrint.Add(Sheet.Id)
                                        NumberOfSheetsInReport = NumberOfSheetsInReport + 1
                                        Dim NewName As New ChecklistNewName
                                        ' IndexOf uses the unrefined label as it appears in Items,
                                        ' so an entry that still has an old count suffix is found
                                        ' and replaced.
                                        NewName.Index = SheetsViewsCheckedListBox.Items.IndexOf(CurrentDetail)
                                        ' For example, a sheet labelled "Sheet: A101: Plan" whose
                                        ' viewports yield 2 and 3 clashes is renamed "Sheet: A101:
                                        ' Plan (Clashes: 5)".
                                        NewName.Name = CurrentDetailRefined & " (Clashes: " & CurrentDetailTotalSatisfiedClashes & ")"
                                        SheetsAndViewsWithClashes.Add(NewName)
                                    End If
                                    Exit For
                                End If
                            Next
                        ElseIf CurrentDetail.StartsWith("View: ") = True Then
                            ' Substring(6) removes the six-character "View: " prefix.
                            Dim CurrentView As String = CurrentDetailRefined.Substring(6)
                            For Each View As View In ListOfViews

                                If HasCancelled = True Then
                                    Exit For
                                End If


                                Dim CurrentViewString As String = View.Name

                                ' Views are matched by name only. When several views share a name,
                                ' only the first one collected is clashed.
                                If CurrentViewString = CurrentView Then
                                    ReturnString = ClashViewAndActivateTempViewTemplate(View)
                                    Dim AddToTotalCount As Integer = 0
                                    Try
                                        AddToTotalCount = CType(ReturnString, Integer)
                                        TotalSatisfiedClashes = TotalSatisfiedClashes + AddToTotalCount
                                        If AddToTotalCount > 0 Then
                                            Dim NewName As New ChecklistNewName
                                            NewName.Index = SheetsViewsCheckedListBox.Items.IndexOf(CurrentDetail)
                                            NewName.Name = CurrentDetailRefined & " (Clashes: " & AddToTotalCount & ")"
                                            SheetsAndViewsWithClashes.Add(NewName)
                                        End If
                                    Catch ex As Exception
                                        Dim wrong As String = ""
                                    End Try
                                    Exit For
                                End If
                            Next
                        End If
                    Catch ex As Exception
                        Dim wrong As String = ""
                    End Try
                Next

                ' Relabels are applied after the loop. Changing Items while CheckedItems is being
                ' enumerated would throw.
                For Each CheckListItem In SheetsAndViewsWithClashes
                    SheetsViewsCheckedListBox.Items.Item(CheckListItem.Index) = CheckListItem.Name
                Next

                ' The flag is reset and the user told. Processing stopped early, but what ran is
                ' still committed below.
                If HasCancelled = True Then
                    HasCancelled = False
                    MsgBox("User Cancelled.", , "User Cancelled")
                End If
                ProgressBar1.Visible = False
                ExcelCancelButton.Visible = False
                ProgressLabel.Visible = False
            End If
        End If
        Catch
            TransactionMP.RollBack()
            TransactionMP.Dispose()
            Throw
        End Try
        ' A single commit makes the whole run one undo step, including the spatial field managers,
        ' the display style and the temporary view properties.
        TransactionMP.Commit()
        ProgressBar1.Visible = False
        ExcelCancelButton.Visible = False
        ViewClashReportLinkLabel.Visible = True
        ' The report opens automatically only if at least one view was clashed. The link label
        ' stays visible for later viewing either way.
        If ReturnString <> "-1" Then
            DisplayClashDetailedReport()
        End If
    End Sub
    ''' <summary>
    ''' Clashes one view. It takes every model element of the chosen categories visible in the view,
    ''' gets its first usable solid, and searches each document in ListOfDocsToClash for elements of
    ''' those categories that intersect it. It records a ClashTypesPerView for each hit, paints the
    ''' host solids and the hit solids with analysis-visualization values, applies the optional
    ''' temporary template, and selects the host elements involved. It returns the hit count as
    ''' text, or "0" when no host element was gathered.
    ''' </summary>
    Public Function ClashViewAndActivateTempViewTemplate(ByVal ViewToClash As View) As String
        Dim ReturnString As String = ""
        Dim ClashCount As Integer = 0

        'collect every element in the view that matches the criteria
        Dim ElementCollector = New FilteredElementCollector(MyDoc, ViewToClash.Id)
        Dim ListOfPhaseElements As ICollection(Of Element) =
                ElementCollector.WhereElementIsViewIndependent(). _
                WhereElementIsNotElementType. _
                    WherePasses(MyMultiCategoryFilter).ToElements

        ' The bar runs from 0 to the number of candidate elements and advances once per element.
        ProgressBar1.Maximum = ListOfPhaseElements.Count
        ProgressBar1.Value = 0
        Dim ProgressInt As Integer = 0

        Me.Refresh()

        ' Fine detail and no invisible objects give the same solids a user would see. References
        ' are not needed because only volumes are compared.
        Dim m_Options As Options =
                MyDoc.Application.Create.NewGeometryOptions()
        m_Options.ComputeReferences = False
        m_Options.DetailLevel = ViewDetailLevel.Fine
        m_Options.IncludeNonVisibleObjects = False

        ' Host element IDs already painted. It stops an element that appears in several clashes
        ' from being painted twice, and it becomes the final selection.
        Dim SolidElementIDs As ICollection(Of ElementId)
        SolidElementIDs = New List(Of ElementId)
        Dim ListOfSolidsInView As New List(Of Solid)

        ' Solids are kept apart by origin so they can be painted with different values. The host
        ' clash partners get 14 and the linked partners get 24.
        Dim ListOfClashingSolidsInView As New List(Of Solid)
        Dim ListOfClashingSolidsInViewInLinks As New List(Of Solid)

        'Cycle through element list to convert to solid and apply transform of link position if necessary
        For Each CurrentElement As Element In ListOfPhaseElements
            ' Cancelling resets the bar and stops the element loop. What was gathered so far is
            ' still painted below.
            If HasCancelled = True Then
                ProgressBar1.Value = 0
                Me.Refresh()
                Exit For
            End If

            ProgressInt = ProgressInt + 1
            ProgressBar1.Value = ProgressInt
            ' Every tenth element the form repaints and pumps messages, so the cancel click
            ' reaches HasCancelled during a long run.
            If ProgressInt Mod 10 = 0 Then
                ProgressBar1.Refresh()
                System.Windows.Forms.Application.DoEvents()
            End If

            ' Stays the identity for host elements. The link transform is applied only when the
            ' element's document path differs from the host's.
            Dim TransformToMove As Transform = Transform.Identity
            Dim CurrentSolid As Solid = Nothing
            ' An element with no solid geometry is skipped entirely and can never start a clash.
            CurrentSolid = GetSolidFromElement(CurrentElement, m_Options)
            If CurrentSolid IsNot Nothing Then
                If CurrentElement.Document.PathName <> MyDoc.PathName Then
                    'element is in a linked file
                    TransformToMove = ParamXfmrFunctions.GetLinkTransform(CurrentElement.Document)
                    CurrentSolid = SolidUtils.CreateTransformed(CurrentSolid, TransformToMove)
                End If

                Dim BBXYZCurrentSolid As BoundingBoxXYZ = CurrentSolid.GetBoundingBox
                If BBXYZCurrentSolid IsNot Nothing Then
                    ' The outline corners are offset by the box transform's origin, which places
                    ' the box in the solid's coordinates for the coarse
                    ' BoundingBoxIntersectsFilter.
                    Dim AOutline As Outline = New Outline(BBXYZCurrentSolid.Min + BBXYZCurrentSolid.Transform.Origin,
                                                          BBXYZCurrentSolid.Max + BBXYZCurrentSolid.Transform.Origin)
                    Dim BBXYZFilter As BoundingBoxIntersectsFilter = New BoundingBoxIntersectsFilter(AOutline)

                    For Each Docu In ListOfDocsToClash
                        ' A linked document is searched in its own coordinates, so the solid and its
                        ' box are first taken back through the transform of the (first) link
                        ' instance that shows it.
                        Dim DocuTransform As Transform = Transform.Identity
                        Dim DocuSolid As Solid = CurrentSolid
                        Dim DocuBBXYZFilter As BoundingBoxIntersectsFilter = BBXYZFilter
                        For Each DocuLink As RevitLinkInstance In New FilteredElementCollector(MyDoc).OfClass(GetType(RevitLinkInstance))
                            If DocuLink.GetLinkDocument() Is Docu Then
                                DocuTransform = DocuLink.GetTotalTransform
                                DocuSolid = SolidUtils.CreateTransformed(CurrentSolid, DocuTransform.Inverse)
                                Dim DocuBox As BoundingBoxXYZ = DocuSolid.GetBoundingBox
                                ' Same outline construction as above, built from the box of the
                                ' solid after it has been moved into the link's coordinates.
                                DocuBBXYZFilter = New BoundingBoxIntersectsFilter(New Outline(DocuBox.Min + DocuBox.Transform.Origin, DocuBox.Max + DocuBox.Transform.Origin))
                                Exit For
                            End If
                        Next
                        ' The exact solid test runs after the cheap bounding-box filter in the
                        ' chain below, so it is only evaluated for elements whose boxes already
                        ' overlap.
                        Dim SolidFilter As ElementIntersectsSolidFilter = New ElementIntersectsSolidFilter(DocuSolid)
                        ' Candidates must be non-type elements in the chosen categories whose
                        ' boxes overlap and whose geometry intersects the solid.
                        Dim IntersectedElementCollector As FilteredElementCollector =
                            New FilteredElementCollector(Docu). _
                            WhereElementIsNotElementType. _
                            WherePasses(MyMultiCategoryFilter). _
                            WherePasses(DocuBBXYZFilter). _
                            WherePasses(SolidFilter)

                        For Each IntersectingSolidElement In IntersectedElementCollector
                            ' Skips the element finding itself (same document and id). Every pair of
                            ' elements in the same category is also skipped just below.
                            If IntersectingSolidElement.Id = CurrentElement.Id AndAlso Docu.Equals(CurrentElement.Document) Then
                                Continue For
                            End If
                            Try
                                ' The Try means any error while reading category IDs only skips
                                ' the exclusion checks, and the hit is still recorded below.
                                If CurrentElement.Category IsNot Nothing And IntersectingSolidElement.Category IsNot Nothing Then
                                    If CurrentElement.Category.Id = IntersectingSolidElement.Category.Id Then
                                        Continue For
                                    End If
                                    ' Fixed category pairs that are never reported as clashes.
                                    ' Each pair is listed in both orders, so the exclusion does
                                    ' not depend on which element started the search.
                                    If CurrentElement.Category.Id.IntegerValue = -2008132 Then
                                        If IntersectingSolidElement.Category.Id.IntegerValue = -2001040 Then
                                            Continue For
                                        End If
                                    End If
                                    If CurrentElement.Category.Id.IntegerValue = -2001040 Then
                                        If IntersectingSolidElement.Category.Id.IntegerValue = -2008132 Then
                                            Continue For
                                        End If
                                    End If
                                    If CurrentElement.Category.Id.IntegerValue = -2008044 Then
                                        If IntersectingSolidElement.Category.Id.IntegerValue = -2001140 Then
                                            Continue For
                                        End If
                                    End If
                                    If CurrentElement.Category.Id.IntegerValue = -2001140 Then
                                        If IntersectingSolidElement.Category.Id.IntegerValue = -2008044 Then
                                            Continue For
                                        End If
                                    End If
                                    If CurrentElement.Category.Id.IntegerValue = -2008000 Then
                                        If IntersectingSolidElement.Category.Id.IntegerValue = -2001140 Then
                                            Continue For
                                        End If
                                    End If
                                    If CurrentElement.Category.Id.IntegerValue = -2001140 Then
                                        If IntersectingSolidElement.Category.Id.IntegerValue = -2008000 Then
                                            Continue For
                                        End If
                                    End If
                                    If CurrentElement.Category.Id.IntegerValue = -2008010 Then
                                        If IntersectingSolidElement.Category.Id.IntegerValue = -2001140 Then
                                            Continue For
                                        End If
                                    End If
                                    If CurrentElement.Category.Id.IntegerValue = -2001140 Then
                                        If IntersectingSolidElement.Category.Id.IntegerValue = -2008010 Then
                                            Continue For
                                        End If
                                    End If
                                    If CurrentElement.Category.Id.IntegerValue = -2008000 Then
                                        If IntersectingSolidElement.Category.Id.IntegerValue = -2008013 Then
                                            Continue For
                                        End If
                                    End If
                                    If CurrentElement.Category.Id.IntegerValue = -2008013 Then
                                        If IntersectingSolidElement.Category.Id.IntegerValue = -2008000 Then
                                            Continue For
                                        End If
                                    End If
                                    If CurrentElement.Category.Id.IntegerValue = -2008000 Then
                                        If IntersectingSolidElement.Category.Id.IntegerValue = -2008010 Then
                                            Continue For
                                        End If
                                    End If
                                    If CurrentElement.Category.Id.IntegerValue = -2008010 Then
                                        If IntersectingSolidElement.Category.Id.IntegerValue = -2008000 Then
                                            Continue For
                                        End If
                                    End If
                                    If CurrentElement.Category.Id.IntegerValue = -2008130 Then
                                        If IntersectingSolidElement.Category.Id.IntegerValue = -2008126 Then
                                            Continue For
                                        End If
                                    End If
                                    If CurrentElement.Category.Id.IntegerValue = -2008126 Then
                                        If IntersectingSolidElement.Category.Id.IntegerValue = -2008130 Then
                                            Continue For
                                        End If
                                    End If
                                    If CurrentElement.Category.Id.IntegerValue = -2008132 Then
                                        If IntersectingSolidElement.Category.Id.IntegerValue = -2008128 Then
                                            Continue For
                                        End If
                                    End If
                                    If CurrentElement.Category.Id.IntegerValue = -2008128 Then
                                        If IntersectingSolidElement.Category.Id.IntegerValue = -2008132 Then
                                            Continue For
                                        End If
                                    End If
                                    If CurrentElement.Category.Id.IntegerValue = -2008044 Then
                                        If IntersectingSolidElement.Category.Id.IntegerValue = -2008049 Then
                                            Continue For
                                        End If
                                    End If
                                    If CurrentElement.Category.Id.IntegerValue = -2008049 Then
                                        If IntersectingSolidElement.Category.Id.IntegerValue = -2008044 Then
                                            Continue For
                                        End If
                                    End If
                                    If CurrentElement.Category.Id.IntegerValue = -2008020 Then
                                        If IntersectingSolidElement.Category.Id.IntegerValue = -2008010 Then
                                            Continue For
                                        End If
                                    End If
                                    If CurrentElement.Category.Id.IntegerValue = -2008010 Then
                                        If IntersectingSolidElement.Category.Id.IntegerValue = -2008020 Then
                                            Continue For
                                        End If
                                    End If
                                    If CurrentElement.Category.Id.IntegerValue = -2008020 Then
                                        If IntersectingSolidElement.Category.Id.IntegerValue = -2008000 Then
                                            Continue For
                                        End If
                                    End If
                                    If CurrentElement.Category.Id.IntegerValue = -2008000 Then
                                        If IntersectingSolidElement.Category.Id.IntegerValue = -2008020 Then
                                            Continue For
                                        End If
                                    End If
                                    If CurrentElement.Category.Id.IntegerValue = -2008020 Then
                                        If IntersectingSolidElement.Category.Id.IntegerValue = -2008013 Then
                                            Continue For
                                        End If
                                    End If
                                    If CurrentElement.Category.Id.IntegerValue = -2008013 Then
                                        If IntersectingSolidElement.Category.Id.IntegerValue = -2008020 Then
                                            Continue For
                                        End If
                                    End If
                                    If CurrentElement.Category.Id.IntegerValue = -2008020 Then
                                        If IntersectingSolidElement.Category.Id.IntegerValue = -2001140 Then
                                            Continue For
                                        End If
                                    End If
                                    If CurrentElement.Category.Id.IntegerValue = -2001140 Then
                                        If IntersectingSolidElement.Category.Id.IntegerValue = -2008020 Then
                                            Continue For
                                        End If
                                    End If
                                End If
                            Catch ex As Exception
                                Dim wrong As String = ""
                            End Try

                            ' A hit is recorded only when both elements have a category. Hits
                            ' without one are still painted below but do not add to ClashCount or
                            ' the report.
                            If CurrentElement.Category IsNot Nothing And IntersectingSolidElement.Category IsNot Nothing Then

                                Dim ClashType As String = ""

                                ' Sorting the two names gives one type per pair. "Walls" against
                                ' "Ducts" and "Ducts" against "Walls" both become "Ducts vs.
                                ' Walls".
                                Dim TwoCategories As New List(Of String)
                                TwoCategories.Add(CurrentElement.Category.Name)
                                TwoCategories.Add(IntersectingSolidElement.Category.Name)

                                'Sort so that Cat 1 vs. Cat 2 and Cat 2 vs. Cat 1 give the same clash type.
                                TwoCategories.Sort()

                                ClashType = TwoCategories(0) & " vs. " & TwoCategories(1)

                                Dim ClashTypeString As New ClashTypesPerView
                                Dim ClashViewString As String = ""

                                ' The view's description parameter, when present, is put before
                                ' the view name, so the report groups clashes under "description:
                                ' view name".
                                Dim DistrictParamValue As String = "---"
                                Dim DistrictParam As Parameter = ViewToClash.Parameter(BuiltInParameter.VIEW_DESCRIPTION)
                                If DistrictParam IsNot Nothing Then
                                    DistrictParamValue = DistrictParam.AsString
                                End If

                                If DistrictParamValue <> "---" Then
                                    ClashViewString = DistrictParamValue & ": " & ViewToClash.Name
                                Else
                                    ClashViewString = ViewToClash.Name
                                End If
                                ClashTypeString.ViewName = ClashViewString
                                ClashTypeString.ClashType = ClashType
                                ClashTypeString.InvolvedElementIDs = New List(Of ElementId)
                                ClashTypeString.InvolvedLinkedElementIDs = New List(Of ElementId)
                                ClashTypeString.InvolvedUserIDs = New List(Of String)
                                ClashTypeString.InvolvedLinkedUserIDs = New List(Of String)

                                ' The creator name comes from worksharing info. If the lookup
                                ' fails the name stays empty and the clash is still recorded.
                                Dim CurrentElementCreatorID As String = ""
                                Try
                                    Dim Creator1 As WorksharingTooltipInfo = WorksharingUtils.GetWorksharingTooltipInfo(CurrentElement.Document, CurrentElement.Id)
                                    CurrentElementCreatorID = Creator1.Creator
                                Catch ex As Exception
                                    Dim wrong As String = ""
                                End Try

                                Dim IntersectingElementCreatorID As String = ""
                                Try
                                    Dim Creator2 As WorksharingTooltipInfo = WorksharingUtils.GetWorksharingTooltipInfo(IntersectingSolidElement.Document, IntersectingSolidElement.Id)
                                    IntersectingElementCreatorID = Creator2.Creator
                                Catch ex As Exception
                                    Dim wrong As String = ""
                                End Try

                                ' The host/link split is decided by comparing document paths, so
                                ' an element counts as host only when its document's path equals
                                ' MyDoc's.
                                If CurrentElement.Document.PathName = MyDoc.PathName Then
                                    ClashTypeString.InvolvedElementIDs.Add(CurrentElement.Id)
                                    ClashTypeString.InvolvedUserIDs.Add(CurrentElementCreatorID)
                                Else
                                    ClashTypeString.InvolvedLinkedElementIDs.Add(CurrentElement.Id)
                                    ClashTypeString.InvolvedLinkedUserIDs.Add(CurrentElementCreatorID)
                                End If
                                If IntersectingSolidElement.Document.PathName = MyDoc.PathName Then
                                    ClashTypeString.InvolvedElementIDs.Add(IntersectingSolidElement.Id)
                                    ClashTypeString.InvolvedUserIDs.Add(IntersectingElementCreatorID)
                                Else
                                    ClashTypeString.InvolvedLinkedElementIDs.Add(IntersectingSolidElement.Id)
                                    ClashTypeString.InvolvedLinkedUserIDs.Add(IntersectingElementCreatorID)
                                End If
                                ListOfAllClashTypesPerView.Add(ClashTypeString)
                                ' One increment per recorded hit. The value returned to the caller
                                ' is this count.
                                ClashCount = ClashCount + 1
                            End If

                            ' The hit element's own solid is what gets painted. The intersection
                            ' volume is not computed.
                            Dim SolidOfClashingElement As Solid = GetSolidFromElement(IntersectingSolidElement, m_Options)

                            ' Painted solids are nudged 0.01 toward the viewer so the coloured
                            ' faces sit just in front of the model faces. The default nudge is up
                            ' in Z, and elevation or section views facing along ±X or ±Y are
                            ' nudged along that axis instead.
                            Dim TransformSolidDirection As Transform
                            TransformSolidDirection = Transform.CreateTranslation(XYZ.Zero + (New XYZ(0, 0, 0.01)))
                            If ViewToClash.UpDirection.IsAlmostEqualTo(XYZ.BasisZ) = True Then
                                If ViewToClash.ViewDirection.IsAlmostEqualTo(XYZ.BasisX) = True Then
                                    TransformSolidDirection = Transform.CreateTranslation(XYZ.Zero + (New XYZ(0.01, 0, 0)))
                                ElseIf ViewToClash.ViewDirection.IsAlmostEqualTo(-XYZ.BasisX) = True Then
                                    TransformSolidDirection = Transform.CreateTranslation(XYZ.Zero + (New XYZ(-0.01, 0, 0)))
                                ElseIf ViewToClash.ViewDirection.IsAlmostEqualTo(XYZ.BasisY) = True Then
                                    TransformSolidDirection = Transform.CreateTranslation(XYZ.Zero + (New XYZ(0, 0.01, 0)))
                                ElseIf ViewToClash.ViewDirection.IsAlmostEqualTo(-XYZ.BasisY) = True Then
                                    TransformSolidDirection = Transform.CreateTranslation(XYZ.Zero + (New XYZ(0, -0.01, 0)))
                                End If
                            End If

                            If IntersectingSolidElement.Document.PathName = MyDoc.PathName Then
                                ' A host partner is painted once, however many clashes it takes
                                ' part in, and its ID joins the final selection.
                                If Not SolidElementIDs.Contains(IntersectingSolidElement.Id) Then
                                    SolidElementIDs.Add(IntersectingSolidElement.Id)
                                    If SolidOfClashingElement IsNot Nothing Then
                                        SolidOfClashingElement = SolidUtils.CreateTransformed(SolidOfClashingElement, TransformSolidDirection)
                                        ListOfClashingSolidsInView.Add(SolidOfClashingElement)
                                    End If
                                End If
                            Else
                                If SolidOfClashingElement IsNot Nothing Then
                                    ' A linked partner's solid is in link coordinates, so
                                    ' DocuTransform brings it back into the host before the nudge.
                                    ' Linked partners are not de-duplicated and may be painted
                                    ' more than once.
                                    SolidOfClashingElement = SolidUtils.CreateTransformed(SolidOfClashingElement, TransformSolidDirection.Multiply(DocuTransform))
                                    ListOfClashingSolidsInViewInLinks.Add(SolidOfClashingElement)
                                End If
                            End If

                            ' The searching element is painted only when it belongs to the host,
                            ' and only once.
                            If CurrentElement.Document.PathName = MyDoc.PathName Then
                                If Not SolidElementIDs.Contains(CurrentElement.Id) Then
                                    SolidElementIDs.Add(CurrentElement.Id)
                                    If CurrentSolid IsNot Nothing Then
                                        CurrentSolid = SolidUtils.CreateTransformed(CurrentSolid, TransformSolidDirection)
                                        ListOfSolidsInView.Add(CurrentSolid)
                                    End If
                                End If
                            End If
                        Next
                    Next
                End If
            End If
        Next

        ProgressBar1.Value = 0

        ' Painting and selection happen only when a host element was gathered. Otherwise "0" is
        ' returned even if linked-only hits were recorded.
        If SolidElementIDs.Count <> 0 Then
            'clash found!
            Dim ActiveUIDoc As UIDocument = MyApp.ActiveUIDocument
            Dim AnalysisVarFieldID As Integer = -1

            ' One manager per view, created with one value per point. Clear removes primitives
            ' from any earlier run, so results never pile up on a view.
            Dim ToplineNewSpatialFieldManager As SpatialFieldManager =
                SpatialFieldManager.GetSpatialFieldManager(ViewToClash)
            If ToplineNewSpatialFieldManager Is Nothing Then
                ToplineNewSpatialFieldManager =
                    SpatialFieldManager.CreateSpatialFieldManager(ViewToClash, 1)
            End If
            ToplineNewSpatialFieldManager.Clear()
            ToplineNewSpatialFieldManager.ResultsVisibleInView = True

            ' Iterate through all currently registered AVFs and grab the one that is for us

            Dim ListOfAvfIds As List(Of Integer) =
                    ToplineNewSpatialFieldManager.GetRegisteredResults()
            For Each curAvfId As Integer In ListOfAvfIds

                Dim curAvfSchema As AnalysisResultSchema =
                    ToplineNewSpatialFieldManager.GetResultSchema(curAvfId)
                ' For our case, we only added one schema
                If curAvfSchema.Name = "RF Clashes" Then
                    AnalysisVarFieldID = curAvfId
                End If
            Next

            ' -1 means no matching schema was found, so one is registered under that name and its
            ' index is used for every face painted below.
            If AnalysisVarFieldID = -1 Then
                Dim LinesColorSchema As AnalysisResultSchema =
                    New AnalysisResultSchema("RF Clashes", "RF Clashes")

                AnalysisVarFieldID =
                    ToplineNewSpatialFieldManager.RegisterResult(LinesColorSchema)
            End If

            Dim RFClashDisplayStyle As AnalysisDisplayStyle = Nothing

            ' The view's analysis display style parameter is read late-bound as Object. Views that
            ' lack it keep their current style, and the style setup below is skipped.
            Dim FoundStyle As Object = ViewToClash.Parameter(BuiltInParameter.VIEW_ANALYSIS_DISPLAY_STYLE)
            If FoundStyle IsNot Nothing Then
                ' FindByName gives an ID whose integer value is not positive when the style does
                ' not exist. Only a positive ID is taken as an existing style and assigned to the
                ' view.
                Dim FineStyleId As ElementId =
                    AnalysisDisplayStyle.FindByName(ViewToClash.Document, "RFClashDisplay")

                Dim BuildingStyleExists As Boolean = False
                If Not FineStyleId Is Nothing Then
                    If FineStyleId.IntegerValue > 0 Then
                        FoundStyle.Set(FineStyleId)
                        BuildingStyleExists = True
                        RFClashDisplayStyle = CType(MyDoc.GetElement(FineStyleId), AnalysisDisplayStyle)
                    End If
                End If

                'add color scheme
                Dim coloredSurfaceSettings As New AnalysisDisplayColoredSurfaceSettings()
                coloredSurfaceSettings.ShowGridLines = False
                coloredSurfaceSettings.GridColor = New Color(CType(0, Byte), CType(255, Byte), CType(0, Byte))
                coloredSurfaceSettings.Transparency = 20

                Dim analysisDisplayColorSettings1 As New AnalysisDisplayColorSettings()
                ' Solid colour ranges split the value scale at the intermediate entries of 5 and
                ' 15. The values 4, 14 and 24 passed to ColorElementFace fall below 5, between 5
                ' and 15, and above 15, so each kind of solid lands in its own range.
                analysisDisplayColorSettings1.ColorSettingsType = AnalysisDisplayStyleColorSettingsType.SolidColorRanges

                Dim colorEntries As List(Of AnalysisDisplayColorEntry) = New List(Of AnalysisDisplayColorEntry)()
                Dim entry1 As AnalysisDisplayColorEntry =
                        New AnalysisDisplayColorEntry(New Color(CType(255, Byte), CType(59, Byte), CType(40, Byte)), 5.0R)

                colorEntries.Add(entry1)

                Dim entry2 As AnalysisDisplayColorEntry =
                        New AnalysisDisplayColorEntry(New Color(CType(0, Byte), CType(167, Byte), CType(250, Byte)), 15.0R)

                colorEntries.Add(entry2)
                analysisDisplayColorSettings1.SetIntermediateColors(colorEntries)

                analysisDisplayColorSettings1.MaxColor = New Color(CType(72, Byte), CType(235, Byte), CType(18, Byte))
                analysisDisplayColorSettings1.MinColor = New Color(CType(255, Byte), CType(59, Byte), CType(40, Byte))

                Dim sframesDisplayLegend As New AnalysisDisplayLegendSettings()
                sframesDisplayLegend.NumberOfSteps = 4
                sframesDisplayLegend.ColorRangeHeight = 25
                ' The legend is turned off, so printed views show only the coloured faces.
                sframesDisplayLegend.ShowLegend = False

                ' A new style is created and assigned when none exists. An existing style gets
                ' these settings written back, so edits to it are replaced on every run.
                If BuildingStyleExists = False Then
                    Dim NewStyle As AnalysisDisplayStyle =
                            AnalysisDisplayStyle.CreateAnalysisDisplayStyle(ViewToClash.Document,
                                                                "RFClashDisplay", coloredSurfaceSettings,
                                                                analysisDisplayColorSettings1, sframesDisplayLegend)

                    FoundStyle.Set(NewStyle.Id)
                Else
                    RFClashDisplayStyle.SetColoredSurfaceSettings(coloredSurfaceSettings)
                    RFClashDisplayStyle.SetColorSettings(analysisDisplayColorSettings1)
                    RFClashDisplayStyle.SetLegendSettings(sframesDisplayLegend)
                End If

            End If

            ' When enabled, the combo text is matched to a template by name and applied as
            ' temporary view properties. No match, or any failure, leaves the view as it is.
            If TemporaryViewTemplateCheckBox.Checked = True Then
                Try
                    Dim ViewTemplateToActivate As Autodesk.Revit.DB.View = Nothing
                    For Each ViewTemplate As Autodesk.Revit.DB.View In CurrentListOfViewTemplates
                        If ViewTemplate.Name = ViewTemplateComboBox.Text Then
                            ViewTemplateToActivate = ViewTemplate
                            Exit For
                        End If
                    Next
                    If ViewTemplateToActivate IsNot Nothing Then
                        ViewToClash.EnableTemporaryViewPropertiesMode(ViewTemplateToActivate.Id)
                    End If
                Catch ex As Exception
                    Dim happened As String = ""
                End Try
            End If

            ' Host elements that started a clash get value 4.
            For Each Solid As Solid In ListOfSolidsInView
                For Each Face As Face In Solid.Faces
                    ColorElementFace(MyDoc, Face, 4, ViewToClash, ToplineNewSpatialFieldManager, AnalysisVarFieldID)
                Next
            Next

            ' Host elements that were hit get value 14.
            For Each ClashSolid As Solid In ListOfClashingSolidsInView
                For Each Face As Face In ClashSolid.Faces
                    ColorElementFace(MyDoc, Face, 14, ViewToClash, ToplineNewSpatialFieldManager, AnalysisVarFieldID)
                Next
            Next

            ' Linked elements that were hit get value 24.
            For Each ClashSolid As Solid In ListOfClashingSolidsInViewInLinks
                For Each Face As Face In ClashSolid.Faces
                    ColorElementFace(MyDoc, Face, 24, ViewToClash, ToplineNewSpatialFieldManager, AnalysisVarFieldID)
                Next
            Next

            If FinishedInitializing = False Then
                FinishedInitializing = True
            End If

            ' The host elements involved become the UI selection. On a sheet run each viewport
            ' replaces the previous selection, so the last view's set remains.
            ActiveUIDoc.Selection.SetElementIds(SolidElementIDs)

            ReturnString = ClashCount.ToString
            Return ReturnString
        Else
            ReturnString = "0"
            Return ReturnString
        End If
    End Function
    ''' <summary>
    ''' Returns a solid for an element's geometry. A top-level solid with edges ends the search,
    ''' unless its graphics style category is the one excluded by ID, in which case it is passed
    ''' over. Solids inside a GeometryInstance are examined as well, but a match there only ends the
    ''' scan of that instance, so a later object can still replace it. When nothing qualifies, the
    ''' last solid assigned is returned, possibly one without edges, or Nothing if none was seen.
    ''' </summary>
    Private Function GetSolidFromElement(ByVal CurrentElement As Autodesk.Revit.DB.Element,
                                         ByVal m_geoOptions As Options) As Autodesk.Revit.DB.Solid
        Dim ReturnSolid As Autodesk.Revit.DB.Solid = Nothing
        Dim m_geoElement As Autodesk.Revit.DB.GeometryElement =
                                CurrentElement.get_Geometry(m_geoOptions)
        If Not m_geoElement Is Nothing Then
            For Each geoObj As GeometryObject In m_geoElement
                Dim solid As Autodesk.Revit.DB.Solid = TryCast(geoObj, Autodesk.Revit.DB.Solid)
                If solid IsNot Nothing Then
                    ReturnSolid = solid
                    ' A solid with no edges is kept as a fallback, but the search goes on for a
                    ' better one.
                    If ReturnSolid.Edges.IsEmpty = False Then
                        Dim GeometrySymbol As GraphicsStyle =
                            CType(MyDoc.GetElement(ReturnSolid.GraphicsStyleId), GraphicsStyle)
                        If GeometrySymbol IsNot Nothing AndAlso GeometrySymbol.GraphicsStyleCategory.Id.IntegerValue = -2001121 Then
                            Continue For
                        End If
                        Exit For
                    End If
                End If
                'THIS WHOLE SECTION WAS ADDED AFTER A USE CASE OF A BANNER SHAPE TEXT
                'WHERE THE GEO OBJECT WAS A GEOMETRICINSTANCE INSTEAD OF A SOLID
                Dim GeoInstance As GeometryInstance = TryCast(geoObj, GeometryInstance)
                If GeoInstance IsNot Nothing Then
                    ' GetInstanceGeometry gives the instance's geometry already placed in the
                    ' element's coordinates, so the returned solid needs no further transform.
                    Dim InstanceGeometry As GeometryElement = GeoInstance.GetInstanceGeometry
                    If InstanceGeometry IsNot Nothing Then
                        For Each InstanceObject As GeometryObject In InstanceGeometry
                            Dim InstanceSolid As Autodesk.Revit.DB.Solid = TryCast(InstanceObject, Autodesk.Revit.DB.Solid)
                            If InstanceSolid IsNot Nothing Then
                                ReturnSolid = InstanceSolid
                                If ReturnSolid.Edges.IsEmpty = False Then
                                    Dim GeometrySymbol As GraphicsStyle =
                                        CType(MyDoc.GetElement(ReturnSolid.GraphicsStyleId), GraphicsStyle)
                                    If GeometrySymbol IsNot Nothing AndAlso GeometrySymbol.GraphicsStyleCategory.Id.IntegerValue = -2001121 Then
                                        Continue For
                                    End If
                                    Exit For
                                End If
                            End If

                        Next
                    End If
                End If
            Next
        End If
        Return ReturnSolid
    End Function
    ''' <summary>
    ''' Paints one face with a single analysis value. The field domain is one UV point, the minimum
    ''' corner of the face's box, so the whole face takes the colour of the range holding
    ''' ReceivedValue. For example, 14 lands between the entries at 5 and 15.
    ''' </summary>
    Friend Shared Sub ColorElementFace(ByVal ElementDoc As Autodesk.Revit.DB.Document,
                                 ByVal FaceToColor As Face, ByVal ReceivedValue As Double,
                                 ByVal ViewToClash As Autodesk.Revit.DB.View,
                                 ByVal MySpatialFieldManager As SpatialFieldManager,
                                 ByVal AVFSchemaID As Integer)

        Dim ptsuv As List(Of UV) = New List(Of UV)()
        Dim bb As BoundingBoxUV = FaceToColor.GetBoundingBox()
        ptsuv.Add(bb.Min)

        Dim domainPointsByUV As FieldDomainPointsByUV = New FieldDomainPointsByUV(ptsuv)

        Dim valList As List(Of ValueAtPoint) = New List(Of ValueAtPoint)()

        Dim doubleList As List(Of Double) = New List(Of Double)()
        doubleList.Add(ReceivedValue)

        valList.Add(New ValueAtPoint(doubleList))

        Dim fieldValues As FieldValues = New FieldValues(valList)

        ' Each call adds a new primitive. A solid with six faces therefore adds six primitives to
        ' the manager.
        Dim idx As Integer =
            MySpatialFieldManager.AddSpatialFieldPrimitive(FaceToColor,
                Transform.Identity)
        MySpatialFieldManager.UpdateSpatialFieldPrimitive(idx,
            domainPointsByUV, fieldValues, AVFSchemaID)
    End Sub
    ''' <summary>
    ''' Only raises the flag. The running loops see it at their next check, once DoEvents has let
    ''' this click through.
    ''' </summary>
    Private Sub ExcelCancelButton_Click(sender As System.Object, e As System.EventArgs) Handles ExcelCancelButton.Click
        HasCancelled = True
    End Sub
    ''' <summary>
    ''' Category editing, the defaults button and the template controls are enabled only in
    ''' customize mode.
    ''' </summary>
    Private Sub CustomizeSettingsRadioButton_CheckedChanged(sender As System.Object,
                                                            e As System.EventArgs) Handles CustomizeSettingsRadioButton.CheckedChanged
        If FinishedInitializing = True Then
            CategoryCheckedListBox.Enabled = CustomizeSettingsRadioButton.Checked
            SetAsDefaultsButton.Enabled = CustomizeSettingsRadioButton.Checked
            AllLinkLabel.Enabled = CustomizeSettingsRadioButton.Checked
            NoneLinkLabel.Enabled = CustomizeSettingsRadioButton.Checked
            ViewTemplateComboBox.Enabled = CustomizeSettingsRadioButton.Checked
            TemporaryViewTemplateCheckBox.Enabled = CustomizeSettingsRadioButton.Checked
        End If
    End Sub
    ''' <summary>
    ''' Stores the checked categories as a comma list of category IDs, and the temporary template
    ''' name or an empty value. GetListofCategoriesAndSubcategories reads both back later.
    ''' </summary>
    Private Sub SetAsDefaultsButton_Click(sender As System.Object, e As System.EventArgs) Handles SetAsDefaultsButton.Click
        Dim ChosenListOfCategories As IList(Of Category) = New List(Of Category)
        For Each CurrentCategory As String In Me.CategoryCheckedListBox.CheckedItems
            Dim DBCategory As Category = GetCategoryFromString(CurrentCategory)
            If DBCategory IsNot Nothing Then
                ChosenListOfCategories.Add(DBCategory)
            End If
        Next

        ' A local list with the same name as the field, so saving defaults does not change the
        ' run's SelectedCategoryIDS.
        Dim SelectedCategoryIDS As New List(Of ElementId)
        For Each Category As Category In ChosenListOfCategories
            SelectedCategoryIDS.Add(Category.Id)
        Next

        ' Builds "id1,id2,…" with no trailing comma. No checked categories gives an empty string,
        ' which makes the next load fall back to the built-in defaults.
        Dim CategoryIDsString As String = ""
        For Each CategoryID As ElementId In SelectedCategoryIDS
            If CategoryIDsString = "" Then
                CategoryIDsString = (CategoryID.ToString)
            Else
                CategoryIDsString = CategoryIDsString & "," & CategoryID.ToString
            End If
        Next

        Dim DocumentsFolder As String = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Dim RFSettingsFolder As String = DocumentsFolder & "\BradeRia Files\"
        Dim SettingsFile As String = RFSettingsFolder & "RFSettings.ini"
        FileRoutines.WriteorCreateValueAndIni(SettingsFile, "DefaultClashCategoryIDs", CategoryIDsString)
        If TemporaryViewTemplateCheckBox.Checked = True Then
            FileRoutines.WriteorCreateValueAndIni(SettingsFile, "DefaultClashViewTemplate", ViewTemplateComboBox.Text)
        Else
            FileRoutines.WriteorCreateValueAndIni(SettingsFile, "DefaultClashViewTemplate", "")
        End If

        MsgBox("Settings have been stored as defaults", , "Settings Stored")
    End Sub
    ''' <summary>
    ''' Empty handler.
    ''' </summary>
    Private Sub CategoryCheckedListBox_MouseClick(sender As Object, e As System.EventArgs) Handles CategoryCheckedListBox.MouseClick
    End Sub
    ''' <summary>
    ''' Checks every category and then sets the count label once, from the final checked count.
    ''' </summary>
    Private Sub AllLinkLabel_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles AllLinkLabel.LinkClicked
        For i As Integer = 0 To CategoryCheckedListBox.Items.Count - 1
            CategoryCheckedListBox.SetItemChecked(i, True)
        Next

        CategoryCountLabel.Text = CategoryCheckedListBox.CheckedItems.Count & " Categories Selected"
    End Sub
    ''' <summary>
    ''' Unchecks every category and then sets the count label once, from the final checked count.
    ''' </summary>
    Private Sub NoneLinkLabel_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles NoneLinkLabel.LinkClicked
        For i As Integer = 0 To CategoryCheckedListBox.Items.Count - 1
            CategoryCheckedListBox.SetItemChecked(i, False)
        Next

        CategoryCountLabel.Text = CategoryCheckedListBox.CheckedItems.Count & " Categories Selected"

    End Sub
    ''' <summary>
    ''' Switching back to defaults reloads the list from the ini file or the built-in IDs,
    ''' discarding any manual checks.
    ''' </summary>
    Private Sub UseDefaultSettingsRadioButton_CheckedChanged(sender As System.Object,
                                                             e As System.EventArgs) Handles UseDefaultSettingsRadioButton.CheckedChanged

        If FinishedInitializing = True Then
            If UseDefaultSettingsRadioButton.Checked = True Then
                CategoryCheckedListBox.Items.Clear()
                ListOfPreCheckedCategories.Clear()

                Dim ListOfCategories As List(Of String) = GetListofCategoriesAndSubcategories()

                CategoryCheckedListBox.Items.AddRange(ListOfCategories.ToArray)

                For i As Integer = 0 To CategoryCheckedListBox.Items.Count - 1
                    If ListOfPreCheckedCategories.Contains(CategoryCheckedListBox.Items.Item(i).ToString) Then
                        CategoryCheckedListBox.SetItemChecked(i, True)
                    End If
                Next

                CategoryCountLabel.Text = CategoryCheckedListBox.CheckedItems.Count & " Categories Selected"
            End If
        End If
    End Sub
    ''' <summary>
    ''' Writing empty values makes the next read of the category IDs come up empty, so the built-in
    ''' ID list applies. An empty template value turns the temporary template off.
    ''' </summary>
    Private Sub RestoreDefaultsButton_Click(sender As System.Object, e As System.EventArgs) Handles RestoreDefaultsButton.Click
        Dim DocumentsFolder As String = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Dim RFSettingsFolder As String = DocumentsFolder & "\BradeRia Files\"
        Dim SettingsFile As String = RFSettingsFolder & "RFSettings.ini"
        FileRoutines.WriteorCreateValueAndIni(SettingsFile, "DefaultClashCategoryIDs", "")
        FileRoutines.WriteorCreateValueAndIni(SettingsFile, "DefaultClashViewTemplate", "")
        CategoryCheckedListBox.Items.Clear()
        ListOfPreCheckedCategories.Clear()

        Dim ListOfCategories As List(Of String) = GetListofCategoriesAndSubcategories()

        CategoryCheckedListBox.Items.AddRange(ListOfCategories.ToArray)

        For i As Integer = 0 To CategoryCheckedListBox.Items.Count - 1
            If ListOfPreCheckedCategories.Contains(CategoryCheckedListBox.Items.Item(i).ToString) Then
                CategoryCheckedListBox.SetItemChecked(i, True)
            End If
        Next

        CategoryCountLabel.Text = CategoryCheckedListBox.CheckedItems.Count & " Categories Selected"
        MsgBox("Original defaults have been restored", , "Defaults restored")
    End Sub
    ''' <summary>
    ''' Removes clash paint from the active view, or from every view placed on the active sheet, in
    ''' one transaction. For a dependent view the primary view is used. A manager is created if
    ''' missing, then cleared and deleted, and temporary view properties are turned off. Errors are
    ''' shown in a message box, and the transaction still commits.
    ''' </summary>
    Private Sub ClearClashesCurrentViewButton_Click(sender As System.Object, e As System.EventArgs) Handles ClearClashesCurrentViewButton.Click
        Dim MyTrans As New Transaction(MyDoc, "Clear Clash Results In Current View")
        MyTrans.Start()

        Dim ActiveView As View = MyDoc.ActiveView
        Dim ActiveViewAsSheet As ViewSheet = TryCast(ActiveView, ViewSheet)
        If ActiveViewAsSheet IsNot Nothing Then
            Try
                'ActiveView is a sheet
                Dim NumberOfSheetElements As ICollection(Of ElementId) = ActiveViewAsSheet.GetAllViewports
                For Each viewportID In NumberOfSheetElements
                    Dim Viewport As Viewport = CType(MyDoc.GetElement(viewportID), Viewport)
                    Dim ViewportViewId As ElementId = Viewport.ViewId
                    Dim ViewportView As View = CType(MyDoc.GetElement(ViewportViewId), View)
                    If ViewportView IsNot Nothing Then
                        Dim PrimaryView As View

                        ' An ID whose integer value is -1 means the view has no primary view, so
                        ' the view itself holds the results.
                        If ViewportView.GetPrimaryViewId.IntegerValue <> -1 Then
                            PrimaryView = CType(MyDoc.GetElement(ViewportView.GetPrimaryViewId), View)
                        Else
                            PrimaryView = ViewportView
                        End If
                        Dim FoundManager As SpatialFieldManager =
                            SpatialFieldManager.GetSpatialFieldManager(PrimaryView)
                        If FoundManager Is Nothing Then
                            FoundManager =
                                SpatialFieldManager.CreateSpatialFieldManager(PrimaryView, 1)
                        End If

                        FoundManager.Clear()

                        Try
                            ' Deleting the manager after clearing it removes it from the view. A
                            ' failure here is swallowed, so the cleared state is still committed.
                            MyDoc.Delete(FoundManager.Id)
                        Catch ex As Exception
                            Dim happened As String = ex.Message
                        End Try
                        PrimaryView.DisableTemporaryViewMode(TemporaryViewMode.TemporaryViewProperties)
                    End If
                Next
            Catch ex As Exception
                MsgBox("Error clearing clashes." & vbCrLf & ex.Message, , "Error Clearing Clash Results")
            End Try
        Else
            Try
                'ActiveView is a view
                Dim ActiveViewView As View
                If MyDoc.ActiveView.GetPrimaryViewId.IntegerValue <> -1 Then
                    ActiveViewView = CType(MyDoc.GetElement(MyDoc.ActiveView.GetPrimaryViewId), View)
                Else
                    ActiveViewView = MyDoc.ActiveView
                End If

                Dim FoundManager As SpatialFieldManager =
                    SpatialFieldManager.GetSpatialFieldManager(ActiveViewView)
                If FoundManager Is Nothing Then
                    FoundManager =
                        SpatialFieldManager.CreateSpatialFieldManager(ActiveViewView, 1)
                End If

                FoundManager.Clear()

                Try
                    MyDoc.Delete(FoundManager.Id)
                Catch ex As Exception
                    Dim happened As String = ex.Message
                End Try
                ActiveViewView.DisableTemporaryViewMode(TemporaryViewMode.TemporaryViewProperties)
            Catch ex As Exception
                MsgBox("Error clearing clashes." & vbCrLf & ex.Message, , "Error Clearing Clash Results")
            End Try
        End If

        MyTrans.Commit()
        MsgBox("Finished clearing clash results in current view", , "Clear Clash Results")

    End Sub
    ''' <summary>
    ''' Clears every view in the host that holds this tool's results schema. Views with no manager,
    ''' or with only other schemas, are left untouched, including their temporary view properties.
    ''' </summary>
    Private Sub ClearClashesAllViewsButton_Click(sender As System.Object, e As System.EventArgs) Handles ClearClashesAllViewsButton.Click
        Dim ViewsCollector = New FilteredElementCollector(MyDoc)
        Dim ViewsFilter = New ElementCategoryFilter(BuiltInCategory.OST_Views)

        Dim ListOfViews = ViewsCollector.WherePasses(ViewsFilter). _
                             WhereElementIsNotElementType.ToElements

        Dim MyTrans As New Transaction(MyDoc, "Clear Clash Results In All Views")
        MyTrans.Start()

        For Each CurrentView As Autodesk.Revit.DB.View In ListOfViews
            Dim PrimaryView As View

            ' Results on a dependent view live on its primary view, so the primary view's manager
            ' is the one inspected.
            If CurrentView.GetPrimaryViewId.IntegerValue <> -1 Then
                PrimaryView = CType(MyDoc.GetElement(CurrentView.GetPrimaryViewId), View)
            Else
                PrimaryView = CurrentView
            End If

            Dim FoundManager As SpatialFieldManager =
                SpatialFieldManager.GetSpatialFieldManager(PrimaryView)

            If FoundManager IsNot Nothing Then
                Dim ListOfAvfIds As List(Of Integer) = FoundManager.GetRegisteredResults()
                ' Iterate through all currently registered AVFs and grab the one that is for us

                For Each curAvfId As Integer In ListOfAvfIds
                    Dim curAvfSchema As AnalysisResultSchema =
                        FoundManager.GetResultSchema(curAvfId)

                    ' For our case, we only added one schema
                    If curAvfSchema.Name = "RF Clashes" Then
                        ' The whole manager is cleared and deleted, including results from any
                        ' other schema it holds. Temporary properties are then turned off on the
                        ' collected view itself, not on its primary view.
                        FoundManager.Clear()
                        Try
                            MyDoc.Delete(FoundManager.Id)
                        Catch ex As Exception
                            Dim happened As String = ex.Message
                        End Try
                        CurrentView.DisableTemporaryViewMode(TemporaryViewMode.TemporaryViewProperties)
                        Exit For
                    End If
                Next
            End If
        Next

        MyTrans.Commit()
        MsgBox("Finished clearing clash results in all views", , "Clear Clash Results")
    End Sub
    ''' <summary>
    ''' Empty handler.
    ''' </summary>
    Private Sub CategoryCheckedListBox_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles CategoryCheckedListBox.MouseClick
    End Sub
    ''' <summary>
    ''' Checks every sheet/view entry and then sets the count label once, from the final checked
    ''' count.
    ''' </summary>
    Private Sub AllViewsLinkLabel_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles AllViewsLinkLabel.LinkClicked
        For i As Integer = 0 To SheetsViewsCheckedListBox.Items.Count - 1
            SheetsViewsCheckedListBox.SetItemChecked(i, True)
        Next

        ViewCountLabel.Text = SheetsViewsCheckedListBox.CheckedItems.Count & " Items Selected"
    End Sub
    ''' <summary>
    ''' The search box, filters, list and related links are enabled only in selected-views mode.
    ''' </summary>
    Private Sub SelectedViewsRadioButton_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles SelectedViewsRadioButton.CheckedChanged
        If FinishedInitializing = True Then
            SearchLabel.Enabled = SelectedViewsRadioButton.Checked
            SearchTextBox.Enabled = SelectedViewsRadioButton.Checked
            SheetsCheckBox.Enabled = SelectedViewsRadioButton.Checked
            ViewsCheckBox.Enabled = SelectedViewsRadioButton.Checked
            SheetsViewsCheckedListBox.Enabled = SelectedViewsRadioButton.Checked
            ViewCountLabel.Enabled = SelectedViewsRadioButton.Checked
            AllViewsLinkLabel.Enabled = SelectedViewsRadioButton.Checked
            NoneViewsLinkLabel.Enabled = SelectedViewsRadioButton.Checked
            CopyToClipboardLinkLabel.Enabled = SelectedViewsRadioButton.Checked
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the sheet/view list from the host document. Entries are labelled "Sheet: number:
    ''' name" or "View: name", as the run button's prefix stripping expects. Clearing Items drops
    ''' all checks and old clash suffixes.
    ''' </summary>
    Private Sub RefreshSheetAndViewList()
        If Me.FinishedInitializing = False Then
            Exit Sub
        End If

        SheetsViewsCheckedListBox.Items.Clear()

        If SheetsCheckBox.Checked = True Then
            Dim SheetCollector = New FilteredElementCollector(MyDoc)
            Dim SheetFilter = New ElementCategoryFilter(BuiltInCategory.OST_Sheets)
            Dim Sheets = SheetCollector.WherePasses(SheetFilter). _
                             WhereElementIsNotElementType.ToElements

            For Each Sheet As ViewSheet In Sheets
                Dim CurrentSheetString As String = Sheet.SheetNumber & ": " & Sheet.Name
                ' The search is a case-insensitive substring test on "number: name". An empty
                ' search box lists every sheet.
                If SearchTextBox.Text = "" Or CurrentSheetString.ToLower.Contains(SearchTextBox.Text.ToLower) Then
                    SheetsViewsCheckedListBox.Items.Add("Sheet: " & CurrentSheetString)
                End If
            Next
        End If

        If ViewsCheckBox.Checked = True Then
            Dim ViewsCollector = New FilteredElementCollector(MyDoc)
            Dim ViewsFilter = New ElementCategoryFilter(BuiltInCategory.OST_Views)

            Dim Views = ViewsCollector.WherePasses(ViewsFilter). _
                                 WhereElementIsNotElementType.ToElements

            For Each View As View In Views
                Dim CurrentViewString As String = View.Name
                ' The same filter applied to view names. Templates and other non-type views in the
                ' Views category are all listed.
                If SearchTextBox.Text = "" Or CurrentViewString.ToLower.Contains(SearchTextBox.Text.ToLower) Then
                    SheetsViewsCheckedListBox.Items.Add("View: " & CurrentViewString)
                End If
            Next
        End If

        ViewCountLabel.Text = SheetsViewsCheckedListBox.CheckedItems.Count & " Items Selected"
    End Sub
    ''' <summary>
    ''' Restarting the timer on each keystroke means the list is rebuilt once, after typing pauses,
    ''' not on every character.
    ''' </summary>
    Private Sub SearchTextBox_TextChanged(sender As System.Object, e As System.EventArgs) Handles SearchTextBox.TextChanged
        SearchTimer1.Stop()
        SearchTimer1.Start()
    End Sub
    Private Sub SearchTimer1_Tick(sender As System.Object, e As System.EventArgs) Handles SearchTimer1.Tick
        ' The timer is stopped first, so each pause in typing causes exactly one rebuild.
        SearchTimer1.Stop()
        RefreshSheetAndViewList()
        SearchTextBox.Focus()
        Try
            ' Puts the caret at the end of the text, so refocusing the box does not select or move
            ' past what was typed.
            SearchTextBox.Select(SearchTextBox.Text.Length, 0)
        Catch ex As Exception
            Dim happened As String = ""
        End Try

        ' A tinted background marks the list as filtered. Clearing the search restores the default
        ' colour.
        If SearchTextBox.Text <> "" Then
            SearchTextBox.BackColor = System.Drawing.Color.LightGoldenrodYellow
        Else
            SearchTextBox.BackColor = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Stops a rebuild that may have been queued by text changes made before the form was shown.
    ''' </summary>
    Private Sub QuickClashOptions_Shown(sender As System.Object, e As System.EventArgs) Handles MyBase.Shown
        SearchTimer1.Stop()
    End Sub
    ''' <summary>
    ''' Rebuilds only after initialization, since the handler also fires while the form is being set
    ''' up.
    ''' </summary>
    Private Sub SheetsCheckBox_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles SheetsCheckBox.CheckedChanged
        If FinishedInitializing = True Then
            RefreshSheetAndViewList()
        End If
    End Sub
    Private Sub ViewsCheckBox_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles ViewsCheckBox.CheckedChanged
        If FinishedInitializing = True Then
            RefreshSheetAndViewList()
        End If
    End Sub
    Private Sub NoneViewsLinkLabel_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles NoneViewsLinkLabel.LinkClicked
        For i As Integer = 0 To SheetsViewsCheckedListBox.Items.Count - 1
            SheetsViewsCheckedListBox.SetItemChecked(i, False)
        Next

        ViewCountLabel.Text = SheetsViewsCheckedListBox.CheckedItems.Count & " Items Selected"
    End Sub
    ''' <summary>
    ''' Empty handler.
    ''' </summary>
    Private Sub CategoryCheckedListBox_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles CategoryCheckedListBox.SelectedIndexChanged
    End Sub
    ''' <summary>
    ''' ItemCheck fires before the check state changes, so CheckedItems still has the old count.
    ''' Checking one more when 3 are checked shows 4, and unchecking one shows 2.
    ''' </summary>
    Private Sub CategoryCheckedListBox_ItemCheck(sender As Object, e As System.Windows.Forms.ItemCheckEventArgs) Handles CategoryCheckedListBox.ItemCheck
        If e.NewValue = System.Windows.Forms.CheckState.Checked Then
            CategoryCountLabel.Text = Me.CategoryCheckedListBox.CheckedItems.Count + 1 & " Categories Selected"
        Else
            CategoryCountLabel.Text = Me.CategoryCheckedListBox.CheckedItems.Count - 1 & " Categories Selected"
        End If
    End Sub
    ''' <summary>
    ''' Same pre-change count adjustment as the category list.
    ''' </summary>
    Private Sub SheetsViewsCheckedListBox_ItemCheck(sender As Object, e As System.Windows.Forms.ItemCheckEventArgs) Handles SheetsViewsCheckedListBox.ItemCheck
        If e.NewValue = System.Windows.Forms.CheckState.Checked Then
            ViewCountLabel.Text = Me.SheetsViewsCheckedListBox.CheckedItems.Count + 1 & " Items Selected"
        Else
            ViewCountLabel.Text = Me.SheetsViewsCheckedListBox.CheckedItems.Count - 1 & " Items Selected"
        End If
    End Sub
    ''' <summary>
    ''' Puts two sections on the clipboard: entries whose label carries a clash count, under a
    ''' found-clashes heading when there are any, then a full-list heading and every entry, checked
    ''' or not.
    ''' </summary>
    Private Sub CopyToClipboardLinkLabel_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles CopyToClipboardLinkLabel.LinkClicked
        My.Computer.Clipboard.Clear()
        Dim CurrentString As String = ""
        For Each CKBoxItem As String In Me.SheetsViewsCheckedListBox.Items
            If CKBoxItem.Contains(" (Clashes:") Then
                If CurrentString = "" Then
                    CurrentString = "////FOUND CLASHES////"
                    CurrentString = CurrentString & vbCrLf & CKBoxItem
                Else
                    CurrentString = CurrentString & vbCrLf & CKBoxItem
                End If
            End If
        Next
        ' The full-list heading is always added. It gets a blank line in front when clash entries
        ' came first.
        If CurrentString = "" Then
            CurrentString = "////FULL LIST////"
        Else
            CurrentString = CurrentString & vbCrLf & vbCrLf & "////FULL LIST////"
        End If
        For Each CKBoxItem As String In Me.SheetsViewsCheckedListBox.Items
            If CurrentString = "" Then
                CurrentString = CKBoxItem
            Else
                CurrentString = CurrentString & vbCrLf & CKBoxItem
            End If
        Next
        My.Computer.Clipboard.SetText(CurrentString)
        MsgBox("View/Sheet List Copied to Clipboard." & vbCrLf & "Paste into Excel or any other application.", , "Copied To Clipboard")
    End Sub
    Private Sub ViewClashReportLinkLabel_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles ViewClashReportLinkLabel.LinkClicked
        DisplayClashDetailedReport()
    End Sub
    ''' <summary>
    ''' Shows the report only when the current run recorded clashes. The print button is configured
    ''' only when sheets were queued, with "1 Sheet" or "N Sheets" wording.
    ''' </summary>
    Private Sub DisplayClashDetailedReport()
        If ListOfAllClashTypesPerView.Count = 0 Then
            MsgBox("No clashes to display in current results.", , "No Clash Results To Display")
        Else
            'Display Items as Report
            Dim ReportText As String = GenerateHTMLFromCurrentClashes()
            Dim MyReport As New ReportViewer(ReportText, RevitData)
            MyReport.Text = "RF Display Clashes Detailed Results"
            If NumberOfSheetsInReport > 0 Then
                If NumberOfSheetsInReport = 1 Then
                    MyReport.PrintClashSheetsButton.Text = "Print 1 Sheet Shown in Report"
                Else
                    MyReport.PrintClashSheetsButton.Text = "Print " & NumberOfSheetsInReport & " Sheets Shown in Report"
                End If
                MyReport.PrintClashSheetsButton.Visible = True
                ' The report receives the host document and the shared ListOfSheetsToPrint list,
                ' which the next run clears and refills.
                MyReport.MyDoc = MyDoc
                MyReport.MyListOfSheets = ListOfSheetsToPrint
            End If
            MyReport.ShowDialog()
        End If
    End Sub
    ''' <summary>
    ''' Builds the HTML report. Records are sorted by view name and then clash type, and each run of
    ''' equal (view, type) records is merged into one line holding its record count and
    ''' de-duplicated host and linked IDs and creator names. A group is flushed when the key changes
    ''' and once more after the loop. The heading count is the raw record total.
    ''' </summary>
    Public Function GenerateHTMLFromCurrentClashes() As String
        Dim ThisModelName As String = MyDoc.PathName

        Dim SortedResults =
            From c As ClashTypesPerView In ListOfAllClashTypesPerView
            Order By c.ViewName, c.ClashType

        Dim CompiledListOfAllClashTypesPerView As New List(Of ClashTypesPerView)

        Dim ViewName As String = ""
        Dim ClashType As String = ""
        Dim count As Integer = 0
        Dim ElementIDsCurrentModel As String = ""
        Dim ElementIDsLinkedModel As String = ""
        Dim UserIDsCurrentModel As String = ""
        Dim UserIDsLinkedModel As String = ""

        For Each currentitem As ClashTypesPerView In SortedResults

            ' A key change closes the previous group. The empty ViewName check skips the flush
            ' before the first record, when no group has been started.
            If currentitem.ViewName <> ViewName Or currentitem.ClashType <> ClashType Then
                If ViewName <> "" Then
                    Dim CurrentViewClashType As New ClashTypesPerView
                    CurrentViewClashType.ViewName = ViewName
                    If ElementIDsLinkedModel = "" Then
                        CurrentViewClashType.ClashType = "(" & count & ") <b>" & ClashType & "</b>" &
                            "<br> &nbsp &nbsp &nbsp &nbsp &nbsp &nbsp <u>ElementIDs</u> In Current Model: " & ElementIDsCurrentModel & ""
                    Else
                        CurrentViewClashType.ClashType = "(" & count & ") <b>" & ClashType & "</b>" &
                            "<br> &nbsp &nbsp &nbsp &nbsp &nbsp &nbsp <u>ElementIDs</u> In Current Model: " & ElementIDsCurrentModel &
                            "  [Linked ElementIDs: " & ElementIDsLinkedModel & "]"
                    End If
                    If UserIDsLinkedModel = "" Then
                        CurrentViewClashType.ClashType = CurrentViewClashType.ClashType &
                        "<br> &nbsp &nbsp &nbsp &nbsp &nbsp &nbsp <u>Element Creator IDs</u> In Current Model: " & UserIDsCurrentModel & ""
                    Else
                        CurrentViewClashType.ClashType = CurrentViewClashType.ClashType &
                        "<br> &nbsp &nbsp &nbsp &nbsp &nbsp &nbsp <u>Element Creator IDs</u> In Current Model: " & UserIDsCurrentModel &
                        "  [Linked Element Creator IDs: " & UserIDsLinkedModel & "]"
                    End If
                    CompiledListOfAllClashTypesPerView.Add(CurrentViewClashType)
                End If
                count = 0
                ElementIDsCurrentModel = ""
                ElementIDsLinkedModel = ""
                UserIDsCurrentModel = ""
                UserIDsLinkedModel = ""
            End If

            ' IDs are joined with "; ", and an ID already in the list is not added again.
            For Each EIDIncurrentMod As ElementId In currentitem.InvolvedElementIDs
                ' IDs are compared as text. Split on an empty string gives one empty entry, so the
                ' first ID is always added.
                If Split(ElementIDsCurrentModel, "; ").Contains(EIDIncurrentMod.ToString) = False Then
                    If ElementIDsCurrentModel = "" Then
                        ElementIDsCurrentModel = EIDIncurrentMod.ToString
                    Else
                        ElementIDsCurrentModel = ElementIDsCurrentModel & "; " & EIDIncurrentMod.ToString
                    End If
                End If
            Next

            For Each EIDIncurrentLinkMod As ElementId In currentitem.InvolvedLinkedElementIDs
                If Split(ElementIDsLinkedModel, "; ").Contains(EIDIncurrentLinkMod.ToString) = False Then
                    If ElementIDsLinkedModel = "" Then
                        ElementIDsLinkedModel = EIDIncurrentLinkMod.ToString
                    Else
                        ElementIDsLinkedModel = ElementIDsLinkedModel & "; " & EIDIncurrentLinkMod.ToString
                    End If
                End If
            Next

            For Each UserIDIncurrentMod As String In currentitem.InvolvedUserIDs
                If Split(UserIDsCurrentModel, "; ").Contains(UserIDIncurrentMod) = False Then
                    If UserIDsCurrentModel = "" Then
                        UserIDsCurrentModel = UserIDIncurrentMod
                    Else
                        UserIDsCurrentModel = UserIDsCurrentModel & "; " & UserIDIncurrentMod
                    End If
                End If
            Next
            For Each UserIDIncurrentLinkMod As String In currentitem.InvolvedLinkedUserIDs
                If Split(UserIDsLinkedModel, "; ").Contains(UserIDIncurrentLinkMod) = False Then
                    If UserIDsLinkedModel = "" Then
                        UserIDsLinkedModel = UserIDIncurrentLinkMod
                    Else
                        UserIDsLinkedModel = UserIDsLinkedModel & "; " & UserIDIncurrentLinkMod
                    End If
                End If
            Next

            ' count is the number of records in the group. Three records for "Level 1" / "Ducts
            ' vs. Walls" produce one line starting "(3) Ducts vs. Walls".
            count = count + 1
            ViewName = currentitem.ViewName
            ClashType = currentitem.ClashType


        Next
        ' Flushes the last group, which the loop never closes. DisplayClashDetailedReport calls
        ' this only when there is at least one record, so the group is never empty.
        Dim FinalCurrentViewClashType As New ClashTypesPerView
        FinalCurrentViewClashType.ViewName = ViewName
        If ElementIDsLinkedModel = "" Then
            FinalCurrentViewClashType.ClashType = "(" & count & ") <b>" & ClashType & "</b>" &
                "<br> &nbsp &nbsp &nbsp &nbsp &nbsp &nbsp <u>ElementIDs</u> In Current Model: " & ElementIDsCurrentModel & ""
        Else
            FinalCurrentViewClashType.ClashType = "(" & count & ") <b>" & ClashType & "</b>" &
                "<br> &nbsp &nbsp &nbsp &nbsp &nbsp &nbsp <u>ElementIDs</u> In Current Model: " & ElementIDsCurrentModel &
                "  [Linked ElementIDs: " & ElementIDsLinkedModel & "]"
        End If
        If UserIDsLinkedModel = "" Then
            FinalCurrentViewClashType.ClashType = FinalCurrentViewClashType.ClashType &
            "<br> &nbsp &nbsp &nbsp &nbsp &nbsp &nbsp <u>Element Creator IDs</u> In Current Model: " & UserIDsCurrentModel & ""
        Else
            FinalCurrentViewClashType.ClashType = FinalCurrentViewClashType.ClashType &
            "<br> &nbsp &nbsp &nbsp &nbsp &nbsp &nbsp <u>Element Creator IDs</u> In Current Model: " & UserIDsCurrentModel &
            "  [Linked Element Creator IDs: " & UserIDsLinkedModel & "]"
        End If
        CompiledListOfAllClashTypesPerView.Add(FinalCurrentViewClashType)

        ' The page is assembled by string concatenation. View names and IDs are inserted as they
        ' are, without HTML escaping.
        Dim MyText As String = "<HTML>"

        '/////////////////////////////////////////////BEGIN DISPLAY REPORT HEADER///////////////////////////////
        MyText = MyText & "<head><meta http-equiv=""Content-Type"" content=""text/html; charset=utf-8""><style type=""text/css"">BODY { border-style:none;} .RoundedShadow{border-radius: 14px;box-shadow: 4px 4px 10px #888888;}.SquareShadow{box-shadow: 4px 4px 10px #888888;} </style>"
        'Title of HTML
        MyText = MyText & "<TITLE>RF Display Clashes Detailed Results</TITLE></head>"
        MyText = MyText & "<BODY bgcolor=""#ffffff"">"
        'Header and text of LETTERHEAD
        MyText = MyText & "<div align=""center""><table bgcolor=""#ffffff"" style=""text-align: Left; width: 100%;"" border=""0"" cellpadding=""3"" cellspacing=""0"">"
        'Add header
        MyText = MyText & "<tbody>"
        ' ADD THE OTHER HEADER ELEMENTS
        MyText = MyText & "<tr>"
        MyText = MyText & "<td style=""width: 100%; vertical-align: CENTER;"">"

        MyText = MyText & "<h1 align=""center"" style=""font-family:Arial;font-size:11pt;font-weight:normal""><b>RF Display Clashes Detailed Results</b><BR><span style="" font-size:8pt; "">" & ThisModelName & "<BR>" &
            "<BR>" &
            "Clashes are now highlighted in the selected sheets/views.  Elements in a view that are involved in a clash are highlighted for visibility, even if the actual clash occurs outside of the view." &
        "<ul>" &
        "<li><span style='color: red;'><b>Red</b></span> = Clashing Element</li>" &
        "<li><span style='color: blue;'><b>Blue</b></span> = Clash Found - Local Model</li>" &
        "<li><span style='color: green;'><b>Green</b></span> = Clash Found - Linked Model</li>" &
        "</ul>" &
        " Print sheets or views (in color) with the clash results to have a visual representation of all the clashes.  <BR>" &
        "<B>REMINDER: OPEN THE TOOL AND CLEAR CLASH RESULTS IN VIEWS IN ORDER TO RESET VIEW GRAPHICS TO DEFAULTS.</B>" &
        "</span></h1>"
        MyText = MyText & "</td>"
        MyText = MyText & "</tr>"

        MyText = MyText & "<tr>"
        MyText = MyText & "<td style=""width: 100%; vertical-align: CENTER;"">"
        ' Shows the total number of clash records, not the number of grouped lines listed below.
        MyText = MyText & "<h1 align=""left"" style=""font-family:Arial;font-size:11pt;font-weight:normal""><b>CLASHES FOUND (" & ListOfAllClashTypesPerView.Count & ")</b><hr></h1>"
        MyText = MyText & "</td>"
        MyText = MyText & "</tr>"

        MyText = MyText & "<tr>"
        MyText = MyText & "<td style=""width: 100%; vertical-align: CENTER;"">"
        MyText = MyText & "<ul>"
        ' Views become outer list items with their clash types nested beneath. Because the records
        ' are sorted by view name, each view opens one outer item only.
        Dim PreviousViewName As String = ""
        For Each CurrentItem As ClashTypesPerView In CompiledListOfAllClashTypesPerView
            If CurrentItem.ViewName <> PreviousViewName Then
                If PreviousViewName <> "" Then
                    MyText = MyText & "</ul></li>"
                End If
                MyText = MyText & "<li>" & CurrentItem.ViewName & "<ul>"
            End If
            MyText = MyText & "<li>" & CurrentItem.ClashType & "</li>"
            PreviousViewName = CurrentItem.ViewName
        Next
        ' Closes the last view's nested list and the outer list. This runs even for a single view,
        ' because the final flush always adds one line.
        MyText = MyText & "</ul></li>"
        MyText = MyText & "</ul>"
        MyText = MyText & "</td>"
        MyText = MyText & "</tr>"
        MyText = MyText & "</tbody>"
        MyText = MyText & "</table>"

        Return MyText
    End Function
End Class
