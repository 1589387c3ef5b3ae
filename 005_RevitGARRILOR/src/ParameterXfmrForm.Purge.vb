' Deletes whole categories of elements from the open Revit model and supports that with a few
' helpers. The purge handler asks for confirmation, then opens one transaction, checks each entry
' ticked in PurgeItemsListBox, collects matching elements from MyDoc into a single shared list,
' deletes them one by one, and commits. Collection for every ticked category finishes before any
' deletion starts. The select-all and select-none handlers only change which checklist branches
' the purge runs. The remaining functions gather loaded linked documents, return the non-type
' elements of a category, and read preset names from a settings file.
Imports System.IO
Imports System.Management
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI.Selection

Partial Public Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form

    Private Sub PurgeButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PurgeButton.Click
        Dim MyDialogResult As DialogResult
        ' Because the default button is Button1 (Yes), pressing Enter confirms the purge.
        MyDialogResult = MessageBox.Show("WARNING: Purging categories should not be done in a live model." & vbCrLf & vbCrLf & "Are you sure you want to delete elements from the selected categories?",
                                         "Confirm Purge",
                                         MessageBoxButtons.YesNoCancel,
                                         MessageBoxIcon.Question,
                                         MessageBoxDefaultButton.Button1)
        ' Both No and Cancel end here, before the transaction starts, so the model is left
        ' unchanged.
        If MyDialogResult <> System.Windows.Forms.DialogResult.Yes Then
            MsgBox("Cancelled by user.", , "Cancelled")
            Exit Sub
        End If
        Dim collector = New FilteredElementCollector(MyDoc)
        Dim t As Transaction

        ' A single transaction wraps every deletion, so the outer Catch can roll back all of them
        ' together.
        t = New Transaction(MyDoc, "Purge Categories")
        t.Start()
        Try
            ' Despite its name, this list holds Element objects. Each branch below calls Contains
            ' before Add, so the same object is not listed twice when two ticked categories
            ' overlap. Every branch also tests its checklist entry by exact text, so the strings
            ' must match the list box items character for character.
            Dim listofIDstoremove As New List(Of Element)

            ' Queues non-template 3D views other than the active view. It keeps the view named
            ' exactly "{3D}" and remembers the first view whose name contains "{3D".
            If PurgeItemsListBox.CheckedItems.Contains("3D Views (except default)") = True Then
                Dim collector_3DView As New FilteredElementCollector(MyDoc)
                Dim filter_3DView As New ElementCategoryFilter(BuiltInCategory.OST_Views)
                Dim col_3DView As ICollection(Of Element) = collector_3DView.WherePasses(filter_3DView).ToElements()
                Dim MyBadElement As Element = Nothing
                Dim SkipThisOneFlag As Boolean = False
                For Each elem In col_3DView
                    If TypeOf elem Is View3D Then
                        Dim View3D As View3D = TryCast(elem, View3D)
                        If Not View3D.IsTemplate Then
                            If View3D.Name = "{3D}" Then
                                SkipThisOneFlag = True
                            Else
                                ' The view open as the active view is never queued here, and every
                                ' view branch below makes the same check.
                                If Not View3D.Id = MyDoc.ActiveView.Id Then
                                    If listofIDstoremove.Contains(elem) = False Then
                                        listofIDstoremove.Add(elem)
                                    End If
                                End If
                            End If
                            ' InStr returns a position, and a Boolean True is -1 when combined
                            ' with And. For example, InStr("{3D - user}", "{3D") is 1, and 1 And
                            ' -1 is 1, which counts as true. A name without "{3D" gives 0, which
                            ' counts as false.
                            If (InStr(View3D.Name, "{3D", CompareMethod.Binary) And (MyBadElement Is Nothing)) Then
                                MyBadElement = elem
                            End If
                        End If
                    End If
                Next
                ' When no view is named exactly "{3D}", the first "{3D"-style view is taken back
                ' off the list so that one default-style 3D view survives. If that view was the
                ' active view, it was never added, and Remove does nothing.
                If Not SkipThisOneFlag And Not (MyBadElement Is Nothing) Then
                    listofIDstoremove.Remove(MyBadElement)
                End If
            End If
            ' ViewSection covers several view kinds, so the ViewType test keeps only true
            ' sections. The Elevation branch below uses the same class with ViewType.Elevation.
            If PurgeItemsListBox.CheckedItems.Contains("All Section Views") Then
                Dim collector_SectionView As New FilteredElementCollector(MyDoc)
                Dim filter_SectionView As New ElementCategoryFilter(BuiltInCategory.OST_Views)
                Dim col_SectionView As ICollection(Of Element) = collector_SectionView.WherePasses(filter_SectionView).ToElements()
                For Each elem In col_SectionView
                    If TypeOf elem Is ViewSection Then
                        Dim ViewSection As Autodesk.Revit.DB.ViewSection = TryCast(elem, ViewSection)
                        If Not ViewSection.IsTemplate And ViewSection.ViewType = ViewType.Section Then
                            If Not ViewSection.Id = MyDoc.ActiveView.Id Then
                                If listofIDstoremove.Contains(elem) = False Then
                                    listofIDstoremove.Add(elem)
                                End If
                            End If
                        End If
                    End If
                Next
            End If
            ' Every ImportInstance element is queued, with no check on how the CAD file was
            ' brought in.
            If PurgeItemsListBox.CheckedItems.Contains("CAD Links") Then
                Dim collector_CADLink As New FilteredElementCollector(MyDoc)
                Dim filter_CADLink As New ElementClassFilter(GetType(ImportInstance))
                Dim col_CADLink As ICollection(Of Element) = collector_CADLink.WherePasses(filter_CADLink).ToElements()
                For Each elem In col_CADLink
                    If listofIDstoremove.Contains(elem) = False Then
                        listofIDstoremove.Add(elem)
                    End If
                Next
            End If
            If PurgeItemsListBox.CheckedItems.Contains("Drafting Views") Then
                Dim collector_DraftingView As New FilteredElementCollector(MyDoc)
                Dim filter_DraftingView As New ElementCategoryFilter(BuiltInCategory.OST_Views)
                Dim col_DraftingView As ICollection(Of Element) = collector_DraftingView.WherePasses(filter_DraftingView).ToElements()
                For Each elem In col_DraftingView
                    If TypeOf elem Is ViewDrafting Then
                        Dim ViewDrafting As ViewDrafting = TryCast(elem, ViewDrafting)
                        If Not ViewDrafting.IsTemplate Then
                            If Not ViewDrafting.Id = MyDoc.ActiveView.Id Then
                                If listofIDstoremove.Contains(elem) = False Then
                                    listofIDstoremove.Add(elem)
                                End If
                            End If
                        End If
                    End If
                Next
            End If
            ' DWF files are found through the document's external file references rather than
            ' through a category. Only references of type DWFMarkup whose visible path ends in
            ' ".dwf" or ".dwfx" are queued. EndsWith is case-sensitive here, so a path ending in
            ' ".DWF" is not matched.
            If PurgeItemsListBox.CheckedItems.Contains("DWF Links") Then
                Dim allLinks As ICollection(Of ElementId) = ExternalFileUtils.GetAllExternalFileReferences(MyDoc)
                For Each linkId In allLinks
                    Dim MyElement As Element = MyDoc.GetElement(linkId)
                    Dim ExFileRef As ExternalFileReference = ExternalFileUtils.GetExternalFileReference(MyDoc, linkId)
                    ' Test whether it's a Link
                    Dim linkType = ExFileRef.ExternalFileReferenceType
                    If linkType = ExternalFileReferenceType.DWFMarkup Then
                        Dim path As ModelPath = ExFileRef.GetPath()
                        Dim userVisiblePath As String = ModelPathUtils.ConvertModelPathToUserVisiblePath(path)
                        If userVisiblePath.EndsWith(".dwf") OrElse userVisiblePath.EndsWith(".dwfx") Then
                            If listofIDstoremove.Contains(MyElement) = False Then
                                listofIDstoremove.Add(MyElement)
                            End If
                        End If
                    End If
                Next
            End If
            If PurgeItemsListBox.CheckedItems.Contains("Elevation Views") Then
                Dim collector_ElevationSectionView As New FilteredElementCollector(MyDoc)
                Dim filter_ElevationSectionView As New ElementCategoryFilter(BuiltInCategory.OST_Views)
                Dim col_ElevationSectionView As ICollection(Of Element) = collector_ElevationSectionView.WherePasses(filter_ElevationSectionView).ToElements()
                For Each elem In col_ElevationSectionView
                    If TypeOf elem Is Autodesk.Revit.DB.ViewSection Then
                        Dim ElevationSectionView As Autodesk.Revit.DB.ViewSection = TryCast(elem, Autodesk.Revit.DB.ViewSection)
                        If Not ElevationSectionView.IsTemplate And ElevationSectionView.ViewType = ViewType.Elevation Then
                            If Not ElevationSectionView.Id = MyDoc.ActiveView.Id Then
                                If listofIDstoremove.Contains(elem) = False Then
                                    listofIDstoremove.Add(elem)
                                End If
                            End If
                        End If
                    End If
                Next
            End If
            ' The legend test relies on the view type, because legends share the OST_Views
            ' category with all other views.
            If PurgeItemsListBox.CheckedItems.Contains("Legends") Then
                Dim collector_legend As New FilteredElementCollector(MyDoc)
                Dim filter_legend As New ElementCategoryFilter(BuiltInCategory.OST_Views)
                Dim col_legend As ICollection(Of Element) = collector_legend.WherePasses(filter_legend).ToElements()
                For Each elem As Element In col_legend
                    Dim legend As View = TryCast(elem, View)
                    If Not legend.IsTemplate And legend.ViewType = ViewType.Legend Then
                        If Not legend.Id = MyDoc.ActiveView.Id Then
                            If listofIDstoremove.Contains(elem) = False Then
                                listofIDstoremove.Add(elem)
                            End If
                        End If
                    End If
                Next
            End If
            ' The class filter picks up every ViewSchedule element. The template check and the
            ' active-view check are then applied to each one.
            If PurgeItemsListBox.CheckedItems.Contains("Schedules") Then
                Dim collector_Schedule As New FilteredElementCollector(MyDoc)
                Dim filter_Schedule As New ElementClassFilter(GetType(ViewSchedule))
                Dim col_Schedule As ICollection(Of Element) = collector_Schedule.WherePasses(filter_Schedule).ToElements()
                For Each elem As Element In col_Schedule
                    Dim schedule As ViewSchedule = TryCast(elem, ViewSchedule)
                    If Not schedule.IsTemplate Then
                        If Not schedule.Id = MyDoc.ActiveView.Id Then
                            If listofIDstoremove.Contains(elem) = False Then
                                listofIDstoremove.Add(elem)
                            End If
                        End If
                    End If
                Next
            End If
            ' The same pattern as schedules, here applied to sheets.
            If PurgeItemsListBox.CheckedItems.Contains("Sheets") Then
                Dim collector_Sheet As New FilteredElementCollector(MyDoc)
                Dim filter_Sheet As New ElementClassFilter(GetType(ViewSheet))
                Dim col_Sheet As ICollection(Of Element) = collector_Sheet.WherePasses(filter_Sheet).ToElements()
                For Each elem As Element In col_Sheet
                    Dim sheet As ViewSheet = TryCast(elem, ViewSheet)
                    If Not sheet.IsTemplate Then
                        If Not sheet.Id = MyDoc.ActiveView.Id Then
                            If listofIDstoremove.Contains(elem) = False Then
                                listofIDstoremove.Add(elem)
                            End If
                        End If
                    End If
                Next
            End If
            ' These are link types, not placed link instances. The type elements themselves are
            ' what get queued.
            If PurgeItemsListBox.CheckedItems.Contains("Revit Links") Then
                Dim collector_Link As New FilteredElementCollector(MyDoc)
                Dim filter_Link As New ElementClassFilter(GetType(RevitLinkType))
                Dim col_Link As ICollection(Of Element) = collector_Link.WherePasses(filter_Link).ToElements()
                For Each elem In col_Link
                    If listofIDstoremove.Contains(elem) = False Then
                        listofIDstoremove.Add(elem)
                    End If
                Next
            End If
            ' A section counts as unreferenced when its VIEWER_REFERENCING_SHEET value is an empty
            ' string. A section that shows a sheet number such as "A101" is kept. A missing
            ' parameter, or any exception while reading it, also queues the view, unless it is the
            ' active view.
            If PurgeItemsListBox.CheckedItems.Contains("Unreferenced Section Views") Then
                Dim collector_SectionView As New FilteredElementCollector(MyDoc)
                Dim filter_SectionView As New ElementCategoryFilter(BuiltInCategory.OST_Views)
                Dim col_SectionView As ICollection(Of Element) = collector_SectionView.WherePasses(filter_SectionView).ToElements()
                For Each elem In col_SectionView
                    If TypeOf elem Is ViewSection Then
                        Dim ViewSection As Autodesk.Revit.DB.ViewSection = TryCast(elem, ViewSection)
                        If Not ViewSection.IsTemplate And ViewSection.ViewType = ViewType.Section Then
                            Try
                                Dim MySectionBoxParameter As Parameter = ViewSection.Parameter(BuiltInParameter.VIEWER_REFERENCING_SHEET)
                                If Not MySectionBoxParameter Is Nothing Then
                                    If MySectionBoxParameter.AsString <> "" Then
                                    Else
                                        If Not ViewSection.Id = MyDoc.ActiveView.Id Then
                                            If listofIDstoremove.Contains(elem) = False Then
                                                listofIDstoremove.Add(elem)
                                            End If
                                        End If
                                    End If
                                Else
                                    If Not ViewSection.Id = MyDoc.ActiveView.Id Then
                                        If listofIDstoremove.Contains(elem) = False Then
                                            listofIDstoremove.Add(elem)
                                        End If
                                    End If
                                End If
                            Catch ex As System.Exception
                                If Not ViewSection.Id = MyDoc.ActiveView.Id Then
                                    If listofIDstoremove.Contains(elem) = False Then
                                        listofIDstoremove.Add(elem)
                                    End If
                                End If
                            End Try
                        End If
                    End If
                Next
            End If
            ' This branch makes two passes. The first pass records the family id behind the type
            ' of every placed non-type element whose type is a FamilySymbol. The second pass
            ' queues families that have no recorded id and that belong to a Model category.
            If PurgeItemsListBox.CheckedItems.Contains("Unused Families") Then
                Dim InUseFamilyList As New List(Of ElementId)
                Dim collector_element As New FilteredElementCollector(MyDoc)
                Dim col_element As ICollection(Of Element) = collector_element.WhereElementIsNotElementType().ToElements()
                For Each elem In col_element
                    Try
                        ' Elements whose type is not a FamilySymbol give Nothing here and are
                        ' ignored. Exceptions are swallowed, so an element that cannot be read
                        ' simply does not mark its family as in use.
                        Dim famInst As FamilySymbol = TryCast(MyDoc.GetElement(elem.GetTypeId()), FamilySymbol)
                        If Not famInst Is Nothing Then
                            InUseFamilyList.Add(famInst.Family.Id)
                        Else
                        End If
                    Catch ex As System.Exception
                        Dim test As String = ex.Message
                    End Try
                Next
                Dim collector_FamilyType As New FilteredElementCollector(MyDoc)
                Dim filter_FamilyType As New ElementClassFilter(GetType(Family))
                Dim col_FamilyType As ICollection(Of Element) = collector_FamilyType.WherePasses(filter_FamilyType).ToElements()
                Dim PurgeCandidate As New List(Of String)
                For Each elem In col_FamilyType
                    Dim MyFamily As Family = TryCast(elem, Family)
                    Dim MyCateoryname As String = MyFamily.FamilyCategory.Name
                    ' Families are skipped when their lower-cased category name contains any of
                    ' these substrings. For example, "Generic Annotations" contains "annot" and is
                    ' kept. "Furniture" matches nothing, so it goes on to the in-use and Model
                    ' checks.
                    If MyCateoryname.ToLower.Contains("curtain panel") _
                        Or MyCateoryname.ToLower.Contains("view") _
                        Or MyCateoryname.ToLower.Contains("elevation") _
                        Or MyCateoryname.ToLower.Contains("profile") _
                        Or MyCateoryname.ToLower.Contains("adaptive") _
                        Or MyCateoryname.ToLower.Contains("annot") _
                        Or MyCateoryname.ToLower.Contains("area") _
                        Or MyCateoryname.ToLower.Contains("line") _
                        Or MyCateoryname.ToLower.Contains("callout") _
                        Or MyCateoryname.ToLower.Contains("curve") _
                        Or MyCateoryname.ToLower.Contains("detail") _
                        Or MyCateoryname.ToLower.Contains("fill") _
                        Or MyCateoryname.ToLower.Contains("grid") _
                        Or MyCateoryname.ToLower.Contains("level") _
                        Or MyCateoryname.ToLower.Contains("analyt") _
                        Or MyCateoryname.ToLower.Contains("railing") _
                        Or MyCateoryname.ToLower.Contains("reference") _
                        Or MyCateoryname.ToLower.Contains("revision") _
                        Or MyCateoryname.ToLower.Contains("section") _
                        Or MyCateoryname.ToLower.Contains("site") _
                        Or MyCateoryname.ToLower.Contains("stair") _
                        Or MyCateoryname.ToLower.Contains("text") Then
                    Else
                        ' The test compares each family's own Id against the ids gathered in the
                        ' first pass.
                        If Not InUseFamilyList.Contains(elem.Id) Then
                            If MyFamily.FamilyCategory.CategoryType = CategoryType.Model Then
                                If Not listofIDstoremove.Contains(elem) Then
                                    listofIDstoremove.Add(elem)
                                    PurgeCandidate.Add(elem.Name)
                                End If
                            End If
                        End If
                    End If
                Next
            End If
            ' Group types are treated as in use when at least one placed group has that type id.
            ' Every GroupType with no placed group is queued.
            If PurgeItemsListBox.CheckedItems.Contains("Unused Groups") Then
                Dim InUseGroupList As New List(Of ElementId)
                Dim collector_element As New FilteredElementCollector(MyDoc)
                Dim filter_element As New ElementClassFilter(GetType(Group))
                Dim col_element As ICollection(Of Element) = collector_element.WherePasses(filter_element).ToElements()
                For Each elem In col_element
                    Dim MyGroup As Group = TryCast(elem, Group)
                    Try
                        InUseGroupList.Add(MyGroup.GetTypeId())
                    Catch ex As System.Exception
                        Dim test As String = ex.Message
                    End Try
                Next
                Dim collector_FamilyType As New FilteredElementCollector(MyDoc)
                Dim filter_FamilyType As New ElementClassFilter(GetType(GroupType))
                Dim col_FamilyType As ICollection(Of Element) = collector_FamilyType.WherePasses(filter_FamilyType).ToElements()
                For Each elem In col_FamilyType
                    If Not InUseGroupList.Contains(elem.Id) Then
                        If Not listofIDstoremove.Contains(elem) Then
                            listofIDstoremove.Add(elem)
                        End If
                    End If
                Next
            End If
            ' Deletion happens only after all collection is done. Each Delete has its own Try, so
            ' a failure on one element is ignored and the loop moves on to the rest.
            For Each elem In listofIDstoremove
                Try
                    If Not elem Is Nothing Then
                        MyDoc.Delete(elem.Id)
                    End If
                Catch ex As System.Exception
                    Dim testing As String = ""
                End Try
            Next
            ' This message appears only after Commit reports the changes as committed.
            If t.Commit() = TransactionStatus.Committed Then
                MsgBox("Completed Purge.", , "Completed Purge")
            Else
                MsgBox("Purge was not committed.", , "Error")
            End If
        Catch ex As System.Exception
            MsgBox(ex.Message, , "Error")
            t.RollBack()
        End Try
    End Sub
    ''' <summary>
    ''' Clears every checkbox, so the next purge runs no category branch.
    ''' </summary>
    Private Sub SelectNoneButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectNoneButton.Click
        Dim i As Integer
        For i = 0 To PurgeItemsListBox.Items.Count - 1
            PurgeItemsListBox.SetItemChecked(i, False)
        Next i
    End Sub
    ''' <summary>
    ''' Ticks every checkbox, so the next purge runs every category branch whose exact text appears
    ''' in the list.
    ''' </summary>
    Private Sub SelectAllButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectAllButton.Click
        Dim i As Integer
        For i = 0 To PurgeItemsListBox.Items.Count - 1
            PurgeItemsListBox.SetItemChecked(i, True)
        Next i
    End Sub
    ''' <summary>
    ''' Builds a set of the documents loaded behind RevitLinkInstance elements in the given
    ''' document. It returns an empty set when there are none.
    ''' </summary>
    Function GetLinkedDocuments(ByVal MyCurrentDocument As Document) As DocumentSet
        Dim MyDocumentSet As New DocumentSet
        Dim collectorTopo = New FilteredElementCollector(MyCurrentDocument)
        Dim LinkedDocList As New List(Of String)
        Dim Links As IList(Of Element) = collectorTopo.OfCategory(BuiltInCategory.OST_RvtLinks).OfClass(GetType(RevitLinkInstance)).ToElements
        For Each MyLink As Element In Links
            Try
                Dim TheLink As RevitLinkInstance = TryCast(MyLink, RevitLinkInstance)
                ' GetLinkDocument gives Nothing for a link that is not loaded, and such links are
                ' skipped.
                Dim LinkDoc As Document = TheLink.GetLinkDocument()
                If Not LinkDoc Is Nothing Then
                    ' Several instances can point to the same linked document. Each document's
                    ' hash code is stored as a string, through implicit conversion, so the
                    ' document is inserted only once.
                    If Not LinkedDocList.Contains(LinkDoc.GetHashCode) Then
                        MyDocumentSet.Insert(LinkDoc)
                        LinkedDocList.Add(LinkDoc.GetHashCode)
                    End If
                End If
            Catch ex As System.Exception
                Dim testing As String = ""
            End Try
        Next
        GetLinkedDocuments = MyDocumentSet
    End Function
    ''' <summary>
    ''' Returns the elements of the given category while leaving out its types.
    ''' </summary>
    Private Function ReturnElementCollectionFromCategory(ByVal CurrentCategory As BuiltInCategory, ByVal CurrentDocument As Document) As ICollection(Of Element)
        Dim collectorTopo = New FilteredElementCollector(CurrentDocument)
        Dim filterTopo As ElementCategoryFilter = New ElementCategoryFilter(CurrentCategory)
        ' Passing True inverts the class filter, so it passes only elements that are not
        ' ElementType. Combined with the category filter by AND, this yields instances of the
        ' category.
        Dim elemtypeFilter As ElementFilter = New ElementClassFilter(GetType(ElementType), True)
        Dim elemLogicalAndFilter As LogicalAndFilter = New LogicalAndFilter(filterTopo, elemtypeFilter)
        Dim elements As ICollection(Of Element) = collectorTopo.WherePasses(elemLogicalAndFilter).ToElements()
        ReturnElementCollectionFromCategory = elements
    End Function
    ''' <summary>
    ''' Returns the preset names found in the file. The list is empty when the file is not found.
    ''' </summary>
    Function GetListOfPTPresetsFromFile(INIPathToRead As String) As List(Of String)
        ' found from prfile read
        GetListOfPTPresetsFromFile = New List(Of String)
        ' Dir returns an empty string when no file matches the path, and then the function returns
        ' the empty list.
        If Dir(INIPathToRead) <> "" Then
            Dim PresetFileLines As Array
            Dim CollectionFromFile As New List(Of String)
            PresetFileLines = IO.File.ReadAllLines(INIPathToRead)
            CollectionFromFile.AddRange(PresetFileLines)
            Array.Clear(PresetFileLines, 0, PresetFileLines.Length)
            For LineCount = 0 To CollectionFromFile.Count - 1
                ' look for parameter transformer presets
                If InStr(CollectionFromFile(LineCount), "[ParameterTransformerPreset") Then
                    ' The name is read from fixed offset 28 up to "]=". This assumes the bracketed
                    ' prefix starts at the beginning of the line. For example, in
                    ' "[ParameterTransformerPreset_Walls]=x" the "]" is at index 33, so
                    ' Substring(28, 5) gives "Walls".
                    Dim HitCPosition As Integer = CollectionFromFile(LineCount).IndexOf("]=")
                    ' Requiring a position greater than 28 skips lines where the name would be
                    ' empty or where "]=" comes before the offset.
                    If HitCPosition > 28 Then
                        GetListOfPTPresetsFromFile.Add(CollectionFromFile(LineCount).Substring(28, HitCPosition - 28))
                    End If
                End If
            Next
        End If
    End Function
End Class
