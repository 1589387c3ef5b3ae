' Inserts views chosen in a grid from other Revit documents into the active document, and clears
' the preview pane when previews are turned off. The click handler first gathers the host's views
' and sheets. It then resolves each grid row to an open or newly opened source document and a
' matching view, grouping found views per source document and skipping any whose name and type
' already exist in the host. Each group is copied inside a single transaction, with drafting views
' placed on a sheet travelling with that sheet, and view-specific elements are then copied from
' each source view into its new copy. Progress, cancellation, unresolved rows and skipped names
' are reported through form controls and message boxes.
#Region "Imports"
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Math
Imports System.ComponentModel
Imports System.IO
Imports Autodesk.Revit.DB.Visual
Imports Color = Autodesk.Revit.DB.Color
Imports System
Imports System.DirectoryServices.AccountManagement
#End Region

Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

#Region "Class Variables"
    ''Global Variables needed throughout some of the classes.
#End Region

#Region "Insert Views"
    ''' <summary>
    ''' Resolves every grid row to a source view, groups the found views by source document, then
    ''' copies them into MyDoc. Sheet names are built as "SheetNumber: Name" wherever they are
    ''' compared, so they match the grid text; for example, sheet A101 named Plan becomes "A101:
    ''' Plan".
    ''' </summary>
    Private Sub ApplySelectedParametersButton_Click(sender As Object, e As EventArgs) Handles ApplySelectedParametersButton.Click

        ' Generate a List of All Views within this Document.
        Dim AllViewsErrorString As String = ""
        ' ExistingListOfViews reflects the host before any insertion, and views copied during this
        ' run are not added to it. Sheets are added by class in a second loop because the category
        ' query asks only for OST_Views.
        Dim ExistingListOfViews As New List(Of View)
        Dim AllViewsCollection As ICollection(Of Element) = ReturnElementCollectionFromCategory(
                                                                            BuiltInCategory.OST_Views, MyDoc)
        For Each ElementFromAllViews As Element In AllViewsCollection
            Dim ViewFromAllCheck = TryCast(ElementFromAllViews, View)
            ExistingListOfViews.Add(ViewFromAllCheck)
        Next
        For Each ElementFromAllSheets As Element In New FilteredElementCollector(MyDoc).OfClass(GetType(ViewSheet)).ToElements()
            ExistingListOfViews.Add(TryCast(ElementFromAllSheets, View))
        Next

        ' Each DocumentWithViewsToCopy pairs a source document with its queued views.
        ' ListOfBadDocsNoLoad remembers paths that failed to open, so later rows with the same
        ' path neither retry the open nor show the error again.
        Dim ListOfDocsWithViewsToCopyFrom As New List(Of DocumentWithViewsToCopy)
        Dim ListOfBadDocsNoLoad As New List(Of String)

        ' Cells 0 to 2 hold the view name, the ViewType enum text (for example "FloorPlan") and
        ' the full path of the source document. With zero rows nothing is queued, yet the
        ' transaction below still starts and commits with nothing copied, and the Done message
        ' still shows.
        Dim NumRows As Integer = DataGridViewInsertViewsSelected.Rows.Count 'Get a count of the Number of Rows
        If Not (NumRows = 0) Then
            For RowNumber As Integer = 0 To NumRows - 1
                Dim MyDocFound As Document = Nothing
                Dim ViewFoundFromDocument As View = Nothing
                Dim CurrentRow As DataGridViewRow = DataGridViewInsertViewsSelected.Rows(RowNumber)
                Dim ViewName As String = CurrentRow.Cells(0).Value
                Dim ViewTypeName As String = CurrentRow.Cells(1).Value
                Dim DocumentPathName As String = CurrentRow.Cells(2).Value
                'Find a Document that has this Path
                For Each DocFromMyApp As Document In MyApp.Application.Documents
                    ' There is no Exit For here, so if several open documents report the same
                    ' path, the last one enumerated is used.
                    If DocumentPathName = DocFromMyApp.PathName Then
                        MyDocFound = DocFromMyApp
                    End If
                Next
                ' A document is opened from disk only when no open document matched, the file
                ' exists and the path has not already failed to load.
                If MyDocFound Is Nothing And File.Exists(DocumentPathName) And _
                    Not (ListOfBadDocsNoLoad.Contains(DocumentPathName)) Then
                    Try
                        MyDocFound = RevitCommandData.Application.Application.OpenDocumentFile(DocumentPathName)
                    Catch NewException As Exception
                        ListOfBadDocsNoLoad.Add(DocumentPathName)
                        MsgBox("The following document failed to load: " & DocumentPathName & vbNewLine _
                               & NewException.Message, , "Load Failed")
                    End Try
                End If
                'Look through MyDocFound and find the View matching the ViewName and ViewType
                If Not MyDocFound Is Nothing Then
                    Dim FilterByViewCategory2 As ElementFilter
                    FilterByViewCategory2 = New ElementCategoryFilter(BuiltInCategory.OST_Sheets)
                    ' The OR filter gathers sheets, schedules and ordinary views from the source
                    ' document, and WhereElementIsNotElementType drops type elements from the
                    ' result.
                    Dim LogicFilter As ElementFilter = New LogicalOrFilter(FilterByViewCategory2, New LogicalOrFilter(New ElementCategoryFilter(BuiltInCategory.OST_Schedules),
                                                                           New ElementCategoryFilter(BuiltInCategory.OST_Views)))
                    Dim AllDocViewsCollection As IList(Of Element) = New FilteredElementCollector(MyDocFound) _
                                                                            .WherePasses(LogicFilter).WhereElementIsNotElementType().ToElements()
                    For Each AllDocViewFromCollection As Element In AllDocViewsCollection
                        Dim ViewOfCollection = TryCast(AllDocViewFromCollection, View)
                        Dim ViewNameOfCollection As String = ViewOfCollection.Name
                        ' A row matches only when both the built name and the ViewType text equal
                        ' the cells, and the first match ends the search.
                        If ViewOfCollection.ViewType = ViewType.DrawingSheet Then
                            Dim ViewOfSheet = TryCast(ViewOfCollection, ViewSheet)
                            ViewNameOfCollection = ViewOfSheet.SheetNumber & ": " & ViewOfCollection.Name
                        End If
                        If ViewNameOfCollection = ViewName And _
                                ViewOfCollection.ViewType.ToString() = ViewTypeName Then
                            ViewFoundFromDocument = ViewOfCollection
                            Exit For
                        End If
                    Next
                    If Not ViewFoundFromDocument Is Nothing Then
                        'Find a DocumentWithViewsToCopy in ListOfDocsWithViewsToCopyFrom that matches the MyDocFound.
                        'If Exists, then use that
                        Dim MyDocWithViewsEmpty As New DocumentWithViewsToCopy
                        For Each DocWithViews As DocumentWithViewsToCopy In ListOfDocsWithViewsToCopyFrom
                            If DocWithViews.DocumentToCopyFrom.Equals(MyDocFound) Then
                                MyDocWithViewsEmpty = DocWithViews
                                Exit For
                            End If
                        Next
                        'If Null then set equal to MyDocFound
                        If MyDocWithViewsEmpty.DocumentToCopyFrom Is Nothing Then
                            MyDocWithViewsEmpty.DocumentToCopyFrom = MyDocFound
                        End If
                        'Look at MyDocWithViewsEmpty.MyListOfViews and add ViewFoundFromDocument if not present
                        Dim MyNewListOfViews = New List(Of View)
                        ' MyListOfViews is Nothing on a fresh entry, so a new list is created;
                        ' otherwise the existing list is extended.
                        If Not (MyDocWithViewsEmpty.MyListOfViews Is Nothing) Then
                            MyNewListOfViews = MyDocWithViewsEmpty.MyListOfViews
                        End If
                        ' Two checks decide whether the view is queued. It must not already be
                        ' queued for this document, and no host view or sheet may have the same
                        ' name and type. A repeat within the queue is dropped silently, while a
                        ' host clash adds an "Existing View Skipped" line to the final message.
                        Dim ViewIsDuplicate As Boolean = False
                        For Each ViewAlreadyOnList As View In MyNewListOfViews
                            If ViewAlreadyOnList.Equals(ViewFoundFromDocument) Then
                                ViewIsDuplicate = True
                                Exit For
                            End If
                        Next
                        'Check that Name is not a duplicate of an Existing Name within the Host Document
                        If Not ViewIsDuplicate Then
                            For Each ExistingView As View In ExistingListOfViews
                                Dim ExistingViewName As String = ExistingView.Name
                                Dim ExistingSheet = TryCast(ExistingView, ViewSheet)
                                If Not ExistingSheet Is Nothing Then
                                    ExistingViewName = ExistingSheet.SheetNumber & ": " & ExistingView.Name
                                End If
                                If ExistingViewName = ViewName And ExistingView.ViewType.ToString = ViewTypeName Then
                                    ViewIsDuplicate = True
                                    Exit For
                                End If
                            Next

                            If Not ViewIsDuplicate Then
                                MyNewListOfViews.Add(ViewFoundFromDocument)
                            Else
                                AllViewsErrorString = AllViewsErrorString & vbNewLine & "● Existing View Skipped: " & ViewName
                            End If
                        End If
                        'Set the MyNewListOfViews back equal to MyDocWithViewsEmpty.MyListOfViews
                        MyDocWithViewsEmpty.MyListOfViews = MyNewListOfViews

                        'If it IS in MyDocWithViewsEmpty.MyListOfViews then skip and Add back to List ListOfDocsWithViewsToCopyFrom
                        For Each DocWithViews2 As DocumentWithViewsToCopy In ListOfDocsWithViewsToCopyFrom
                            If DocWithViews2.DocumentToCopyFrom.Equals(MyDocFound) Then
                                ListOfDocsWithViewsToCopyFrom.Remove(DocWithViews2)
                                Exit For
                            End If
                        Next
                        ' Any entry for this document is removed before MyDocWithViewsEmpty is
                        ' added, which keeps at most one entry per document. An existing entry
                        ' therefore moves to the end of the list, and this changes the order in
                        ' which documents are copied.
                        ListOfDocsWithViewsToCopyFrom.Add(MyDocWithViewsEmpty)
                    End If
                End If
                'Change the Font Color of the List of Views
                If ViewFoundFromDocument Is Nothing Then
                    ' Red text marks rows whose view could not be resolved: the document was not
                    ' open, could not be loaded, or has no view with that name and type. Rows
                    ' skipped as host duplicates keep their normal color.
                    CurrentRow.Cells(0).Style.ForeColor = System.Drawing.Color.Red
                    CurrentRow.Cells(1).Style.ForeColor = System.Drawing.Color.Red
                    CurrentRow.Cells(2).Style.ForeColor = System.Drawing.Color.Red
                    MissingFileLabel.Visible = True
                End If
            Next

        End If

        ' All copying happens in one transaction on MyDoc. The button is disabled meanwhile, so it
        ' cannot be clicked while DoEvents runs. If Start does not return Started, nothing is
        ' copied, but the button is still re-enabled and the Done message still shows.
        Using MyTran As New Transaction(MyDoc, "Insert Views")
        Dim MyTransform As Transform = Transform.Identity
        ApplySelectedParametersButton.Enabled = False
        If MyTran.Start() = TransactionStatus.Started Then
            'Try to Copy MyDocWithViewsEmpty.MyListOfViews and [possibly] remove any ViewPorts that are Redundant
            'and cannot be wholly activated.
            Dim CopyOptionsDup = New CopyPasteOptions()
            ' MyCopyHandler is registered as the handler Revit calls when copied types share names
            ' with types already in MyDoc. The same options object is reused for both the view
            ' copies and the detail-element copies.
            CopyOptionsDup.SetDuplicateTypeNamesHandler(New MyCopyHandler()
                                                        )
            'Get the Total Number of Views to be Copied/Inserted
            Dim TotalViewsToBeInserted As Integer = 0
            ' Maximum equals the number of queued views. The bar is incremented once before each
            ' view, so it reaches Maximum when the last view starts; for example, 3 views spread
            ' over two documents give steps 1, 2 and 3.
            For Each DocWithViews As DocumentWithViewsToCopy In ListOfDocsWithViewsToCopyFrom
                TotalViewsToBeInserted += DocWithViews.MyListOfViews.Count
            Next

            ProgressBottomLabel.Text = "Inserting Views.."
            ProgressBarBottom.Maximum = TotalViewsToBeInserted
            ProgressBottomLabel.Visible = True
            ProgressBarBottom.Visible = True
            ProgressBottomLabel.Refresh()
            ProgressCancelButton.Visible = True
            ProgressBarBottom.Value = 0

            For Each DocWithViews2 As DocumentWithViewsToCopy In ListOfDocsWithViewsToCopyFrom
                Dim MyDocumentToCopyFrom As Document = DocWithViews2.DocumentToCopyFrom
                For Each CopiedView As View In DocWithViews2.MyListOfViews
                    'Progress Bar Jazz Starts here.
                    ProgressBarBottom.Value = ProgressBarBottom.Value + 1
                    ProgressBarBottom.Refresh()
                    ' DoEvents lets the form process pending messages, repainting the bar and
                    ' handling clicks, before HasCancelled is read.
                    Windows.Forms.Application.DoEvents()
                    If HasCancelled = True Then
                        MsgBox("User Cancelled.", , "User Cancelled")
                        ProgressCancelButton.Visible = False
                        ' Exit For leaves the current document's views, and the check after this
                        ' loop stops the remaining documents. Views already copied
                        ' stay in the transaction and are committed.
                        Exit For
                    End If
                    'Set this Variable to Store the Views to be Copied.  These may include DependentViews.
                    Dim IdsOfViewsToCopy As New List(Of ElementId)
                    ' For a sheet, only drafting views placed on it are copied along with it;
                    ' other placed view types are not added to the ids. A drafting view whose name
                    ' and type match a host view only adds a message line and is still copied.
                    If CopiedView.ViewType = ViewType.DrawingSheet Then
                        Dim CopiedSheet = TryCast(CopiedView, ViewSheet)
                        Dim ListOfViewsOnSheet As HashSet(Of ElementId) = CopiedSheet.GetAllPlacedViews()
                        For Each ViewOnSheetId As ElementId In ListOfViewsOnSheet
                            'Check that View is actually present in Linked Doc.
                            Dim ViewObjectOnSheet As Element = CopiedView.Document.GetElement(ViewOnSheetId)
                            If Not ViewObjectOnSheet Is Nothing Then
                                Dim ViewElementOnSheet = TryCast(ViewObjectOnSheet, View)
                                If Not ViewElementOnSheet Is Nothing Then
                                    If ViewElementOnSheet.ViewType = ViewType.DraftingView Then
                                        'We have to check if there is already an existing DraftingView on this sheet
                                        Dim BreakLoopIfMatch As Boolean = False
                                        For Each ExistingView As View In ExistingListOfViews
                                            If ExistingView.Name = ViewElementOnSheet.Name And ExistingView.ViewType = ViewElementOnSheet.ViewType Then
                                                AllViewsErrorString = AllViewsErrorString & vbNewLine & "● View placed on sheet is a duplicate of existing view: " & ViewElementOnSheet.Name
                                                Exit For
                                            End If
                                        Next
                                        IdsOfViewsToCopy.Add(ViewOnSheetId)
                                    End If
                                End If
                            End If
                        Next
                    End If
                    'Add to Hosts Model, Views that are OnSheets to Copy
                    IdsOfViewsToCopy.Add(CopiedView.Id)
                    'Make sure the List is not empty.  If it is, do not attempt to copy
                    If IdsOfViewsToCopy.Count > 0 Then
                        Dim MyNewListOfCopiedIDs As List(Of ElementId) = Nothing
                        Try
                            ' The view and any collected drafting views go to MyDoc in one call
                            ' with the identity transform. If the call throws, a message names the
                            ' view and MyNewListOfCopiedIDs stays Nothing, so the detail copy is
                            ' skipped for this view only.
                            MyNewListOfCopiedIDs = ElementTransformUtils.CopyElements(MyDocumentToCopyFrom, IdsOfViewsToCopy,
                                                      MyDoc, MyTransform,
                                                      CopyOptionsDup)


                        Catch CopyException As Exception
                            MsgBox("Error on copying: " & CopiedView.Name & ", " & CopyException.Message, ,
                                   "Could not Insert Item")
                        End Try
                        If Not MyNewListOfCopiedIDs Is Nothing Then
                            ' Each new element in MyDoc is matched back to its source view by view
                            ' type and by name. The new name may equal the source name or be the
                            ' source name plus one trailing character; for example, a copy named
                            ' "Detail A2" matches source "Detail A".
                            For Each ViewCopyId As ElementId In MyNewListOfCopiedIDs
                                Dim WholeElement As Element = MyDoc.GetElement(ViewCopyId)
                                If Not WholeElement Is Nothing Then
                                    Dim ViewMain = TryCast(WholeElement, View)

                                    Dim SameNameView As View = Nothing
                                    For Each ViewToCopy As ElementId In IdsOfViewsToCopy
                                        Dim CopiedCompareElement As Element = CopiedView.Document.GetElement(ViewToCopy)
                                        Dim ViewCopyCompare As View = TryCast(CopiedCompareElement, View)
                                        If Not ViewMain Is Nothing AndAlso (ViewMain.Name = ViewCopyCompare.Name Or ViewMain.Name.Substring(0, ViewMain.Name.Length - 1) = ViewCopyCompare.Name) AndAlso _
                                            ViewMain.ViewType = ViewCopyCompare.ViewType Then
                                            SameNameView = ViewCopyCompare
                                            Exit For
                                        End If
                                    Next
                                    If Not SameNameView Is Nothing Then
                                        Dim ElementIdList As New List(Of ElementId)
                                        Dim ListOfElementsInView As New List(Of Element)
                                        ' The collector scoped to the source view returns the
                                        ' elements in that view. Only view-specific elements with
                                        ' a category are kept, so model elements are left out, and
                                        ' on sheets viewports are left out as well.
                                        Dim FindView As FilteredElementCollector = New FilteredElementCollector(SameNameView.Document, SameNameView.Id)
                                        ListOfElementsInView = FindView.ToElements
                                        For Each SingleElement As Element In ListOfElementsInView
                                            If SingleElement.ViewSpecific And Not SingleElement.Category Is Nothing Then
                                                If SameNameView.ViewType() = ViewType.DrawingSheet Then
                                                    Dim SingleViewPort As Viewport = TryCast(SingleElement, Viewport)
                                                    If SingleViewPort Is Nothing Then
                                                        ElementIdList.Add(SingleElement.Id)
                                                    Else
                                                        Dim BlahOui As String = "Skipping viewports which already get created on sheets"
                                                    End If
                                                Else
                                                    ElementIdList.Add(SingleElement.Id)
                                                End If
                                            End If
                                        Next
                                        If ElementIdList.Count > 0 And Not ViewMain Is Nothing Then
                                            Try
                                                ' This overload copies the elements from the source
                                                ' view into the new view in MyDoc. A failure is
                                                ' caught and ignored, so the remaining views still
                                                ' get their details copied.
                                                ElementTransformUtils.CopyElements(SameNameView, ElementIdList, ViewMain, MyTransform, CopyOptionsDup)
                                            Catch ex3 As Exception
                                                Dim stringCatch As String = ""
                                            End Try
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End If
                Next
                If HasCancelled = True Then
                    Exit For
                End If
            Next

            ' The progress controls are hidden and HasCancelled is reset, so the next run starts
            ' uncancelled.
            ProgressBottomLabel.Text = "Finishing..."
            ProgressBarBottom.Value = 0
            ProgressBottomLabel.Visible = False
            ProgressBarBottom.Visible = False
            HasCancelled = False
            ProgressCancelButton.Visible = False

            MyTran.Commit()
        End If
        End Using
        ApplySelectedParametersButton.Enabled = True
        ' The Done message appends every line collected in AllViewsErrorString; when nothing was
        ' skipped, it shows only the main sentence.
        MsgBox("Done inserting views.  Check your Project Browser for the newly created views." & vbNewLine & AllViewsErrorString, ,
               "Finished Inserting Views")
        RefreshProjectViewsLists(ManageViewportLocationsCheckBox.Checked)

    End Sub


    Private Sub CheckBoxShowPreviews_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxShowPreviews.CheckedChanged

        ' Turning previews on builds them through GeneratePreviewsOfSelectedViews.
        If CheckBoxShowPreviews.Checked Then
            GeneratePreviewsOfSelectedViews()
        Else
            ' Turning previews off replaces the browser content with a blank page that holds only
            ' style rules and no visible content, which clears any previews shown before.
            WebBrowser2.Navigate("about:blank")
            WebBrowser2.Document.OpenNew(True)
            Dim HtmlString As String
            'construct the html
            HtmlString = "<HTML>"
            HtmlString = HtmlString & "<head><meta http-equiv=""Content-Type"" content=""text/html; charset=utf-8""><style type=""text/css"">BODY { border-style:solid;} .RoundedShadow{border-radius: 14px;box-shadow: 4px 4px 10px #888888;}.SquareShadow{box-shadow: 4px 4px 10px #888888;} </style>"
            HtmlString = HtmlString & "</BODY></HTML>"
            WebBrowser2.Document.Write(HtmlString)
        End If
    End Sub

#End Region

End Class
