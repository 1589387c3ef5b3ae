Imports System.Diagnostics
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.UI.Events
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Events
Imports System.IO
Imports System.Text
Imports Autodesk.Revit.DB.Structure
Imports System.Linq
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

''' <summary>
''' Transactions are manual, so every change below must happen inside a Transaction started here.
''' </summary>
<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.UsingCommandData)> _
Public Class PLinker
    Implements Autodesk.Revit.UI.IExternalCommand

    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As Long) As Long ' returns success

    ''' <summary>
    ''' Always returns Succeeded, including when the user cancels every prompt.
    ''' </summary>
    Public Function Execute(
                           ByVal revit As ExternalCommandData,
                           ByRef message As String,
                           ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute

        Dim uiapp As UIApplication = revit.Application
        Dim uidoc As UIDocument = uiapp.ActiveUIDocument
        Dim doc As Document = uiapp.ActiveUIDocument.Document

        Dim MyPlinkForm As PLink = New PLink(revit, message)
        HandlePlinkFormOpen(MyPlinkForm, doc, uiapp, uidoc)
        Return Result.Succeeded
    End Function

    ''' <summary>
    ''' The dialog is modal, so picking happens only after it closes. The form reports what it wants
    ''' through StatusCommand. Each pick pass re-shows the form with the result, and any other
    ''' status ends the loop.
    ''' </summary>
    Private Sub HandlePlinkFormOpen(MyPlinkForm As PLink, MyDoc As Document, MyApp As UIApplication, MyUIDoc As UIDocument)
        Dim DestIndex As Integer
        Do ' used to loop back only after match list has changed

            MyPlinkForm.ShowDialog()

            If MyPlinkForm.StatusCommand = "GetCreationLocation" Then
                ' Changing the status first means that if the form later closes without a new
                ' request, the next pass reaches Exit Do instead of repeating the creation.
                MyPlinkForm.StatusCommand = "DoneGetCreationLocation"
                DestIndex = -1  ' SET TO -1 which indicates not found
                ' now get the row of the matchline being processed 

                ' set the destination index
                For Each c As DataGridViewCell In MyPlinkForm.ParameterMatchesDataGridView.SelectedCells
                    DestIndex = c.RowIndex
                    Exit For
                Next

                If DestIndex <> -1 Then      ' if it is not -1 it is valid index and we are good to iterate 

                    ' updated version
                    Dim DestCategorystring As String, DestFamilystring As String, DestSymbolstring As String,
                        SetParameterstring, SetValuestring As String
                    DestCategorystring = "" : DestFamilystring = "" : DestSymbolstring = "" : SetParameterstring = "" : SetValuestring = ""
                    ' A blank first column selects the direction. The value comes from column 2,
                    ' the parameter from Elem1ParameterComboBox and the family from TreeView1.
                    ' Otherwise it comes from column 1, Elem2ParameterCombobox and TreeView2.
                    Dim FirstCellValue As String = MyPlinkForm.ParameterMatchesDataGridView.Rows(DestIndex).Cells(0).EditedFormattedValue
                    If FirstCellValue = "" Then
                        SetParameterstring = MyPlinkForm.Elem1ParameterComboBox.Text
                        SetValuestring = MyPlinkForm.ParameterMatchesDataGridView.Rows(DestIndex).Cells(2).EditedFormattedValue

                        ' copy info from the left k list to the right or Destination list

                        ' next lines are different than for the first text box which is source
                        ' in this text box, they pick the Category, family, then type.
                        ' and in reverse
                        If MyPlinkForm.TreeView1.SelectedNode.Level = 0 Then ' if only one it should select the category
                            ' so this needs to be changed to a selected Category
                            DestCategorystring = MyPlinkForm.TreeView1.SelectedNode.Text
                            MsgBox("Select a Family", 0, "Select a family in the Source TreeView above in order to create a new element.")
                            Continue Do
                        Else
                            If MyPlinkForm.TreeView1.SelectedNode.Level = 1 Then ' NOTE THESE NUMBERS ARE REVERSED
                                DestCategorystring = MyPlinkForm.TreeView1.SelectedNode.Parent.Text
                                DestFamilystring = MyPlinkForm.TreeView1.SelectedNode.Text
                            ElseIf MyPlinkForm.TreeView1.SelectedNode.Level = 2 Then ' NOTE THESE NUMBERS ARE REVERSED
                                DestCategorystring = MyPlinkForm.TreeView1.SelectedNode.Parent.Parent.Text
                                DestFamilystring = MyPlinkForm.TreeView1.SelectedNode.Parent.Text
                                DestSymbolstring = MyPlinkForm.TreeView1.SelectedNode.Text
                            End If
                        End If
                    Else
                        SetParameterstring = MyPlinkForm.Elem2ParameterCombobox.Text
                        SetValuestring = MyPlinkForm.ParameterMatchesDataGridView.Rows(DestIndex).Cells(1).EditedFormattedValue

                        ' copy info from right K list to the left or source list

                        ' next lines are different than for the first text box which is source
                        ' in this text box, they pick the Category, family, then type.
                        ' and in reverse
                        If MyPlinkForm.TreeView2.SelectedNode.Level = 0 Then ' if only one it should select the category
                            ' so this needs to be changed to a selected Category
                            DestCategorystring = MyPlinkForm.TreeView2.SelectedNode.Text
                            MsgBox("Select a Family", 0, "Select a family in the Destination TreeView above in order to create a new element.")
                            Continue Do
                        Else
                            If MyPlinkForm.TreeView2.SelectedNode.Level = 1 Then ' NOTE THESE NUMBERS ARE REVERSED
                                DestCategorystring = MyPlinkForm.TreeView2.SelectedNode.Parent.Text
                                DestFamilystring = MyPlinkForm.TreeView2.SelectedNode.Text
                            ElseIf MyPlinkForm.TreeView2.SelectedNode.Level = 2 Then ' NOTE THESE NUMBERS ARE REVERSED
                                DestCategorystring = MyPlinkForm.TreeView2.SelectedNode.Parent.Parent.Text
                                DestFamilystring = MyPlinkForm.TreeView2.SelectedNode.Parent.Text
                                DestSymbolstring = MyPlinkForm.TreeView2.SelectedNode.Text
                            End If
                        End If

                    End If

                    ' Types are collected from the active document only, even when the category
                    ' name was found in another open document.
                    Dim RvtSymbolList As List(Of Element) = New List(Of Element)
                    RvtSymbolList.Clear()

                    ' Retrieve Category Object from Category Name
                    Dim DestCategory As Category = GetCategoryFromString(DestCategorystring, MyApp)

                    Try
                        ' get plant 3D category family types
                        Dim isymbollist As ICollection(Of Element)
                        Dim collector As FilteredElementCollector = New FilteredElementCollector(MyDoc)
                        Dim catFilter As ElementCategoryFilter = New ElementCategoryFilter(DestCategory.Id)
                        Dim etypeFilter As ElementClassFilter = New ElementClassFilter(GetType(ElementType))
                        Dim cateTypeFilter As LogicalAndFilter = New LogicalAndFilter(catFilter, etypeFilter)
                        isymbollist = collector.WherePasses(cateTypeFilter).ToElements
                        ' add to Revit Symbol List
                        For Each e As Element In isymbollist
                            RvtSymbolList.Add(e)
                        Next
                    Catch ex As Exception
                        MsgBox("Unable to process selected category: " + DestCategorystring, 0, "Unable to Process Selected Category")
                        Continue Do
                    End Try

                    Dim MySelectedElement As Element = Nothing
                    Dim IsPlaceholder As Boolean = False
                    Dim IsLine As Boolean = False
                    Try
                        ' The fallbacks below run only when the category has no element types of
                        ' its own. Placeholder ducts and pipes take duct and pipe curve types. A
                        ' subcategory of Lines takes the graphics style that has the subcategory's
                        ' name.
                        If RvtSymbolList.Count = 0 Then
                            If DestCategory.Id.IntegerValue = CType(BuiltInCategory.OST_PlaceHolderDucts, Integer) Then
                                IsPlaceholder = True
                                Try
                                    ' get plant 3D category family types
                                    Dim isymbollist As ICollection(Of Element)
                                    Dim collector As FilteredElementCollector = New FilteredElementCollector(MyDoc)
                                    Dim catFilter As ElementCategoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_DuctCurves)
                                    Dim etypeFilter As ElementClassFilter = New ElementClassFilter(GetType(ElementType))
                                    Dim cateTypeFilter As LogicalAndFilter = New LogicalAndFilter(catFilter, etypeFilter)
                                    isymbollist = collector.WherePasses(cateTypeFilter).ToElements
                                    ' add to Revit Symbol List
                                    For Each e As Element In isymbollist
                                        RvtSymbolList.Add(e)
                                    Next
                                Catch ex As Exception
                                    Dim FoundText = "" ' nothing found
                                End Try
                            ElseIf DestCategory.Id.IntegerValue = CType(BuiltInCategory.OST_PlaceHolderPipes, Integer) Then
                                IsPlaceholder = True
                                Try
                                    ' get plant 3D category family types
                                    Dim isymbollist As ICollection(Of Element)
                                    Dim collector As FilteredElementCollector = New FilteredElementCollector(MyDoc)
                                    Dim catFilter As ElementCategoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_PipeCurves)
                                    Dim etypeFilter As ElementClassFilter = New ElementClassFilter(GetType(ElementType))
                                    Dim cateTypeFilter As LogicalAndFilter = New LogicalAndFilter(catFilter, etypeFilter)
                                    isymbollist = collector.WherePasses(cateTypeFilter).ToElements
                                    ' add to Revit Symbol List
                                    For Each e As Element In isymbollist
                                        RvtSymbolList.Add(e)
                                    Next
                                Catch ex As Exception
                                    Dim FoundText = "" ' nothing found
                                End Try
                            Else
                                ' GetCategoryFromString returns the subcategory for names of the
                                ' form "Parent: Sub". DestCategory.Name is then the subcategory
                                ' name alone, which is what GetLineStyleByName matches.
                                If Not DestCategory.Parent Is Nothing Then
                                    If DestCategory.Parent.Id.IntegerValue = CType(BuiltInCategory.OST_Lines, Integer) Then
                                        RvtSymbolList.Add(GetLineStyleByName(MyDoc, DestCategory.Name))
                                        IsLine = True
                                    End If
                                End If
                            End If
                        End If

                        For Each element As Element In RvtSymbolList
                            ' For placeholder and line-style categories the first entry is taken
                            ' without checking names.
                            If IsPlaceholder Then
                                ' since it is a placeholder the family loaded is the only one in the list so pick it
                                MySelectedElement = element
                                Exit For
                            ElseIf IsLine Then
                                ' since this is a line style, it only has one element and it is the line type.
                                MySelectedElement = element
                                Exit For
                            ElseIf TypeOf (element) Is FamilySymbol Then
                                Dim MyFamsym As FamilySymbol = TryCast(element, FamilySymbol)
                                ' if our family name matches MyFamSym then go
                                If MyFamsym.Family.Name = DestFamilystring And (MyFamsym.Name = DestSymbolstring Or DestSymbolstring = "") Then
                                    MySelectedElement = MyFamsym
                                    Exit For
                                End If
                            ElseIf TypeOf (element) Is ElementType Then
                                Dim myType As ElementType = TryCast(element, ElementType)
                                If myType.FamilyName = DestFamilystring And (myType.Name = DestSymbolstring Or DestSymbolstring = "") Then
                                    MySelectedElement = myType
                                    Exit For
                                End If
                            End If
                        Next

                    Catch ex As Exception
                        MsgBox("Unable to process or find selected family in current document: " + DestFamilystring, 0, "Unable to Process Selected Family")
                        Continue Do
                    End Try

                    ' write entries
                    If Not MySelectedElement Is Nothing Then
                        Dim MySetParamTransaction = New Transaction(MyDoc, "Parameter Linker Settings")
                        MySetParamTransaction.Start()
                        '''' variables are DestCategory and MySelectedElement
                        Try
                            ' This sets the type that placement uses for the category. Failures
                            ' are ignored, and placement still goes ahead.
                            MyDoc.SetDefaultFamilyTypeId(DestCategory.Id, MySelectedElement.Id)
                        Catch ex As Exception
                            Dim FoundText = "" ' nothing found
                        End Try
                        Try
                        Catch ex As Exception
                            Dim FoundText = "" ' nothing found
                        End Try
                        MySetParamTransaction.Commit()

                        ' set parameter value for new element placement
                        ' What needs to be done now is to set up an event listener that will watch
                        ' when an element is placed.  We then tell Revit to rebind the ribbon and then
                        ' when we detect a new element has been placed, we will pause for a couple of seconds
                        ' in a timer event and then do a send idle to post the windows escape keys a couple of times.
                        ' this will then prevent the second mode from being called and there should be adequate time
                        '
                        ' whether this efectively clears the placement mode is unkown but hopefully we get the best of both
                        ' worlds and we do not get one continuous placement mode loop here.

                        '
                        ' Add the event handler here and delay press esc twice

                        AddHandler MyApp.Application.DocumentChanged, AddressOf PressEscTwice

                        Dim Collector As FilteredElementCollector = New FilteredElementCollector(MyDoc)
                        ' This count is taken after the default-type commit and before placement.
                        ' GetElementsAfterIndex uses it here and in the idling handler to find the
                        ' elements placed afterwards.
                        Dim MyElementCount As Integer = Collector.WhereElementIsNotElementType().ToElements.Count

                        ' Detail Items are placed with PromptForFamilyInstancePlacement, which
                        ' returns only when the user ends the prompt. Cancelling raises an
                        ' exception, which is caught. The new elements are then written here in
                        ' the same pass.
                        If DestCategorystring = "Detail Items" Then
                            Dim myfamsym As FamilySymbol = TryCast(MySelectedElement, FamilySymbol)
                            Try
                                MyUIDoc.PromptForFamilyInstancePlacement(myfamsym, New PromptForFamilyInstancePlacementOptions())
                            Catch ex As Exception
                                Dim FoundText = "" ' nothing found
                            End Try
                            ' A prompt ended before anything was placed never raised the handler, so it is
                            ' taken off here.
                            RemoveHandler MyApp.Application.DocumentChanged, AddressOf PressEscTwice

                            ' now we need to get the new placed detail item
                            Dim MyElementList1 As List(Of Element) = GetElementsAfterIndex(MyElementCount, MyDoc)

                            Dim MySetParamTransaction1 = New Transaction(MyDoc, "Create Element Match")
                            MySetParamTransaction1.Start()
                            Dim MyGT As GeneralTools = New GeneralTools
                            For Each MyElement As Element In MyElementList1
                                MyGT.WriteElementParameters(MyElement, "Both", True, SetParameterstring, SetValuestring, MySetParamTransaction1, MyDoc, "BottomLeft")
                            Next
                            MySetParamTransaction1.Commit()
                            Continue Do
                        Else
                            ' handle normal families.  first lets try writing the default placement location file

                            Try
                                Dim FilePath As String
                                Dim FilePathA As String
                                FilePath = MyPlinkForm.GetPLinkFilePath()
                                ' The transfer file sits beside the maps file. The only difference
                                ' is that "ParameterLinkerMaps" in the path is replaced, and the
                                ' idling handler rebuilds the same path to read it.
                                FilePathA = FilePath.Replace("ParameterLinkerMaps", "ParameterLinkerDataTransfer")
                                ' IO declared statements
                                Dim FsA As FileStream = New FileStream(FilePathA, FileMode.Create, FileAccess.Write)
                                Using SwA As StreamWriter = New StreamWriter(FsA, System.Text.Encoding.Unicode)
                                ' writing statements in each column
                                SwA.WriteLine("[ParameterNameToSet]=" & SetParameterstring)
                                SwA.WriteLine("[ParameterValueToSet]=" & SetValuestring)
                                SwA.WriteLine("[NumberOfCurrentElements]=" & CStr(MyElementCount))
                                SwA.WriteLine("[CategoryOfNewElement]=" & DestCategorystring)
                                SwA.WriteLine("[FamilyOfNewElement]=" & DestFamilystring)

                                ' data below is from the first listbox or the linker main window

                                SwA.WriteLine("[SourceModelValue]=" & MyPlinkForm.Model1ComboBox.Text) ' not needed by app since name is source ID
                                SwA.WriteLine("[SourceTreeviewNodeName]=" & MyPlinkForm.TreeView1.SelectedNode.Name) ' need unique ID
                                SwA.WriteLine("[SourceParameterValue]=" & MyPlinkForm.Elem1ParameterComboBox.Text)


                                ' data below is from the second listbox or the linker main window
                                SwA.WriteLine("[DestinationModelValue]=" & MyPlinkForm.Model2ComboBox.Text) ' not needed by app since name is source ID
                                SwA.WriteLine("[DestinationTreeviewNodeName]=" & MyPlinkForm.TreeView2.SelectedNode.Name) ' Destination ID
                                SwA.WriteLine("[DestinationParameterValue]=" & MyPlinkForm.Elem2ParameterCombobox.Text)

                                SwA.WriteLine("[CheckboxShoMismatchValue]=" & MyPlinkForm.CheckBoxShowMissingMatches.Checked.ToString)
                                SwA.WriteLine("[CheckboxHideExistingValue]=" & MyPlinkForm.CheckBoxHideExistingLinks.Checked.ToString)
                                SwA.WriteLine("[CurrentParametersetValue]=" & MyPlinkForm.CurrentParamSetComboBox.Text)


                                SwA.Close()
                                End Using

                                ' This only queues the placement, and Revit runs it after this
                                ' command returns. The values to write therefore go through the
                                ' transfer file, and the Exit Do below ends this loop before
                                ' anything is placed.
                                MyApp.ActiveUIDocument.PostRequestForElementTypePlacement(MySelectedElement)
                            Catch ex As Exception
                                Dim FileAddText = "" ' nothing found
                                RemoveHandler MyApp.Application.DocumentChanged, AddressOf PressEscTwice
                                MsgBox("Unable to prepare placement of the new element." & vbCrLf & vbCrLf & ex.Message, 0, "Unable to Place Element")
                            End Try
                        End If

                    Else

                    End If
                End If
                ' Every creation request ends this loop, whether or not an element was found.
                Exit Do  ' this exits the loop if nothing is changed in the fields
            ElseIf MyPlinkForm.StatusCommand IsNot Nothing AndAlso MyPlinkForm.StatusCommand.StartsWith("Pick") Then
                ' if picking something then process the picked element and return the unique id and doc name
                MyUIDoc.Selection.SetElementIds(New List(Of ElementId))

                ' The form's status is tested by substring. "Multiple", "Link" and "Element2" must
                ' appear in the status the form sets, or the wrong branch runs.
                If MyPlinkForm.StatusCommand.Contains("Multiple") Then
                    Dim MyMultipleElements As New List(Of Reference)
                    Try
                        If MyPlinkForm.StatusCommand.Contains("Link") Then
                            MyMultipleElements = MyUIDoc.Selection.PickObjects(ObjectType.LinkedElement, "Select Elements")
                        Else
                            MyMultipleElements = MyUIDoc.Selection.PickObjects(ObjectType.Element, "Select Elements")
                        End If

                    Catch ex As Exception
                        ' Cancelling a pick raises an exception. The status is cleared and the
                        ' form is shown again unchanged.
                        MsgBox("Selection has been cancelled." & vbCrLf & vbCrLf & ex.Message, 0, "Element select")
                        MyPlinkForm.StatusCommand = ""
                        Continue Do
                    End Try

                    Dim MyMultipleElementMapList As New List(Of PlinkUpdater.ElementMap)
                    ' Source fields already in the form's map are kept, and each pick sets only
                    ' the destination fields.
                    Dim TempElementMap As PlinkUpdater.ElementMap = MyPlinkForm.PickedElementsElementMap ' get the original mapping which is the source element
                    For Each PickedReference As Reference In MyMultipleElements
                        Dim MyDestinationDoc As Document = MyDoc
                        Dim picked As Element
                        ' picked from link
                        If MyPlinkForm.StatusCommand.Contains("Link") Then
                            ' For a linked pick, ElementId is the RevitLinkInstance in the host,
                            ' and LinkedElementId is the element inside the linked document.
                            Dim MyContainer As Element = MyDoc.GetElement(PickedReference.ElementId)
                            Dim rli As RevitLinkInstance = TryCast(MyContainer, RevitLinkInstance)
                            If Not rli Is Nothing Then
                                MyDestinationDoc = rli.GetLinkDocument()
                                picked = MyDestinationDoc.GetElement(PickedReference.LinkedElementId)
                            End If
                        Else
                            picked = MyDoc.GetElement(PickedReference.ElementId)
                        End If

                        TempElementMap.DestinationUniqueID = picked.UniqueId.ToString
                        TempElementMap.DestinationID = picked.Id.ToString

                        ' here we need to check if the element is coming from another file
                        ' note the two pick list buttons will be available or not depending if another file is open.
                        ' so if the file is not open this allows us to return null for the data that is required to be returned
                        ' then copy all the data collected here to the element map reference and return that element.
                        ' from the main form close block.

                        If MyDestinationDoc.PathName = MyDoc.PathName Then
                            ' in this case the picked element is in the same file
                            ' so then we can get the name from the active document
                            ' from under plink.
                            TempElementMap.DestinationDocumentName = GetDocCentralName(MyDoc)
                        Else
                            ' in this case the picked element is in the a different file
                            ' so then we can get the name from the picked document
                            ' from under plink.
                            TempElementMap.DestinationDocumentName = System.IO.Path.GetFileName(MyDestinationDoc.PathName)
                        End If

                        ' add element to destination listbox with name as would show in the parent
                        ' first load current item into list

                        MyMultipleElementMapList.Add(TempElementMap)

                    Next
                    MyPlinkForm.PickedListOfElementsElementMap = MyMultipleElementMapList
                    ' With more than one pick the single map shows placeholder text. The picked
                    ' elements are in PickedListOfElementsElementMap.
                    If MyMultipleElements.Count > 1 Then
                        TempElementMap.DestinationUniqueID = "<Multiple Elements Selected>"
                    End If


                    MyPlinkForm.PickedElementsElementMap = TempElementMap

                    MyPlinkForm.StatusCommand = "DonePickMultiple"

                Else
                    ' only single pick
                    Dim MyReference As Reference = Nothing
                    Try
                        If MyPlinkForm.StatusCommand.Contains("Link") Then
                            MyReference = MyUIDoc.Selection.PickObject(ObjectType.LinkedElement, "Select Element")
                        Else
                            MyReference = MyUIDoc.Selection.PickObject(ObjectType.Element, "Select Element")
                        End If

                    Catch ex As Exception
                        MsgBox("Selection has been cancelled." & vbCrLf & vbCrLf & ex.Message, 0, "Element select")
                        MyPlinkForm.StatusCommand = ""
                        Continue Do
                    End Try

                    Dim MyDestinationDoc As Document = MyDoc
                    Dim picked As Element
                    ' picked from link
                    If MyPlinkForm.StatusCommand.Contains("Link") Then
                        Dim MyContainer As Element = MyDoc.GetElement(MyReference.ElementId)
                        Dim rli As RevitLinkInstance = TryCast(MyContainer, RevitLinkInstance)
                        If Not rli Is Nothing Then
                            MyDestinationDoc = rli.GetLinkDocument()
                            picked = MyDestinationDoc.GetElement(MyReference.LinkedElementId)
                        End If
                    Else
                        picked = MyDoc.GetElement(MyReference.ElementId)
                    End If

                    Dim TempElementMap As PlinkUpdater.ElementMap = MyPlinkForm.PickedElementsElementMap
                    ' "Element2" fills the destination fields. Any other single pick fills the
                    ' source fields.
                    If MyPlinkForm.StatusCommand.Contains("Element2") Then
                        TempElementMap.DestinationUniqueID = picked.UniqueId.ToString
                        TempElementMap.DestinationID = picked.Id.ToString

                        ' here we need to check if the element is coming from another file
                        ' note the two pick list buttons will be available or not depending if another file is open.
                        ' so if the file is not open this allows us to return null for the data that is required to be returned
                        ' then copy all the data collected here to the element map reference and return that element.
                        ' from the main form close block.

                        If MyDestinationDoc.PathName = MyDoc.PathName Then
                            ' in this case the picked element is in the same file
                            ' so then we can get the name from the active document
                            ' from under plink.
                            TempElementMap.DestinationDocumentName = GetDocCentralName(MyDoc)
                        Else
                            ' in this case the picked element is in the a different file
                            ' so then we can get the name from the picked document
                            ' from under plink.
                            TempElementMap.DestinationDocumentName = System.IO.Path.GetFileName(MyDestinationDoc.PathName)
                        End If

                        MyPlinkForm.StatusCommand = "DonePickElement2"
                    Else
                        TempElementMap.SourceUniqueID = picked.UniqueId.ToString
                        TempElementMap.SourceID = picked.Id.ToString

                        ' here we need to check if the element is coming from another file
                        ' note the two pick list buttons will be available or not depending if another file is open.
                        ' so if the file is not open this allows us to return null for the data that is required to be returned
                        ' then copy all the data collected here to the element map reference and return that element.
                        ' from the main form close block.

                        If MyDestinationDoc.PathName = MyDoc.PathName Then
                            ' in this case the picked element is in the same file
                            ' so then we can get the name from the active document
                            ' from under plink.
                            TempElementMap.SourceDocumentName = GetDocCentralName(MyDoc)
                        Else
                            ' in this case the picked element is in the a different file
                            ' so then we can get the name from the picked document
                            ' from under plink.
                            TempElementMap.SourceDocumentName = System.IO.Path.GetFileName(MyDestinationDoc.PathName)
                        End If


                        MyPlinkForm.StatusCommand = "DonePickElement1"
                    End If

                    ' add element to destination listbox with name as would show in the parent
                    ' first load current item into list

                    MyPlinkForm.PickedElementsElementMap = TempElementMap
                End If

            Else
                Exit Do
            End If
        Loop
    End Sub ' end All
    '
    ' these two events fire after the familysymbol is loaded and sets up an event handler for when something
    ' is placed in the modal element placement mode in the request for element placement.  Once the element
    ' is detected as being placed levraging the document changed event.  This event tells the application
    ' to enable escape twice which then uses windows messaging to send two escape commands to revit
    ' to exit out of the element placement mode.  Then the second part sets up the idling event caller
    ' and puts it on another set of handles to handle canchanged etc.  When it detects the first idling
    ' statement, it deletes the caller to it and fires the statements to then take the last two element
    ' grams and complete the mapping of the child element to the parent element
    Private Sub PressEscTwice(ByVal sender As Object, ByVal args As DocumentChangedEventArgs)

        Dim addedElementIds As ICollection(Of ElementId) = args.GetAddedElementIds()
        If addedElementIds.Count < 1 Then
            Return ' if no elements added then what is the number of times esc needs to be pressed
        End If

        Dim eventdoc As Document = args.GetDocument()
        Dim MyApp As Autodesk.Revit.ApplicationServices.Application = args.GetDocument().Application
        Dim uiapp As UIApplication = New UIApplication(MyApp)

        Dim AutodeskRevitWindowsHD As System.IntPtr
        AutodeskRevitWindowsHD = Process.GetCurrentProcess().MainWindowHandle
        ' remove the docchanged handler to prevent recursion
        RemoveHandler uiapp.Application.DocumentChanged, AddressOf PressEscTwice
        If AutodeskRevitWindowsHD <> IntPtr.Zero Then

            ' 256 = WM_KEYDOWN, 27 = VK_ESCAPE
            MyWindowsMessaging.PostWindowsMessage(CInt(AutodeskRevitWindowsHD), 256, 27, 0)
            MyWindowsMessaging.PostWindowsMessage(CInt(AutodeskRevitWindowsHD), 256, 27, 0)

        End If

        ' experimental code to detect the resulting element is a detail item and if so
        ' do no more.  Note that even though we pass window messages to end the Detail
        ' element placement prompt, for some reason Revit does not complete the placement.
        ' probably because it is stopped in proccessing the placement.  So we need to test
        ' for a detail item and if so then we do not attempt to change the parameters.

        For Each id As ElementId In addedElementIds
            Try
                Dim elem As Element = eventdoc.GetElement(id)
                If Not elem Is Nothing Then
                    Dim fi As FamilyInstance = TryCast(elem, FamilyInstance)
                    If Not fi Is Nothing Then
                        Try
                            ' Detail items are written by the PromptForFamilyInstancePlacement
                            ' branch in HandlePlinkFormOpen. Returning here leaves Idling
                            ' unhooked, so the idling handler never writes a second time.
                            If fi.Category.Name = "Detail Items" Then
                                Exit Sub ' no more processing for this mapping
                            End If
                        Catch ex As Exception
                            Dim FoundText = "" ' nothing found
                        End Try
                    End If
                End If
            Catch ex As Exception
                Dim FoundText = "" ' nothing found
            End Try


        Next

        Try
            AddHandler uiapp.Idling, AddressOf MySetValueOfNewElementIdling_Handler
        Catch ex As Exception
            Dim FoundText = ex.Message
        End Try

    End Sub
    ''' <summary>
    ''' The handler removes itself on its first call, so it runs once per placement. It reads the
    ''' transfer file, writes the value only to new elements whose category and family strings match
    ''' the saved ones, and then reopens the form with a new PLink when at least one was written.
    ''' </summary>
    Private Sub MySetValueOfNewElementIdling_Handler(ByVal sender As Object, ByVal args As EventArgs)

        ' prevent idling recursion
        Dim uiapp As UIApplication = TryCast(sender, UIApplication)
        RemoveHandler uiapp.Idling, AddressOf MySetValueOfNewElementIdling_Handler

        Dim AddinIsComplete As Boolean = False
        Try
            Dim dc As Document = uiapp.ActiveUIDocument.Document
            Dim MyApp As Autodesk.Revit.ApplicationServices.Application = dc.Application
            Dim uiapp10 As UIApplication = New UIApplication(MyApp)
            Dim activedocument As UIDocument = uiapp10.ActiveUIDocument


            '' First we need to know which parameter is set and what is it's value

            Dim MyPLink As New PLink(dc, "RFProjects22")
            Dim FilePathA As String
            Dim FilePathB As String
            FilePathA = MyPLink.GetPLinkFilePath()
            ' This replacement must produce the same path as the one used when writing the file in
            ' HandlePlinkFormOpen, or nothing is read back.
            FilePathB = FilePathA.Replace("ParameterLinkerMaps", "ParameterLinkerDataTransfer")

            If File.Exists(FilePathB) Then
                Dim ReadParameterToSet As String = FileRoutines.ReadValueFromIni("ParameterNameToSet", FilePathB)
                Dim ReadParameterValue As String = FileRoutines.ReadValueFromIni("ParameterValueToSet", FilePathB)
                Dim ReadNumberOfCurrentElementCountString As String = FileRoutines.ReadValueFromIni("NumberOfCurrentElements", FilePathB)
                Dim ReadCategoryOfElement As String = FileRoutines.ReadValueFromIni("CategoryOfNewElement", FilePathB)
                Dim ReadFamilyType As String = FileRoutines.ReadValueFromIni("FamilyOfNewElement", FilePathB)
                Dim ReadNumberOfCurrentElements As Integer
                ' A missing count reads as 0, which makes every non-type element a candidate. The
                ' category and family filter below then limits which ones get written.
                If ReadNumberOfCurrentElementCountString = "" Then
                    ReadNumberOfCurrentElements = 0
                Else
                    ReadNumberOfCurrentElements = CInt(ReadNumberOfCurrentElementCountString) ' convert to integer
                End If
                Dim MyPLinker As New PLinker
                Dim MyElementList As List(Of Element) = MyPLinker.GetElementsAfterIndex(ReadNumberOfCurrentElements, dc)

                Dim MySetParamTransaction1 = New Transaction(dc, "Create Element Match")
                MySetParamTransaction1.Start()
                Dim MyGT As GeneralTools = New GeneralTools
                For Each MyElement As Element In MyElementList
                    Dim MyFoundCategoryString As String = MyGT.GetCategoryString(MyElement, dc)
                    Dim MyFoundFamilyString As String = MyGT.GetFamilyStringFromElement(MyElement, dc)
                    If MyFoundCategoryString = ReadCategoryOfElement And MyFoundFamilyString = ReadFamilyType Then
                        AddinIsComplete = True
                        MyGT.WriteElementParameters(MyElement, "Both", True, ReadParameterToSet, ReadParameterValue, MySetParamTransaction1, dc, "BottomLeft")
                    End If
                Next
                MySetParamTransaction1.Commit()

            Else
                Dim ReadParameterToSet As String = ""
            End If

            If AddinIsComplete Then
                ' The form is reopened for the active document so the user can continue linking
                ' after placement.
                HandlePlinkFormOpen(MyPLink, dc, uiapp10, activedocument)
            End If

        Catch ex As Exception
            Dim FoundText = ex.Message
        End Try
    End Sub
    ''' <summary>
    ''' Returns the main window of the first process whose title starts with Title. When none
    ''' matches, the result is the default IntPtr.Zero, which the caller checks before posting.
    ''' </summary>
    Function FindWindowByTitle(ByVal Title As String) As System.IntPtr
        For Each P As Process In Process.GetProcesses()
            If P.MainWindowTitle.StartsWith(Title) Then
                Return P.MainWindowHandle
            End If
        Next

    End Function
    ''' <summary>
    ''' Returns the elements past the first n non-type elements in collector order, treating them as
    ''' newly added. With n = 5000 and two elements placed since the count was taken, the loop
    ''' visits 5002 elements and returns those at positions 5001 and 5002. With n = 0 every non-type
    ''' element is returned.
    ''' </summary>
    Private Function GetElementsAfterIndex(ByVal n As Integer, ByVal MyDoc As Document) As List(Of Element)
        Dim Collector As FilteredElementCollector = New FilteredElementCollector(MyDoc)
        Dim IDList As List(Of Element) = New List(Of Element)
        ' Collect the actual elements that are 
        Dim myindex As Integer = 0
        For Each element As Element In Collector.WhereElementIsNotElementType().ToElements
            myindex = myindex + 1
            If n < myindex Then
                IDList.Add(element)
            End If
        Next
        Return IDList
    End Function
    ''' <summary>
    ''' Searches every open document, and the first match wins. A name matches either a top-level
    ''' category or the "Parent: Sub" form of a subcategory. Errors on a single category are
    ''' skipped, and Nothing is returned when nothing matches.
    ''' </summary>
    Private Function GetCategoryFromString(ByVal CurrentCategory As String, ByVal MyApp As UIApplication) As Category
        Dim MyCategory As Category = Nothing
        For Each Adoc As Document In MyApp.Application.Documents
            Try
                For Each c As Category In Adoc.Settings.Categories
                    Try
                        If c.Name = CurrentCategory Then
                            MyCategory = c
                            GetCategoryFromString = MyCategory
                            Exit Function
                        Else
                            For Each s As Category In c.SubCategories
                                Try
                                    If c.Name + ": " + s.Name = CurrentCategory Then
                                        MyCategory = s
                                        GetCategoryFromString = MyCategory
                                        Exit Function
                                    End If
                                Catch ex As Exception
                                    Dim dummyvarString As String = ""
                                End Try
                            Next
                        End If
                    Catch ex As Exception
                        Dim dummyvarString As String = ""
                    End Try
                Next
            Catch ex As Exception
                Dim dummvarString As String = ""
            End Try
        Next
        GetCategoryFromString = Nothing
    End Function
    ''' <summary>
    ''' When no subcategory name matches, the projection style of the last subcategory visited is
    ''' returned. Nothing is returned when Lines has no subcategories.
    ''' </summary>
    Private Function GetLineStyleByName(ByVal MyDoc As Document, ByVal Stylename As String) As GraphicsStyle

        Dim LinesCategory As Category = MyDoc.Settings.Categories.Item(BuiltInCategory.OST_Lines)
        Dim MyCategory As Category

        For Each gs As Category In LinesCategory.SubCategories
            MyCategory = gs
            If gs.Name = Stylename Then
                GetLineStyleByName = gs.GetGraphicsStyle(GraphicsStyleType.Projection)
                Exit Function
            End If
        Next

        Try
            GetLineStyleByName = MyCategory.GetGraphicsStyle(GraphicsStyleType.Projection)
        Catch ex As Exception
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Matches either the central file name or the local file name, ignoring case. Falls back to
    ''' MyDoc when DocName is Nothing or no open document matches.
    ''' </summary>
    Private Function GetDocumentFromDocumentName(ByVal DocName As String, ByVal MyDoc As Document, ByVal MyApp As UIApplication) As Document

        ' based upon the document name, scroll through open documents, find it and return it.

        If DocName Is Nothing Then ' should never happen but was to keep it from breaking because of bug
            Return MyDoc
        End If

        Dim AppDocs As DocumentSet = MyApp.Application.Documents

        For Each Adoc As Document In AppDocs
            Dim CentralFilename As String = GetDocCentralName(Adoc)
            Dim DocPathname As String = System.IO.Path.GetFileName(Adoc.PathName).ToLower

            If CentralFilename.ToLower = DocName.ToLower Or DocPathname = DocName.ToLower Then
                Return Adoc  ' return the found document
            End If
        Next

        ' otherwise return the MyDoc document which is the active document
        Return MyDoc

    End Function
    ''' <summary>
    ''' For workshared documents this is the central model's file name, otherwise the document's own
    ''' file name.
    ''' </summary>
    Private Function GetDocCentralName(ByVal CurrentDoc As Document) As String
        Dim MyDocString As String = Nothing
        If CurrentDoc.IsWorkshared Then
            If Not CurrentDoc.GetWorksharingCentralModelPath() Is Nothing Then
                MyDocString = ModelPathUtils.ConvertModelPathToUserVisiblePath(CurrentDoc.GetWorksharingCentralModelPath())
            End If
        End If
        ' In Visual Basic, comparing a String to Nothing is also true for an empty string, so an
        ' empty central path falls back to PathName.
        If MyDocString = Nothing Then
            MyDocString = CurrentDoc.PathName
        End If
        If MyDocString <> Nothing Then
            MyDocString = System.IO.Path.GetFileName(MyDocString)
        End If

        Return MyDocString
    End Function

End Class
