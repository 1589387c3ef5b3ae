' Fills the project-setup form's grids with sheet and view data from the active Revit document
' (MyDoc) and from a linked model picked by name, and builds the list of template workbooks
' offered to the user. Refreshing the current sheets grid is wrapped between
' SetDataGridViewstoStaticTemprorarily and SetDataGridViewsBackToDynamic, which pause and then
' restore layout and column auto-sizing on the same eleven grids. The refresh methods share the
' DoneInitializing flag and lower it while rows are cleared or filled. The linked-view refresh
' also shares HasCancelled with the progress cancel button: it reads the flag inside its loop and
' clears it when finished. Every filled grid is sorted after loading, so the order in which rows
' are added does not matter.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports System.IO
Imports System.Reflection

Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Suspends layout, turns off column auto-sizing and applies SetDataGridViewBuffer on eleven
    ''' grids, so a bulk load does not re-measure columns for each added row. Layout stays suspended
    ''' until SetDataGridViewsBackToDynamic resumes the same eleven grids. A grid added here must
    ''' also be added there, or it never lays out again.
    ''' </summary>
    Private Sub SetDataGridViewstoStaticTemprorarily()
        ManageViewsDataGridView.SuspendLayout()
        ManageViewsDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        SetDataGridViewBuffer(ManageViewsDataGridView)

        ManageSheetsDataGridView.SuspendLayout()
        ManageSheetsDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        SetDataGridViewBuffer(ManageSheetsDataGridView)

        LevelDataGrid.SuspendLayout()
        LevelDataGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        SetDataGridViewBuffer(LevelDataGrid)

        ViewsToCreateDataGrid.SuspendLayout()
        ViewsToCreateDataGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        SetDataGridViewBuffer(ViewsToCreateDataGrid)

        ViewsPerLevelDataGrid.SuspendLayout()
        ViewsPerLevelDataGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        SetDataGridViewBuffer(ViewsPerLevelDataGrid)

        ViewsPerProjectDataGrid.SuspendLayout()
        ViewsPerProjectDataGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        SetDataGridViewBuffer(ViewsPerProjectDataGrid)

        SheetsToCreateDataGrid.SuspendLayout()
        SheetsToCreateDataGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        SetDataGridViewBuffer(SheetsToCreateDataGrid)

        SheetsPerLevelDataGrid.SuspendLayout()
        SheetsPerLevelDataGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        SetDataGridViewBuffer(SheetsPerLevelDataGrid)

        SheetsPerProjectDataGrid.SuspendLayout()
        SheetsPerProjectDataGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        SetDataGridViewBuffer(SheetsPerProjectDataGrid)

        WorksetsDataGridView.SuspendLayout()
        WorksetsDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        SetDataGridViewBuffer(WorksetsDataGridView)

        SelectParentViewsDataGridView.SuspendLayout()
        SelectParentViewsDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        SetDataGridViewBuffer(SelectParentViewsDataGridView)

    End Sub

    ''' <summary>
    ''' Reverses SetDataGridViewstoStaticTemprorarily grid by grid. Auto-sizing returns to AllCells,
    ''' so once the rows are in, every column is sized once to fit all of its cells, header
    ''' included.
    ''' </summary>
    Private Sub SetDataGridViewsBackToDynamic()
        ManageViewsDataGridView.ResumeLayout()
        ManageViewsDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        ManageSheetsDataGridView.ResumeLayout()
        ManageSheetsDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        LevelDataGrid.ResumeLayout()
        LevelDataGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        ViewsToCreateDataGrid.ResumeLayout()
        ViewsToCreateDataGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        ViewsPerLevelDataGrid.ResumeLayout()
        ViewsPerLevelDataGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        ViewsPerProjectDataGrid.ResumeLayout()
        ViewsPerProjectDataGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        SheetsToCreateDataGrid.ResumeLayout()
        SheetsToCreateDataGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        SheetsPerLevelDataGrid.ResumeLayout()
        SheetsPerLevelDataGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        SheetsPerProjectDataGrid.ResumeLayout()
        SheetsPerProjectDataGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        WorksetsDataGridView.ResumeLayout()
        WorksetsDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        SelectParentViewsDataGridView.ResumeLayout()
        SelectParentViewsDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
    End Sub

    ''' <summary>
    ''' The form's Load event runs an empty body, so no setup happens from this handler.
    ''' </summary>
    Private Sub ProjectSetup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


    End Sub

    ''' <summary>
    ''' Returns the template workbook paths to offer. Paths 1 to 3 are read from keys in an ini file
    ''' inside a folder under My Documents. Path 1 falls back to this user's default workbook when
    ''' it is empty or its file is gone, and that fallback is written back to the ini. The default
    ''' workbook is appended unless already present. Example: path 1 points to a deleted file, path
    ''' 2 is "C:\a.xlsx" and path 3 is "", which gives [default, C:\a.xlsx]. The default is not
    ''' added a second time because path 1 already became it.
    ''' </summary>
    Function GetRecentTemplatesListFromIni() As System.Collections.Generic.List(Of String)
        Dim MyDocs As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments)
        Dim RFTemplateFolder As String = MyDocs & "\BradeRia Files\"
        ' My.Computer.FileSystem.CreateDirectory does nothing when the folder already exists, and
        ' it makes sure the ini can later be written into it.
        My.Computer.FileSystem.CreateDirectory(RFTemplateFolder)
        Dim ProjectSetupTemplatePath1 As String = ""
        Dim ProjectSetupTemplatePath2 As String = ""
        Dim ProjectSetupTemplatePath3 As String = ""
        Dim IniFilePath As String = RFTemplateFolder & "RFSettings.ini"
        Dim ThisUsertemplateFile As String
        ' The default workbook depends on the Windows user domain, compared upper-cased. A domain
        ' containing one marker, or equal to another, picks a domain-specific workbook name; every
        ' other domain picks the general one.
        If System.Environment.UserDomainName.ToUpper.Contains("GARNETRA") = True Or System.Environment.UserDomainName.ToUpper = "EXAMPLECORP" Then
            ThisUsertemplateFile = RFTemplateFolder & "View And Sheet Creator Data-GARNETRA.xlsx"
        Else
            ThisUsertemplateFile = RFTemplateFolder & "View And Sheet Creator Data.xlsx"
        End If
        Dim ReccomendedTemplateList As New System.Collections.Generic.List(Of String)
        Try
            ' With no ini file, all three paths stay "", so path 1 takes the default and
            ' WriteorCreateValueAndIni is the call that stores it.
            If System.IO.File.Exists(IniFilePath) = True Then
                ProjectSetupTemplatePath1 = FileRoutines.ReadValueFromIni("ProjectSetupTemplatePath1", IniFilePath)
                ProjectSetupTemplatePath2 = FileRoutines.ReadValueFromIni("ProjectSetupTemplatePath2", IniFilePath)
                ProjectSetupTemplatePath3 = FileRoutines.ReadValueFromIni("ProjectSetupTemplatePath3", IniFilePath)
            End If
            ' A path whose file has moved or been deleted is treated the same as an empty one.
            ' File.Exists("") is False, so both tests agree on an empty value.
            If ProjectSetupTemplatePath1 = "" Or System.IO.File.Exists(ProjectSetupTemplatePath1) = False Then
                ProjectSetupTemplatePath1 = ThisUsertemplateFile
                FileRoutines.WriteorCreateValueAndIni(IniFilePath, "ProjectSetupTemplatePath1", ProjectSetupTemplatePath1)
            End If
            If ProjectSetupTemplatePath1 <> "" Then
                ReccomendedTemplateList.Add(ProjectSetupTemplatePath1)
            End If
            ' Paths 2 and 3 go into the list exactly as read; their files are not checked for
            ' existence.
            If ProjectSetupTemplatePath2 <> "" Then
                ReccomendedTemplateList.Add(ProjectSetupTemplatePath2)
            End If
            If ProjectSetupTemplatePath3 <> "" Then
                ReccomendedTemplateList.Add(ProjectSetupTemplatePath3)
            End If
            ' List.Contains compares whole strings exactly, so the default is skipped only when
            ' one entry is the identical text.
            If ReccomendedTemplateList.Contains(ThisUsertemplateFile) = False Then
                ReccomendedTemplateList.Add(ThisUsertemplateFile)
            End If
            Return ReccomendedTemplateList
        Catch ex As Exception
            If ReccomendedTemplateList.Contains(ThisUsertemplateFile) = False Then
                ReccomendedTemplateList.Add(ThisUsertemplateFile)
            End If
            Return ReccomendedTemplateList
        End Try
    End Function


    ''' <summary>
    ''' Lists the sheets of the linked model named in LinkedModelComboBox as number and name rows.
    ''' With empty combo text it returns and leaves the grid as it was.
    ''' </summary>
    Private Sub RefreshLinkedSheetsLists()
        If LinkedModelComboBox.Text = "" Then Exit Sub
        Dim LinkDoc As Autodesk.Revit.DB.Document = GetDocumentFromDocumentName(LinkedModelComboBox.Text)

        Dim MySheetList As System.Collections.Generic.ICollection(Of Autodesk.Revit.DB.Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_Sheets, LinkDoc)
        DoneInitializing = False
        LinkedModelSheetsDataGridView.Rows.Clear()
        DoneInitializing = True
        ' Elements that are not ViewSheet, and template sheets, are skipped. A sheet whose
        ' IsTemplate read throws is still listed, because only the test is skipped. A sheet whose
        ' number or name cannot be read is left out, and the loop goes on.
        For Each SingleElement In MySheetList
            Dim ThisSheet As Autodesk.Revit.DB.ViewSheet = TryCast(SingleElement, Autodesk.Revit.DB.ViewSheet)
            If IsNothing(ThisSheet) = False Then
                Try
                    If ThisSheet.IsTemplate = True Then Continue For
                Catch ex As Exception
                    Dim justthetext As String = ""
                End Try
                Try
                    Dim thissheetnum As String = ThisSheet.SheetNumber
                    Dim thissheetname As String = ThisSheet.Name
                    LinkedModelSheetsDataGridView.Rows.Add(thissheetnum, thissheetname)
                Catch ex As Exception
                    Dim justthetext As String = ""
                End Try

            End If
        Next
        ' Sheet numbers are strings, so the ascending sort is textual. For example, "A10" sorts
        ' before "A2".
        LinkedModelSheetsDataGridView.Sort(LinkedModelSheetsDataGridView.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
        LinkedModelSheetsDataGridView.Refresh()
    End Sub


    ''' <summary>
    ''' Rebuilds ManageSheetsDataGridView from every non-template sheet of MyDoc. The columns are
    ''' element id, number, name, placeholder flag, sheet-list flag, and two flags for the revision
    ''' chosen in RevisionToManageComboBox. Rows are filtered by ManageSheetsSearchBox. The method
    ''' then refills the sheet-number choices of ManageViewsDataGridView and, when the custom column
    ''' is shown, its values. All grid work sits between the static and dynamic layout calls.
    ''' </summary>
    Private Sub RefreshCurrentSheetsLists()
        SetDataGridViewstoStaticTemprorarily()

        Dim DocOfElement As Autodesk.Revit.DB.Document = MyDoc

        Dim MySheetList As System.Collections.Generic.ICollection(Of Autodesk.Revit.DB.Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_Sheets, DocOfElement)
        DoneInitializing = False
        ManageSheetsDataGridView.Rows.Clear()
        DoneInitializing = True
        ' Color.Empty returns both buttons to their default back color, since the freshly loaded
        ' list holds no pending changes.
        ManageSheetsDiscardButton.BackColor = System.Drawing.Color.Empty
        ManageSheetsApplyChangesButton.BackColor = System.Drawing.Color.Empty
        ' Mono raises CellValueChanged while Rows.Add fills in a row's values (Windows does not), so the flag
        ' stays off until the rows are in and the listed values are not marked as edits.
        DoneInitializing = False
        For Each SingleElement In MySheetList
            Dim ThisSheet As Autodesk.Revit.DB.ViewSheet = TryCast(SingleElement, Autodesk.Revit.DB.ViewSheet)
            If IsNothing(ThisSheet) = False Then
                Try
                    If ThisSheet.IsTemplate = True Then Continue For
                Catch ex As Exception
                    Dim justthetext As String = ""
                End Try
                Try
                    Dim thissheetnum As String = ThisSheet.SheetNumber
                    Dim thissheetname As String = ThisSheet.Name
                    Dim InSheetListText As String = ""
                    ' "Appears In Sheet List" is read as an integer. 1 shows "True" and
                    ' any other value shows "False". A sheet without the parameter keeps "" in
                    ' that column.
                    Dim ScheduledParam As Parameter = ThisSheet.Parameter(BuiltInParameter.SHEET_SCHEDULED)
                    If IsNothing(ScheduledParam) = False Then
                        Select Case ScheduledParam.AsInteger
                            Case = 1
                                InSheetListText = "True"
                            Case Else
                                InSheetListText = "False"
                        End Select
                    End If

                    ' Both flags compare against the combo text. RevOnSheetThisrev checks every
                    ' revision that GetAllRevisionIds reports for the sheet.
                    ' AddedRevOnSheetThisRev checks only the revisions from
                    ' GetAdditionalRevisionIds. A revision added to the sheet by hand therefore
                    ' sets both flags, while one that appears only through revision clouds sets
                    ' just the first.
                    Dim RevOnSheetThisrev As String = "False"
                    Dim AddedRevOnSheetThisRev As String = "False"
                    Dim IdsRevisionsOnSheet As IList(Of ElementId) = ThisSheet.GetAllRevisionIds
                    Dim additionalids As IList(Of ElementId) = ThisSheet.GetAdditionalRevisionIds
                    For Each SingleId In IdsRevisionsOnSheet
                        Dim ThisRev As Revision = MyDoc.GetElement(SingleId)
                        If IsNothing(ThisRev) = False Then
                            Dim ThisRevisionString As String
                            Dim RevisionSettings As RevisionSettings = RevisionSettings.GetRevisionSettings(MyDoc)

                            ' Under either numbering setting the text is "sequence number:
                            ' description". For example, revision 3 described "Issued for Tender"
                            ' gives "3: Issued for Tender", and the flag turns "True" only on an
                            ' exact match with the combo text.
                            If RevisionSettings.RevisionNumbering = Autodesk.Revit.DB.RevisionNumbering.PerSheet Then
                                ThisRevisionString = ThisRev.SequenceNumber & ": " & ThisRev.Description
                            Else
                                ThisRevisionString = ThisRev.SequenceNumber & ": " & ThisRev.Description
                            End If
                            If RevisionToManageComboBox.Text = ThisRevisionString Then
                                RevOnSheetThisrev = "True"
                            End If
                        End If
                    Next
                    For Each SingleId In additionalids
                        Dim ThisRev As Revision = MyDoc.GetElement(SingleId)
                        If IsNothing(ThisRev) = False Then
                            Dim ThisRevisionString As String
                            Dim RevisionSettings As RevisionSettings = RevisionSettings.GetRevisionSettings(MyDoc)

                            ' Same matching as above, applied to the revisions added directly to
                            ' the sheet.
                            If RevisionSettings.RevisionNumbering = Autodesk.Revit.DB.RevisionNumbering.PerSheet Then
                                ThisRevisionString = ThisRev.SequenceNumber & ": " & ThisRev.Description
                            Else
                                ThisRevisionString = ThisRev.SequenceNumber & ": " & ThisRev.Description
                            End If

                            If RevisionToManageComboBox.Text = ThisRevisionString Then
                                AddedRevOnSheetThisRev = "True"
                            End If
                        End If
                    Next
                    If IsNothing(ManageSheetsSearchBox.Text) Then ManageSheetsSearchBox.Text = ""
                    ' The search is a case-insensitive substring test on number or name, and an
                    ' empty box lists everything. For example, "a1" matches number "A101" and also
                    ' name "Plan A1". Sheets hidden by the search are still read in full,
                    ' revisions included, before the test drops them.
                    If ManageSheetsSearchBox.Text = "" Or thissheetnum.ToLower.Contains(ManageSheetsSearchBox.Text.ToLower) Or thissheetname.ToLower.Contains(ManageSheetsSearchBox.Text.ToLower) Then
                        ' The first column holds the sheet's ElementId. Later code that acts on a
                        ' row can use it to reach the sheet without matching by number.
                        ManageSheetsDataGridView.Rows.Add(ThisSheet.Id, thissheetnum, thissheetname, ThisSheet.IsPlaceholder.ToString, InSheetListText, RevOnSheetThisrev, AddedRevOnSheetThisRev)
                    End If
                Catch ex As Exception
                    Dim justthetext As String = ""
                End Try

            End If
        Next
        DoneInitializing = True
        ' Sorting uses column 1, the sheet number, because column 0 holds the element id.
        ManageSheetsDataGridView.Sort(ManageSheetsDataGridView.Columns.Item(1), System.ComponentModel.ListSortDirection.Ascending)
        ManageSheetsDataGridView.Refresh()

        ' Replaces the choices of the sheet-number combo column in the views grid with every
        ' ViewSheet number in MyDoc. This list is independent of the search box, so filtering
        ' sheets never removes choices from the views grid.
        Dim SheetsColumn As DataGridViewComboBoxColumn
        SheetsColumn = TryCast(ManageViewsDataGridView.Columns("ManageViewsGridSheetNum"), DataGridViewComboBoxColumn)

        If Not SheetsColumn Is Nothing Then
            Dim sheetcollector As New Autodesk.Revit.DB.FilteredElementCollector(MyDoc)
            Dim typeFilter As New ElementClassFilter(GetType(Autodesk.Revit.DB.ViewSheet), False)

            Dim sheetlistofelms As ICollection(Of Element) = sheetcollector.WherePasses(typeFilter).ToElements()


            Dim masterviewlist As List(Of String) = New List(Of String)
            Dim count As Integer = 0
            For Each SINGLESHEET In sheetlistofelms
                count += 1
                Dim thissheet As Autodesk.Revit.DB.ViewSheet = TryCast(SINGLESHEET, Autodesk.Revit.DB.ViewSheet)
                If Not IsNothing(thissheet) Then
                    masterviewlist.Add(thissheet.SheetNumber)
                End If
            Next
            ' The "" and "---" entries let a view's cell show no sheet, or the "---" value that
            ' RefreshLinkedViewsLists also treats as not placed. A combo cell whose value is
            ' missing from DataSource raises the grid's DataError event. Sorting puts "" first.
            masterviewlist.Add("")
            masterviewlist.Add("---")
            masterviewlist.Sort()
            SheetsColumn.DataSource = masterviewlist
        End If

        ' Layout and auto-sizing are restored before UpdateCustomSheetColumnValues runs, so it
        ' works on grids that lay out normally again.
        SetDataGridViewsBackToDynamic()

        ' The custom column is filled only while it is visible, so a hidden column costs no extra
        ' pass over the sheets.
        If ManageSheetsDataGridView.Columns.Item("ColumnCustom").Visible = True Then
            UpdateCustomSheetColumnValues()
        End If

    End Sub


    ''' <summary>
    ''' Reads each view of the linked model once and fills three grids. The viewports grid gets
    ''' every view that has a sheet number, with sheet name and position. Two plan grids get
    ''' identical rows for floor, ceiling, area and structural plans. When ComputeViewportLocations
    ''' is False, positions show "&lt;not computed&gt;" and the sheet search is skipped. Nothing
    ''' happens while DoneInitializing is False or no linked model is chosen. A progress bar with a
    ''' cancel button runs throughout.
    ''' </summary>
    Private Sub RefreshLinkedViewsLists(ByVal ComputeViewportLocations As Boolean)
        If DoneInitializing = False Then Exit Sub
        If LinkedModelComboBox.Text = "" Then Exit Sub
        Dim PositionTypeForViews As String
        ' The checked radio button picks the anchor point that GetViewPositionOnSheetFromCrop
        ' reports. When none of the eight listed buttons is checked, "BottomLeft" is used.
        If ViewportTopLeftRadioButton.Checked = True Then
            PositionTypeForViews = "TopLeft"
        ElseIf ViewportTopCenterRadioButton.Checked = True Then
            PositionTypeForViews = "TopCenter"
        ElseIf ViewportTopRightRadioButton.Checked = True Then
            PositionTypeForViews = "TopRight"
        ElseIf ViewportMiddleLeftRadioButton.Checked = True Then
            PositionTypeForViews = "MiddleLeft"
        ElseIf ViewportMiddleCenterRadioButton.Checked = True Then
            PositionTypeForViews = "MiddleCenter"
        ElseIf ViewportMiddleRightRadioButton.Checked = True Then
            PositionTypeForViews = "MiddleRight"
        ElseIf ViewportBottomCenterRadioButton.Checked = True Then
            PositionTypeForViews = "BottomCenter"
        ElseIf ViewportBottomRightRadioButton.Checked = True Then
            PositionTypeForViews = "BottomRight"
        Else
            PositionTypeForViews = "BottomLeft"
        End If

        Dim LinkDoc As Autodesk.Revit.DB.Document = GetDocumentFromDocumentName(LinkedModelComboBox.Text)
        Dim GenTools As New GeneralTools
        Dim linkedSheetList As ICollection(Of Autodesk.Revit.DB.Element)
        Dim lscollector As New Autodesk.Revit.DB.FilteredElementCollector(LinkDoc)
        Dim categoryFilter As New Autodesk.Revit.DB.ElementCategoryFilter(BuiltInCategory.OST_Sheets)
        ' The inverted class filter drops ElementType, so linkedSheetList holds only sheet instances from
        ' the linked model.
        Dim typeFilterExclude As New Autodesk.Revit.DB.ElementClassFilter(GetType(ElementType), True)
        Dim lsFilter As New Autodesk.Revit.DB.LogicalAndFilter(categoryFilter, typeFilterExclude)

        linkedSheetList = lscollector.WherePasses(lsFilter).ToElements()

        Dim MyViewList As System.Collections.Generic.ICollection(Of Autodesk.Revit.DB.Element) = ReturnElementCollectionFromCategory(BuiltInCategory.OST_Views, LinkDoc)
        ' The flag is lowered only around the three Clear calls; rows added later go in with it
        ' raised. While it is down, any call into this method exits at its first check.
        DoneInitializing = False
        LinkedDependentViewsForReferenceDataGridView.Rows.Clear()
        LinkedViewPlansForCreateTabDataGridView.Rows.Clear()
        LinkedViewportsDataGridView.Rows.Clear()
        DoneInitializing = True

        ProgressBottomLabel.Text = "Gathering Linked View Data.."
        ' The maximum equals the element count, and Value grows by one per element before any
        ' skip. It therefore ends at exactly Maximum and never exceeds it.
        ProgressBarBottom.Maximum = MyViewList.Count
        ProgressBottomLabel.Visible = True
        ProgressBarBottom.Visible = True
        ProgressBottomLabel.Refresh()
        ProgressCancelButton.Visible = True


        ProgressBarBottom.Value = 0
        For Each SingleElement In MyViewList
            ProgressBarBottom.Value += 1
            ' Every fifth element the bar repaints and DoEvents lets the form process clicks. This
            ' is how a click on the cancel button can set HasCancelled for the check that follows.
            ' After a cancel, the rows already added are kept and still sorted below.
            If ProgressBarBottom.Value Mod 5 = 0 Then
                ProgressBarBottom.Refresh()
                System.Windows.Forms.Application.DoEvents()
            End If
            If HasCancelled = True Then
                MsgBox("User Cancelled.", , "User Cancelled")
                ProgressCancelButton.Visible = False
                Exit For
            End If
            Dim ThisView As Autodesk.Revit.DB.View = TryCast(SingleElement, Autodesk.Revit.DB.View)
            If IsNothing(ThisView) = False Then
                Try
                    If ThisView.IsTemplate = True Then Continue For
                Catch ex As Exception
                    Dim justthetext As String = ""
                End Try
                Try
                    Dim thisviewname As String = ThisView.Name
                    ' Column 1 holds the view template name. With no template it holds "[Custom
                    ' Crop Shape]" when the crop shape is set and "[Crop Region]" otherwise. For a
                    ' view with no template, the id resolves to no element and the name stays "",
                    ' which leads to those crop labels.
                    Dim viewtemplateparam As Autodesk.Revit.DB.Parameter = ThisView.Parameter(BuiltInParameter.VIEW_TEMPLATE)
                    Dim viewtemplateid As Autodesk.Revit.DB.ElementId = Nothing
                    Dim viewtemplate As Autodesk.Revit.DB.Element = Nothing
                    If IsNothing(viewtemplateparam) = False Then viewtemplateid = viewtemplateparam.AsElementId
                    If IsNothing(viewtemplateid) = False Then viewtemplate = LinkDoc.GetElement(viewtemplateid)
                    Dim MyViewTemplateName As String = ""
                    If IsNothing(viewtemplate) = False Then MyViewTemplateName = viewtemplate.Name
                    If MyViewTemplateName = "" Then
                        Dim cropviepes As ViewCropRegionShapeManager = ThisView.GetCropRegionShapeManager
                        If cropviepes.ShapeSet = True Then MyViewTemplateName = "[Custom Crop Shape]"
                        If MyViewTemplateName = "" Then MyViewTemplateName = "[Crop Region]"
                    End If
                    Dim Viewscale As String = ThisView.Scale
                    Dim DisplayName As String = ""
                    ' VIEWER_SHEET_NUMBER holds the number of the sheet the view is placed on.
                    ' Views with "" or "---" get no viewports row.
                    Dim SheetNumParameter As Parameter = ThisView.Parameter(BuiltInParameter.VIEWER_SHEET_NUMBER)
                    If IsNothing(SheetNumParameter) = False Then DisplayName = SheetNumParameter.AsString

                    Dim ViewportX As String = ""
                    Dim ViewportY As String = ""
                    Dim ParentSheetName As String = ""
                    If DisplayName <> "" And DisplayName <> "---" Then
                        Dim thesheet As Autodesk.Revit.DB.ViewSheet = Nothing
                        If ComputeViewportLocations = True Then
                            ' Each placed view searches the linked sheet list linearly, and the
                            ' first sheet with the same number wins. Any failure in this lookup
                            ' skips the whole view through the outer Catch.
                            For Each sh In linkedSheetList
                                Dim vsh As Autodesk.Revit.DB.ViewSheet = TryCast(sh, Autodesk.Revit.DB.ViewSheet)
                                If vsh.SheetNumber = DisplayName Then
                                    thesheet = vsh
                                    Exit For
                                End If
                            Next
                            If IsNothing(thesheet) = False Then      'It has a valid sheet already assigned in the document so get relative position
                                ParentSheetName = thesheet.Name
                                Dim myvps2 As ICollection(Of ElementId) = thesheet.GetAllViewports
                                ' The view's viewport is found by comparing VIEWPORT_VIEW_NAME
                                ' with the view name. The point comes back in feet, Revit's
                                ' internal length unit, and is converted to project units. If no
                                ' viewport matches, X and Y stay "" but the row is still added
                                ' with the sheet name.
                                For Each vp2 In myvps2
                                    Dim thisvp2 As Autodesk.Revit.DB.Viewport = LinkDoc.GetElement(vp2)
                                    Dim viewnameofvp As Autodesk.Revit.DB.Parameter = thisvp2.Parameter(BuiltInParameter.VIEWPORT_VIEW_NAME)
                                    If IsNothing(viewnameofvp) = False Then
                                        If viewnameofvp.AsString = thisviewname Then
                                            Dim coverlapoint As XYZ = GenTools.GetViewPositionOnSheetFromCrop(ThisView, thisvp2, thesheet, PositionTypeForViews, False, MyDoc)
                                            ViewportX = ConvertFeetToProjectUnits(coverlapoint.X).ToString
                                            ViewportY = ConvertFeetToProjectUnits(coverlapoint.Y).ToString
                                            Exit For
                                        End If
                                    End If

                                Next
                            End If
                        Else
                            ViewportX = "<not computed>"
                            ViewportY = "<not computed>"
                        End If
                        ' This row is added for placed views of every type, before the plan-only
                        ' filter below drops non-plan views.
                        LinkedViewportsDataGridView.Rows.Add(DisplayName, ParentSheetName, thisviewname, ViewportX, ViewportY)
                    End If

                    ' Only floor, ceiling, area and structural (engineering) plans continue to the
                    ' two plan grids.
                    If ThisView.ViewType <> Autodesk.Revit.DB.ViewType.FloorPlan And ThisView.ViewType <> Autodesk.Revit.DB.ViewType.CeilingPlan And ThisView.ViewType <> Autodesk.Revit.DB.ViewType.AreaPlan And ThisView.ViewType <> Autodesk.Revit.DB.ViewType.EngineeringPlan Then Continue For
                    ' The dependency text decides two marks. Text containing "prim" in any case
                    ' replaces column 1 with "[USE DEPENDENTS]". Text containing "Dependent on",
                    ' case-sensitive, greys the row after sorting.
                    Dim DepParam As Autodesk.Revit.DB.Parameter = ThisView.Parameter(BuiltInParameter.VIEW_DEPENDENCY)
                    Dim MyParentFloorName As String
                    If IsNothing(DepParam) = True Then
                        MyParentFloorName = ""
                    Else
                        MyParentFloorName = DepParam.AsString
                    End If
                    If MyParentFloorName.ToLower.Contains("prim") Then
                        MyViewTemplateName = "[USE DEPENDENTS]"
                    End If
                    LinkedDependentViewsForReferenceDataGridView.Rows.Add(thisviewname, MyViewTemplateName, Viewscale, MyParentFloorName)
                    LinkedViewPlansForCreateTabDataGridView.Rows.Add(thisviewname, MyViewTemplateName, Viewscale, MyParentFloorName)
                Catch ex As Exception
                    Dim justthetext As String = ""
                End Try
            End If
        Next

        ' Hides the progress controls and clears HasCancelled, so the next run does not stop at
        ' its first element.
        ProgressBottomLabel.Text = "Finishing..."
        ProgressBarBottom.Value = 0
        ProgressBottomLabel.Visible = False
        ProgressBarBottom.Visible = False
        HasCancelled = False
        ProgressCancelButton.Visible = False


        ' Colouring is applied after sorting, and the cell styles move with their rows. Column 3
        ' holds the dependency text, and a row whose text contains "Dependent on" has all four
        ' cells greyed.
        LinkedDependentViewsForReferenceDataGridView.Sort(LinkedDependentViewsForReferenceDataGridView.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
        For Each LVRmyrow As DataGridViewRow In LinkedDependentViewsForReferenceDataGridView.Rows
            Dim ThisPhaseValue As String
            If LVRmyrow.Cells(3).Value IsNot Nothing Then
                ThisPhaseValue = LVRmyrow.Cells(3).Value.ToString
                If ThisPhaseValue.Contains("Dependent on") Then
                    LVRmyrow.Cells(0).Style.BackColor = System.Drawing.Color.LightGray
                    LVRmyrow.Cells(1).Style.BackColor = System.Drawing.Color.LightGray
                    LVRmyrow.Cells(2).Style.BackColor = System.Drawing.Color.LightGray
                    LVRmyrow.Cells(3).Style.BackColor = System.Drawing.Color.LightGray
                End If
            End If
        Next
        LinkedDependentViewsForReferenceDataGridView.Refresh()

        ' The create-tab grid received the same rows as the reference grid, so it is sorted and
        ' greyed by the same rule.
        LinkedViewPlansForCreateTabDataGridView.Sort(LinkedViewPlansForCreateTabDataGridView.Columns(0), System.ComponentModel.ListSortDirection.Ascending)

        For Each LVRmyrow As DataGridViewRow In LinkedViewPlansForCreateTabDataGridView.Rows
            Dim ThisPhaseValue As String
            If LVRmyrow.Cells(3).Value IsNot Nothing Then
                ThisPhaseValue = LVRmyrow.Cells(3).Value.ToString
                If ThisPhaseValue.Contains("Dependent on") Then
                    LVRmyrow.Cells(0).Style.BackColor = System.Drawing.Color.LightGray
                    LVRmyrow.Cells(1).Style.BackColor = System.Drawing.Color.LightGray
                    LVRmyrow.Cells(2).Style.BackColor = System.Drawing.Color.LightGray
                    LVRmyrow.Cells(3).Style.BackColor = System.Drawing.Color.LightGray
                End If
            End If
        Next
        LinkedViewPlansForCreateTabDataGridView.Refresh()

        ' Sorted on column 0, the sheet number, as text, so views on the same sheet end up next to
        ' each other.
        LinkedViewportsDataGridView.Sort(LinkedViewportsDataGridView.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
        LinkedViewportsDataGridView.Refresh()

    End Sub


End Class
