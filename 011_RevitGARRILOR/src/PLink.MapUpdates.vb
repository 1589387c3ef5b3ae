Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System.IO
Imports System.Collections
Imports System.Collections.ObjectModel
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Diagnostics
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Windows

Partial Public Class PLink
    Inherits System.Windows.Forms.Form

#Region " Declarations "

#End Region

    Private Sub ShowLinkedElementsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowLinkedElementsButton.Click

        'First, make a collection of objects to select:
        Dim SelectionSet As ICollection(Of ElementId) = New List(Of ElementId)

        'Start Transaction
        Dim trans As New Autodesk.Revit.DB.Transaction(Me.MyDoc, "Modify Selection Set")
        trans.Start()

        'Select all cells in dataGrid
        For Each cell As DataGridViewCell In ElementMapsDataGrid.SelectedCells
            ' Selecting the whole row for each selected cell ensures SelectedRows includes rows
            ' where only one cell was clicked.
            ElementMapsDataGrid.Rows(cell.RowIndex).Selected = True
        Next

        'Loop thru all selected rows to extract unique ids:
        For Each Row As DataGridViewRow In (ElementMapsDataGrid.SelectedRows)

            Dim MapEntry As ElementMap = GetElementMapFromSelectedDataGridRow(Row)

            'Get source element
            Try
                ' Both lookups search only the current document. An element that is not found
                ' there is left out of the selection and causes no error.
                Dim MyElement As Element = Me.MyDoc.GetElement(MapEntry.SourceUniqueID)
                If Not MyElement Is Nothing Then 'add element to collection of selected objects
                    SelectionSet.Add(MyElement.Id)
                End If
            Catch ex As Exception

            End Try

            'Get destination element
            Try
                Dim MyElement2 As Element = Me.MyDoc.GetElement(MapEntry.DestinationUniqueID)
                If Not MyElement2 Is Nothing Then 'add element to collection of selected objects
                    SelectionSet.Add(MyElement2.Id)
                End If
            Catch ex As Exception

            End Try

        Next

        'Set selection
        MyUIDoc.Selection.SetElementIds(SelectionSet)

        'Commit transaction
        trans.Commit()

        'Inform user:
        MsgBox("Done Selecting Elements.", , "Select Elements")

    End Sub

    Private Sub UpdateAllElementMapsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpdateAllElementMapsButton.Click

        Dim GeneralToolsClass As New GeneralTools

        Dim Autoupd As Boolean
        Autoupd = False

        'temporarily turn off auto-updates while updating values:
        Try
            ' The updater GUID is repeated in several places. Every copy must match exactly, or
            ' the registered check will not find the updater that the toggle registered.
            Dim MyUpdaterID As New UpdaterId(MyApp.ActiveAddInId, New Guid("AA43510F-38CB-4980-844C-72174A674DFF"))

            ' Unregistering during the bulk transfer stops the updater from reacting to each value
            ' written below. Autoupd records whether to turn it back on afterwards.
            If Autodesk.Revit.DB.UpdaterRegistry.IsUpdaterRegistered(MyUpdaterID) Then
                Autoupd = True
                'Unregister updater:
                Autodesk.Revit.DB.UpdaterRegistry.UnregisterUpdater(MyUpdaterID)
                'Test changing button:
                ToggleAutoUpdatesButton.Text = "Enable Auto-Updates"
                ToggleAutoUpdatesButton.BackColor = System.Drawing.Color.Orange
            End If

        Catch ex As Exception
            Dim test As String = ex.Message
        End Try


        Dim createTransaction As New Autodesk.Revit.DB.Transaction(MyDoc, "TransferLinkedValues")
        ' A single transaction covers every map, and it is passed down to the setter. One commit
        ' therefore writes all values, and that commit happens only after the loop has finished.
        createTransaction.Start()

        Dim Message2 As String
        Message2 = ""

        'Set progress bar:
        ProgressBar1.Maximum = AllElementMaps.Count
        ProgressBar1.Value = 0
        ProgressTextBox.Text = "Updating " & AllElementMaps.Count & " Element Maps..."

        Dim count As Integer
        count = 0

        'Now let's go through all old maps:
        For Each EMap As ElementMap In AllElementMaps
            count = count + 1
            ProgressBar1.Maximum = AllElementMaps.Count
            ProgressBar1.Value = count
            ' Repainting and pumping messages only every 20 maps keeps the form responsive without
            ' slowing the loop. For example, 100 maps give 5 repaints.
            If count Mod 20 = 0 Then
                ProgressBar1.Refresh()
                Windows.Forms.Application.DoEvents()
            End If

            'Open source and destination docs:
            Dim SourceDoc As Autodesk.Revit.DB.Document = GetDocumentFromDocumentName(EMap.SourceDocumentName)
            Dim DestDoc As Autodesk.Revit.DB.Document = GetDocumentFromDocumentName(EMap.DestinationDocumentName)

            'First, read all shared parameter values from source element into list of ParameterValuePairs:
            AllParameterMaps = FillParameterValuePairsFromElement(SourceDoc.GetElement(EMap.SourceUniqueID), SourceDoc, AllParameterMaps, EMap.SourceParameterSet)

            'Then, with new value set, access the destination element and fill parameters in it with many fail-safes:
            Dim SEMessage As String
            SEMessage = SetElementParametersFromMappedValues(DestDoc.GetElement(EMap.DestinationUniqueID), DestDoc, AllParameterMaps, EMap.DestinationParameterSet, createTransaction)
            ' A message is added only if the text gathered so far does not already contain it.
            ' Repeated failures across many maps therefore appear once.
            If SEMessage <> "" And Not Message2.Contains(SEMessage) Then Message2 = (Message2 & vbCrLf & SEMessage)

        Next

        'Reset progress bar:
        ProgressBar1.Value = 0
        ProgressTextBox.Text = "Idle..."
        'Commit transaction and inform user if problems occurred:
        createTransaction.Commit()
        If Message2 <> "" Then MsgBox(Message2, , "Parameter Linker Notes:")

        'Restart auto-updates:
        Try
            Dim MyUpdaterID As New UpdaterId(MyApp.ActiveAddInId, New Guid("AA43510F-38CB-4980-844C-72174A674DFF"))

            ' Auto-updates are turned back on only if they were on before this transfer.
            If Autoupd = True Then

                'Register updater:
                Dim MyUpdater As New PlinkUpdater(MyApp.ActiveAddInId)
                Autodesk.Revit.DB.UpdaterRegistry.RegisterUpdater(MyUpdater, True)

                'Update trigger:
                UpdateTriggerForUpdater(MyUpdater.GetUpdaterId(), True)

                'Add to app collection of document changed event so I can create transactions for doc = source doc:
                AddHandler MyApp.Application.DocumentChanged, AddressOf Me.ApplicationEvent_DocumentChanged_Handler

                'Test changing button:
                ToggleAutoUpdatesButton.Text = "Disable Auto-Updates"
                ToggleAutoUpdatesButton.BackColor = System.Drawing.Color.PaleGreen
            End If

        Catch ex As Exception
            Dim test As String = ex.Message
        End Try

        'Refresh datagrid to update lines (esp. update flags) if reasonable:
        If Me.ElementMapsDataGrid.CurrentCell IsNot Nothing Then
            ' Passing the focused row's map keeps that map in view after the grid is rebuilt. With
            ' no current cell, an empty map is passed instead.
            TransferMapsToDataGrid(False, GetElementMapFromSelectedDataGridRow(Me.ElementMapsDataGrid.Rows(Me.ElementMapsDataGrid.CurrentCell.RowIndex)), False)
        Else
            TransferMapsToDataGrid(False, New ElementMap, False)
        End If

        'Inform user:
        MsgBox("Done Updating Values", , "Parameter Linker")

    End Sub

    Private Sub CreateByPickRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateByPickRadioButton.CheckedChanged

        ' CheckedChanged also fires while the form is being set up. This flag stops the group
        ' boxes from switching before initialization is complete.
        If DoneInitializing = True Then

            If CreateByPickRadioButton.Checked = True Then

                GroupBox1.Visible = True
                GroupBox2.Visible = False

            End If

        End If

    End Sub

    Private Sub CreateByMatchRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateByMatchRadioButton.CheckedChanged

        If DoneInitializing = True Then

            If CreateByMatchRadioButton.Checked = True Then

                GroupBox1.Visible = False
                GroupBox2.Visible = True

                'Automatically fill treeview if first time:
                If TreeView1.Nodes.Count = 0 Then
                    RefreshTreeViewFromSelectedDocument(TreeView1, GetDocumentFromDocumentName(Model1ComboBox.Text))

                    'Then add all nodes to the destination treeview (clone to get a copy):
                    For Each Node As TreeNode In TreeView1.Nodes
                        Dim TVNode As New TreeNode 'make a copy
                        ' A TreeNode can belong to only one tree, so the second tree gets clones
                        ' rather than the same node objects.
                        TVNode = CType(Node.Clone, TreeNode)
                        TreeView2.Nodes.Add(TVNode)
                    Next
                End If

            End If

        End If

    End Sub

    Private Sub ExpandAllButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExpandAllButton.Click

        'Experimental ability to expand and collapse top tree lines for Revit 2020:

        Dim TempMaps As New List(Of ElementMap)

        'Make the change (key '+' to '-')
        For Each Emap As ElementMap In AllElementMaps
            ' "-" marks a map whose parameters are shown and "+" one whose parameters are hidden.
            ' Maps read from file start as "+".
            Emap.ShowParameters = "-"
            TempMaps.Add(Emap)
        Next

        'Add back to list and update datagridview:
        AllElementMaps = TempMaps
        TransferMapsToDataGrid(False, New ElementMap, False)

    End Sub

    Private Sub ExpandSelectedButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExpandSelectedButton.Click

        'Experimental ability to expand and collapse top tree lines for Revit 2020:
        Dim CurrentCell As DataGridViewCell = Me.ElementMapsDataGrid.CurrentCell

        If CurrentCell Is Nothing Then
            MsgBox("Please select rows first.", , "Select Rows")
            Exit Sub
        End If

        'Select all cells in dataGrid
        For Each cell As DataGridViewCell In ElementMapsDataGrid.SelectedCells
            ElementMapsDataGrid.Rows(cell.RowIndex).Selected = True
        Next

        'Get Element map focused on (cell that was clicked):
        Dim FocusMap As ElementMap = GetElementMapFromSelectedDataGridRow(Me.ElementMapsDataGrid.Rows(CurrentCell.RowIndex))

        'Loop thru all selected rows to extract unique ids:
        For Each Row As DataGridViewRow In (ElementMapsDataGrid.SelectedRows)
            Dim CurrentMap As ElementMap
            ' Only rows with a value in column 1 are toggled. Other selected rows are passed over.
            Dim ModCell = Row.Cells(1)
            If Not ModCell.Value Is Nothing Then
                CurrentMap = GetElementMapFromSelectedDataGridRow(Me.ElementMapsDataGrid.Rows(ModCell.RowIndex))

                'Make the change (key '+' to '-')
                ModCell.Value = "-"
                ' Removing before adding keeps the map in the list once, as long as Remove matches
                ' it. Afterwards the map sits at the end of the list.
                AllElementMaps.Remove(CurrentMap)
                CurrentMap.ShowParameters = "-"
                AllElementMaps.Add(CurrentMap)
            End If
        Next

        'Add back to list and update datagridview:
        TransferMapsToDataGrid(False, FocusMap, False)

    End Sub

    Private Sub CollapseAllButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CollapseAllButton.Click

        'Experimental ability to expand and collapse top tree lines for Revit 2020:

        Dim TempMaps As New List(Of ElementMap)

        'Make the change (key '-' to '+')
        For Each Emap As ElementMap In AllElementMaps
            Emap.ShowParameters = "+"
            TempMaps.Add(Emap)
        Next

        'Add back to list and update datagridview:
        AllElementMaps = TempMaps
        TransferMapsToDataGrid(False, New ElementMap, False)

    End Sub

    Private Sub ExpandDiscrepanciesButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExpandDiscrepanciesButton.Click

        'Expand and show all parameters for element-maps with discrepancies

        For Each Row As DataGridViewRow In (ElementMapsDataGrid.Rows)

            ' Column 0 holds "ElementMap" only on map rows. A LightPink back color in column 4 is
            ' the only sign of a discrepancy that this reads, so it depends on the color the
            ' grid-filling code uses.
            If Row.Cells(0).Value.ToString = "ElementMap" Then
                If Row.Cells(4).Style.BackColor = System.Drawing.Color.LightPink Then
                    'Get Element map related to current row:
                    Dim EMap As ElementMap = GetElementMapFromSelectedDataGridRow(Row)

                    'Make the change (key '+' to '-')
                    AllElementMaps.Remove(EMap)
                    EMap.ShowParameters = "-"
                    AllElementMaps.Add(EMap)
                End If
            End If
        Next

        'Add back to list and update datagridview:
        TransferMapsToDataGrid(False, New ElementMap, False)

    End Sub

    Private Sub ToggleAutoUpdatesButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleAutoUpdatesButton.Click

        'This sub toggles whether or not automatic updates occur between linked elements'
        Try
            Dim MyUpdaterID As New UpdaterId(MyApp.ActiveAddInId, New Guid("AA43510F-38CB-4980-844C-72174A674DFF"))

            'See if updater is registered.  If so, unregister it.  If not, register it.
            If Autodesk.Revit.DB.UpdaterRegistry.IsUpdaterRegistered(MyUpdaterID) Then

                'Unregister updater:
                Autodesk.Revit.DB.UpdaterRegistry.UnregisterUpdater(MyUpdaterID)

                'Test changing button:
                ToggleAutoUpdatesButton.Text = "Enable Auto-Updates"
                ToggleAutoUpdatesButton.BackColor = System.Drawing.Color.Orange
                MsgBox(FileRoutines.TranslateThisText("Automatic updating is now disabled."), , FileRoutines.TranslateThisText("Auto-Update Disabled"))

            Else

                'Register updater:
                Dim MyUpdater As New PlinkUpdater(MyApp.ActiveAddInId)
                Autodesk.Revit.DB.UpdaterRegistry.RegisterUpdater(MyUpdater, True)

                'Update trigger:
                UpdateTriggerForUpdater(MyUpdater.GetUpdaterId(), True)

                'Add to app collection of document changed event so I can create transactions for doc = source doc:
                AddHandler MyApp.Application.DocumentChanged, AddressOf Me.ApplicationEvent_DocumentChanged_Handler

                'Test changing button:
                ToggleAutoUpdatesButton.Text = "Disable Auto-Updates"
                ToggleAutoUpdatesButton.BackColor = System.Drawing.Color.PaleGreen
                MsgBox(FileRoutines.TranslateThisText("Bi-directional automatic updating is now enabled for this session of Revit.  Changes made to either a source or destination element will automatically synchronize.") & vbCrLf & vbCrLf & FileRoutines.TranslateThisText("Note: Discrepancies can occur due to permission issues, so save your work before enabling automatic updates and open the tool periodically to review for discrepancies."), , FileRoutines.TranslateThisText("Auto-Update Enabled"))

            End If

        Catch ex As Exception
            Dim test As String = ex.Message
        End Try

    End Sub

    ''' <summary>
    ''' Each map's numeric IDs become triggers. An ID that CInt cannot convert is skipped by the
    ''' catch, and the other maps still get their triggers.
    ''' </summary>
    Private Sub UpdateTriggerForUpdater(ByVal MyUpdaterID As UpdaterId, ByVal IncludeDestination As Boolean)

        ' Setting trigger:  List of all exist elements to trigger:
        Dim Triggers As List(Of ElementId) = New List(Of ElementId)

        For Each EMap As ElementMap In AllElementMaps
            Try
                Triggers.Add(New ElementId(CInt(EMap.SourceID)))
                If IncludeDestination Then Triggers.Add(New ElementId(CInt(EMap.DestinationID)))
            Catch ex As Exception
                Dim test As String = ex.Message
            End Try
        Next

        'Add triggers to listen for updates in Project Information:
        Triggers.Add(MyDoc.ProjectInformation.Id)

        'Use match triggers if those enabled:
        If AllMatchElementRules.Count > 0 Then
            'Create trigger based on conditions for matches as listed in dialog:
            Dim TypeFilter As ElementClassFilter = New ElementClassFilter(GetType(ElementType), True)
            UpdaterRegistry.AddTrigger(MyUpdaterID, MyDoc, TypeFilter, Element.GetChangeTypeAny)
            UpdaterRegistry.AddTrigger(MyUpdaterID, MyDoc, TypeFilter, Element.GetChangeTypeElementAddition)

        Else        'else keep as is:

            UpdaterRegistry.AddTrigger(MyUpdaterID, MyDoc, Triggers, Element.GetChangeTypeAny)

        End If

    End Sub

    ''' <summary>
    ''' This is Shared and reads only from args, so it uses no form state.
    ''' </summary>
    Public Shared Sub ApplicationEvent_DocumentChanged_Handler(ByVal sender As Object, ByVal args As Autodesk.Revit.DB.Events.DocumentChangedEventArgs)

        Try
            'Get Auto-updater so I can disable it while checking for updates (to avoid duplicate updates):
            Dim MyUpdaterID As New UpdaterId(args.GetDocument.Application.ActiveAddInId, New Guid("AA43510F-38CB-4980-844C-72174A674DFF"))

            'First check if added link is one of those to add triggers for, and if it is, then call some kind of manual triggering sub:
            Dim TNames As List(Of String) = args.GetTransactionNames
            ' This matches the transaction name Revit gives a link load. Work is deferred to
            ' Idling because a transaction cannot be started from inside DocumentChanged.
            If TNames.Contains("Load Link") Then 'added link
                Try
                    Dim MyApplication As Autodesk.Revit.ApplicationServices.Application = args.GetDocument.Application
                    Dim MyUIApp As UIApplication = New UIApplication(MyApplication)
                    AddHandler MyUIApp.Idling, AddressOf MyIdling_Handler
                Catch ex As Exception
                    Dim test As String = ex.Message
                End Try
            End If

            'restart updater:
            If Autodesk.Revit.DB.UpdaterRegistry.IsUpdaterRegistered(MyUpdaterID) Then Autodesk.Revit.DB.UpdaterRegistry.EnableUpdater(MyUpdaterID)

        Catch ex As Exception
            Dim test As String = ex.Message
        End Try

    End Sub

    Public Shared Sub MyIdling_Handler(ByVal sender As Object, ByVal args As EventArgs)

        Dim MyUIApp As UIApplication = TryCast(sender, UIApplication)
        ' Remove this handler before doing any work, so each link load produces exactly one Author
        ' change and not one per idle cycle.
        RemoveHandler MyUIApp.Idling, AddressOf MyIdling_Handler

        Dim MyIdlingEventArgs As Autodesk.Revit.UI.Events.IdlingEventArgs = TryCast(args, Autodesk.Revit.UI.Events.IdlingEventArgs)

        Try

            ' Any failure here is swallowed, and that reload then gets no forced update.
            Dim trans As New Autodesk.Revit.DB.Transaction(MyUIApp.ActiveUIDocument.Document, "RF Reload Link Updater")
            trans.Start()

            'Note: this is a total hack job, but can't figure out any other way to do it.
            'For each idling event, I modify the project info author instance property by appending a period ".".  This happens fairly frequently even during a reload,
            'so it's extremely likely that at least one period will click between the prompt to refresh or not and the time the user says yes, finish saving, 
            '(especially saving an entire project) and then the load can occur.  No period, no update...
            Dim myString As String
            ' Toggling a trailing period changes Project Information without letting Author grow.
            ' Project Information is always in the updater's trigger list, so this commit makes
            ' the updater run after a link reload. For example, "Smith" becomes "Smith.", and the
            ' next pass turns it back into "Smith".
            myString = MyUIApp.ActiveUIDocument.Document.ProjectInformation.Author
            If myString.Length > 0 Then
                If Strings.Right(myString, 1) = "." Then
                    MyUIApp.ActiveUIDocument.Document.ProjectInformation.Author = myString.Substring(0, myString.Length - 1)
                Else
                    MyUIApp.ActiveUIDocument.Document.ProjectInformation.Author = myString & "."
                End If
            Else
                ' An empty Author cannot have its last character removed, so it is set to "."
                ' instead.
                MyUIApp.ActiveUIDocument.Document.ProjectInformation.Author = "."
            End If

            trans.Commit()

        Catch ex As Exception
            Dim test As String = ex.Message
        End Try

    End Sub

    ''' <summary>
    ''' The returned list holds, in order: index 0 the parameter maps, index 1 the element maps,
    ''' index 2 the match rules. If the file is missing, or if the outer catch runs, the function
    ''' returns Nothing.
    ''' </summary>
    Private Function ReadElementAndParameterMapsFromTextFile(ByVal MyFileName As String) As List(Of Object)

        'This sub reads the element maps and parameter maps from a file.
        'Returns a list(of object) where the first item is a list(of parameter maps) and the second is a list(of element maps)
        Dim AllMaps As New List(Of Object)

        ' These locals shadow the form fields of the same names. What is read here reaches callers
        ' only through the returned list.
        Dim AllElementMaps As New List(Of ElementMap)
        Dim AllParameterMaps As New List(Of ParameterMap)

        Dim AllMatchElementRules As New List(Of MatchElementsRule)

        'First, read all lines into an array (to avoid sharing conflicts):
        Dim allLines As Array
        Dim ListOfLines As New List(Of String)

        If System.IO.File.Exists(MyFileName) = True Then 'only try to read if file exists

            allLines = System.IO.File.ReadAllLines(MyFileName)
            ListOfLines.AddRange(allLines)

            'Next, scan through lines capturing element and parameter maps:
            Dim TempElementMap As ElementMap
            Dim TempParameterMap As ParameterMap
            Dim TempMatchElementsRule As MatchElementsRule

            Try
                Dim i As Integer
                ' Each line has its own handler, so a bad line is reported with its 1-based number
                ' and skipped while the rest still load. A line whose first field is not
                ' recognized is ignored without any message.
                For i = 0 To ListOfLines.Count - 1
                    Try

                        'Do not process blank lines:
                        If ListOfLines(i).Trim = "" Then Continue For

                        'split into items based on tabs:
                        Dim items() As String
                        items = ListOfLines(i).Split(ControlChars.Tab)

                        'Control what line types enter into what list:
                        If items(0) = "ElementMap" Then
                            TempElementMap = New ElementMap
                            TempElementMap.SourceUniqueID = items(1)
                            TempElementMap.SourceID = items(2)
                            TempElementMap.SourceDocumentName = items(3)
                            TempElementMap.SourceParameterSet = items(4)
                            TempElementMap.DestinationUniqueID = items(5)
                            TempElementMap.DestinationID = items(6)
                            TempElementMap.DestinationDocumentName = items(7)
                            TempElementMap.DestinationParameterSet = items(8)
                            TempElementMap.ShowParameters = "+" 'always start assuming parameters aren't shown.

                            'Temporary code to update old sorting strategy to new one that puts elements in family and type order:
                            Dim ME2 As New GeneralTools
                            If Not TempElementMap.SourceUniqueID Is Nothing Then
                                ' This local shadows the form's MyDoc. Any failure while looking
                                ' up the source document or element skips the whole line through
                                ' the per-line handler.
                                Dim MyDoc As Document = GetDocumentFromDocumentName(TempElementMap.SourceDocumentName)
                                Dim SourceElement As Element = MyDoc.GetElement(TempElementMap.SourceUniqueID)
                                Dim fn As String = ME2.GetFamilyNameAndTypeString(SourceElement, MyDoc)
                                ' The sort key is the family-type string, then "_", then the
                                ' source unique ID, then the destination ID, with nothing between
                                ' the last two. For example, "Door-Single" gives
                                ' "Door-Single_<SourceUniqueID><DestinationID>".
                                TempElementMap.SortingParameter = fn & "_" & TempElementMap.SourceUniqueID & TempElementMap.DestinationID 'pre-sort alphabetically by type name for mapping
                            End If

                            AllElementMaps.Add(TempElementMap)

                        ElseIf items(0) = "ParameterMap" Then
                            TempParameterMap = New ParameterMap
                            TempParameterMap.MapName = items(1)
                            TempParameterMap.Element1ParameterName = items(2)
                            TempParameterMap.Element2ParameterName = items(3)
                            TempParameterMap.ValueToUse = items(4)
                            TempParameterMap.Prefix = items(5)
                            TempParameterMap.Suffix = items(6)
                            TempParameterMap.Formula = items(7)
                            AllParameterMaps.Add(TempParameterMap)

                        ElseIf items(0) = "MatchElementsRule" Then
                            TempMatchElementsRule = New MatchElementsRule
                            TempMatchElementsRule.SourceDocument = items(1)
                            TempMatchElementsRule.SourceCategory = items(2)
                            TempMatchElementsRule.SourceFamily = items(3)
                            TempMatchElementsRule.SourceType = items(4)
                            TempMatchElementsRule.SourceParameterName = items(5)
                            TempMatchElementsRule.ComparisonOperator = items(6)
                            TempMatchElementsRule.DestinationDocument = items(7)
                            TempMatchElementsRule.DestinationCategory = items(8)
                            TempMatchElementsRule.DestinationFamily = items(9)
                            TempMatchElementsRule.DestinationType = items(10)
                            TempMatchElementsRule.DestinationParameterName = items(11)
                            TempMatchElementsRule.RuleName = items(12)
                            TempMatchElementsRule.ParameterSet = items(13)
                            TempMatchElementsRule.SourceParameterName2 = items(14)
                            TempMatchElementsRule.DestinationParameterName2 = items(15)
                            AllMatchElementRules.Add(TempMatchElementsRule)

                        End If

                    Catch ex As Exception
                        TaskDialog.Show("Read Error", "Error reading line " & i + 1 & " of file: " & MyFileName & " .  This line will be skipped." & vbCrLf & vbCrLf & "Contents of entry with error: " & ListOfLines(i) & vbCrLf & vbCrLf & ex.Message)
                    End Try
                Next
                AllMaps.Add(AllParameterMaps)
                AllMaps.Add(AllElementMaps)
                AllMaps.Add(AllMatchElementRules)
                Return AllMaps
            Catch ex As Exception
                MsgBox(ex.Message, , "Read Error")
            End Try

        End If

    End Function

    Private Sub ViewUserGuideButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewUserGuideButton.Click

        'Open User Guide:
        Try
            Process.Start("http://www.zenvarexprojects.com/Revit_To_Excel_and_Shared_Parameters_Tools_Documentation.html")
        Catch ex As Exception
            MsgBox("Unable to open documentation.  Please go to www.zenvarexprojects.com and click on the documentation tab.", , "Web error")
        End Try

    End Sub

    Private Sub SelectMultipleElementsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectMultipleElementsButton.Click

        'set variable to return:
        If PickedLinkedElements2CheckBox.Checked = True Then
            ' The choice is stored in StatusCommandVariable so it can be read after the form
            ' closes.
            StatusCommandVariable = "PickLinkMultiple"
        Else
            StatusCommandVariable = "PickMultiple"
        End If
        Me.Close()

    End Sub

    Private Sub WatchVideoButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WatchVideoButton.Click

        'Open video:
        Try
            If Environment.UserDomainName.ToUpper.Contains("GARNETRA") = False And Environment.UserDomainName.ToUpper <> "NORTHWIND" Then
                Process.Start("https://www.youtube.com/watch?v=WhCrUYw3o_U&list=UUhjE1VN4k4gjyJ5-LXw6SQA")
            Else
                Process.Start("https://youtu.be/uzxXQrjVv7g")
            End If
        Catch ex As Exception
            MsgBox("Unable to open video.  Please go to www.zenvarexprojects.com and click on the video link.", , "Web error")
        End Try

    End Sub

    ''' <summary>
    ''' Returns only a file name. This is the central model's name when the document is workshared
    ''' and a central path is available, and otherwise the document's own path. For example,
    ''' "C:\Proj\Tower.rvt" becomes "Tower.rvt".
    ''' </summary>
    Private Function GetDocCentralName(ByVal CurrentDoc As Document) As String

        'first get path for central model if workshared or project path name if not workshared:
        Dim projectFilePath As String = Nothing

        If CurrentDoc.IsWorkshared Then
            If Not CurrentDoc.GetWorksharingCentralModelPath Is Nothing Then 'mod for detachable args
                projectFilePath = ModelPathUtils.ConvertModelPathToUserVisiblePath(CurrentDoc.GetWorksharingCentralModelPath)
            End If
        End If
        ' In VB, a string compared with Nothing treats "" as equal to Nothing. An unsaved,
        ' non-workshared document therefore returns an empty string.
        If projectFilePath = Nothing Then projectFilePath = CurrentDoc.PathName 'project if central if central unavailable or if not workshared
        If projectFilePath <> Nothing Then projectFilePath = System.IO.Path.GetFileName(projectFilePath) 'strip path name from central path name

        Return projectFilePath

    End Function

    'This file change events only span to get the link parameter maps file:
    Private Sub ChangePathLinkLabel_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles ChangePathLinkLabel.LinkClicked

        'change code to read from a different file.  Then update all app properties calling this file

        'This sub resets the application and document properties so they now hold a new settings path.
        GetAndStoreUserSelectedProjectFilesPath(MyDoc)

        'Now re-determine file paths:
        GetPLinkFilePath()

        'Re-read all maps and sets datagridview:
        RereadAllMaps()

    End Sub

    Private Sub RereadAllMaps()

        'Clear parameter maps:
        AllParameterMaps.Clear()
        OrigParameterMaps.Clear()
        AllElementMaps.Clear()
        OrigElementMaps.Clear()

        'Read maps from file:
        Dim AllMaps As List(Of Object)
        ' When AllMaps comes back Nothing, the lists cleared above stay empty. The grid is still
        ' rebuilt from those empty lists.
        Dim PLinkfilePath As String = GetPLinkFilePath()
        AllMaps = ReadElementAndParameterMapsFromTextFile(PLinkfilePath)
        Dim mfi As FileInfo
        mfi = New FileInfo(PLinkfilePath)
        DateMapsFileLastModified = mfi.LastWriteTime

        'Fill parameter maps and element maps from file:
        If Not AllMaps Is Nothing Then
            If Not AllMaps(0) Is Nothing Then
                AllParameterMaps.Clear()
                ' This replaces the list object rather than filling the cleared one. The Orig
                ' lists hold the same map objects, so editing a map changes both lists, and only
                ' their membership can differ.
                AllParameterMaps = CType(AllMaps(0), List(Of ParameterMap))
                'Add shallow copy of parameter maps to Orig maps
                OrigParameterMaps.Clear()
                For Each PMap As ParameterMap In AllParameterMaps
                    OrigParameterMaps.Add(PMap)
                Next
            End If

            If Not AllMaps(1) Is Nothing Then
                AllElementMaps.Clear()
                AllElementMaps = CType(AllMaps(1), List(Of ElementMap))
                'Add shallow copy of element maps to Orig maps
                OrigElementMaps.Clear()
                For Each EMap As ElementMap In AllElementMaps
                    OrigElementMaps.Add(EMap)
                Next
            End If

            If Not AllMaps(2) Is Nothing Then
                AllMatchElementRules = CType(AllMaps(2), List(Of MatchElementsRule))
                OrigMatchElementRules = New List(Of MatchElementsRule)(AllMatchElementRules)
            End If

        End If

        'populate datagridview
        TransferMapsToDataGrid(False, New ElementMap, False)

        'Populate really needed parameter maps in combo boxes:
        RefreshParameterMapComboBoxesFromMap()

        'Add sorting parameters to selection level dropdown:
        SortParametersComboBox.Items.Clear()
        SortParametersComboBox.Items.AddRange(GetListOfPropertiesAndParametersFromElementMap(AllElementMaps, "Source", False, New List(Of Element)))
        SortParametersComboBox.Text = "[Category]->Family-Type"

    End Sub

End Class
