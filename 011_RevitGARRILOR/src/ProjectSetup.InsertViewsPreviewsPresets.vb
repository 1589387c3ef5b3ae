' Exports PNG previews of the views picked in the selected-views grid and shows them in an
' embedded browser. It also handles the controls for choosing views from a model file or from
' saved presets, and saves and reads presets in a tab-separated text file. Rows in both grids hold
' view name, view type and model path, in that order. AllInsertViewsProperties and
' ListOfPresetNames are shared by the save, read and refresh routines. DoneInitializing stops
' selection changes from regenerating previews while the preset list boxes are rebuilt.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.ComponentModel
Imports System.Text

Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

#Region "Preview Code"

    ''' <summary>
    ''' Works in three passes. First, for each selected row it checks whether a current cached image
    ''' exists; if not, it finds or opens the model, locates the view and groups it under its
    ''' document. Second, it exports the grouped views. Third, it rescans the cache for images
    ''' matching the selected rows and writes them into WebBrowser2 as an HTML page.
    ''' </summary>
    Private Sub GeneratePreviewsOfSelectedViews()
        ' Shaded and hidden-line/wireframe views both go to PNG, fitted horizontally to 800 pixels
        ' at 72 DPI.
        Dim MyImageOptions As New ImageExportOptions
        MyImageOptions.ShadowViewsFileType = Autodesk.Revit.DB.ImageFileType.PNG
        MyImageOptions.HLRandWFViewsFileType = Autodesk.Revit.DB.ImageFileType.PNG
        MyImageOptions.ZoomType = Autodesk.Revit.DB.ZoomFitType.FitToPage
        MyImageOptions.FitDirection = FitDirectionType.Horizontal

        ' SetOfViews limits export to the ids passed to SetViewsAndSheets in the export loop
        ' below.
        MyImageOptions.ExportRange = ExportRange.SetOfViews

        MyImageOptions.ShouldCreateWebSite = False
        MyImageOptions.ImageResolution = ImageResolution.DPI_72
        MyImageOptions.PixelSize = 800

        Dim FolderPath As String = BradeRiaFilesPath & "ProjectSetupShowPreviewsCache\"
        ' The cache folder is created if it is not already there, so GetFiles below has a folder
        ' to read.
        My.Computer.FileSystem.CreateDirectory(FolderPath)

        'ChoosenImages are images to be used for preview
        Dim ChoosenImages As New List(Of String)
        ' This snapshot is taken once, before anything is exported. Images written during this
        ' call are only seen by the second scan further down.
        Dim FilesInCachFolder() As String = System.IO.Directory.GetFiles(FolderPath, "*.png")
        ' Holds one entry per document, each listing the views to export from it.
        Dim DocumentsToCopyFrom As New List(Of DocumentWithViewsToCopy)

        'Place holder to stop repeated attempts to load a corrupted or missing file
        Dim FailedToLoadObject As New List(Of String)

        'This code is to generate preview iamges.   It places preview images into cache.
        Dim ThisRowCount As Int32 = DataGridViewInsertViewsSelected.SelectedRows.Count
        If ThisRowCount <> 0 Then
            For i = 0 To ThisRowCount - 1
                Dim SelectedRow As DataGridViewRow = DataGridViewInsertViewsSelected.SelectedRows(i)
                ' Column 0 is the view name, column 1 the view type text, column 2 the full model
                ' path.
                Dim MyViewName As String = SelectedRow.Cells(0).Value
                Dim MyViewType As String = SelectedRow.Cells(1).Value
                Dim Modelpath As String = SelectedRow.Cells(2).Value
                Dim OnlyModelName As String = ExtractFilename(Modelpath)
                ' Drops a four-character extension, so "Tower.rvt" becomes "Tower". Names of four
                ' characters or fewer are kept whole.
                If OnlyModelName.Length > 4 Then
                    OnlyModelName = OnlyModelName.Substring(0, OnlyModelName.Length - 4)
                End If

                'check to see what version of this view is already in the cache
                Dim ViewReadyForReading As Boolean = False
                Dim CachedFileLastWriteDateTime As Date
                Dim CacheImagePath As String = ""

                ' Asterisks and periods become hyphens before the view name is compared with
                ' cached file names.
                Dim MyFileName As String = MyViewName.Replace("*", "-")
                MyFileName = MyFileName.Replace(".", "-")
                ' A cached file matches when its name, minus ".png", starts with the model name
                ' and ends with the normalized view name. Every match goes into ChoosenImages. The
                ' last match found supplies the timestamp checked below.
                For Each FileInCache As String In FilesInCachFolder
                    Dim ThisFileName As Object = ExtractFilename(FileInCache)
                    ' ThisFileName is an Object, so these string calls are late-bound. Removing
                    ' four characters strips ".png".
                    ThisFileName = ThisFileName.Substring(0, ThisFileName.Length - 4)
                    If ThisFileName.StartsWith(OnlyModelName) _
                        And ThisFileName.EndsWith(MyFileName) Then
                        ChoosenImages.Add(FileInCache)
                        CacheImagePath = FileInCache
                        ViewReadyForReading = True
                    End If
                Next

                ' A cached image is reused only if it is at least as new as the model file. If the
                ' model file no longer exists, there is nothing to compare against, so the code
                ' goes on to try regenerating.
                If ViewReadyForReading = True Then
                    CachedFileLastWriteDateTime = IO.File.GetLastWriteTime(CacheImagePath)

                    'Compare the Create Date of the Cached Image with the Last Write Date of the model
                    ' If model file is newer, continue loading and get new preview

                    If IO.File.Exists(Modelpath) Then
                        Dim ModeFileLastWriteDateTime As Date = IO.File.GetLastWriteTime(Modelpath)
                        ' For example, a cache written at 10:00 against a model saved at 09:00
                        ' compares as 1, and the row is skipped. A model saved at 11:00 gives -1,
                        ' and the preview is rebuilt.
                        Select Case Date.Compare(CachedFileLastWriteDateTime, ModeFileLastWriteDateTime)
                            Case Is = -1
                                'Cached version is older than model file, continue for new preview
                            Case Is = 1
                                'Cached version is newer, do not load file
                                Continue For
                            Case Is = 0
                                'Write time is the same, do not load file
                                Continue For
                        End Select

                    End If
                End If

                'We get here only when we need to regenerate the preview cache.
                ' If we can view the Model Doc, pull data from there,
                ' else open doc.
                Dim ThisDoc As Document = Nothing
                ' Reuses a document that is already open when its PathName equals the row's path
                ' exactly. If several match, the last one found wins.
                For Each OpenDocItem As Document In MyApp.Application.Documents
                    If Modelpath = OpenDocItem.PathName Then
                        ThisDoc = OpenDocItem
                    End If
                Next

                'If Model Doc is not open, open it.
                If ThisDoc Is Nothing And IO.File.Exists(Modelpath) _
                    And (Not FailedToLoadObject.Contains(Modelpath)) Then
                    ' A model that fails to open is recorded so later rows from the same model do
                    ' not retry or show the message again. The list is local, so the next call
                    ' tries again.
                    Try
                        ThisDoc = RevitCommandData.Application.Application.OpenDocumentFile(Modelpath)
                    Catch ex As Exception
                        FailedToLoadObject.Add(Modelpath)
                        MsgBox("The following document failed to load: " & Modelpath & vbCrLf & ex.Message,, "Load Failed")
                    End Try
                End If

                'just about here is where we look for the correct view
                Dim ViewFound As View = Nothing
                If Not ThisDoc Is Nothing Then
                    'Get a list of all of the elements of this type.
                    Dim FilterCat1 As New ElementCategoryFilter(BuiltInCategory.OST_Sheets)
                    Dim FilterCat2 As New ElementCategoryFilter(BuiltInCategory.OST_Viewers)
                    Dim FilterCat3 As New ElementCategoryFilter(BuiltInCategory.OST_Views)
                    Dim FilterCat4 As New LogicalOrFilter(FilterCat2, FilterCat3)
                    Dim CatFilter As New LogicalOrFilter(FilterCat1, FilterCat4)

                    Dim AllElementsOfThisType As IList(Of Element) =
                    New FilteredElementCollector(ThisDoc) _
                    .WherePasses(CatFilter) _
                    .WhereElementIsNotElementType() _
                    .ToElements()

                    ' Elements that are not View instances are skipped. The first view matching
                    ' both name and type is used.
                    For Each ThisElement In AllElementsOfThisType
                        Dim ThisElementAsView = TryCast(ThisElement, View)
                        If ThisElementAsView Is Nothing Then Continue For
                        Dim ThisViewNameName = ThisElementAsView.Name
                        ' Sheets are compared in the form "number: name". A sheet numbered A101
                        ' named Plan therefore matches the row text "A101: Plan".
                        If ThisElementAsView.ViewType = ViewType.DrawingSheet Then
                            Dim ThisElementAsSheet = TryCast(ThisElementAsView, ViewSheet)
                            ThisViewNameName = ThisElementAsSheet.SheetNumber & ": " & ThisElementAsView.Name
                        End If
                        ' The type must also match the ViewType enum name stored in column 1, such
                        ' as "FloorPlan". Same-named views of other types are therefore not
                        ' confused.
                        If ThisViewNameName = MyViewName And ThisElementAsView.ViewType.ToString = MyViewType Then
                            ViewFound = ThisElementAsView
                            Exit For
                        End If
                    Next
                End If

                If Not ThisDoc Is Nothing Then
                    If ViewFound IsNot Nothing Then

                        'Create Document to Load View Info

                        Dim ThisDocPairWithViews As DocumentWithViewsToCopy = Nothing
                        ' Looks for an entry already collected for this document, so views from
                        ' one model are grouped together.
                        For Each DocumentWithViewsItem As DocumentWithViewsToCopy In DocumentsToCopyFrom
                            If DocumentWithViewsItem.DocumentToCopyFrom.Equals(ThisDoc) Then
                                'Document is already in list, use this existing instance
                                ThisDocPairWithViews = DocumentWithViewsItem
                                Exit For
                            End If
                        Next
                        ' A new entry receives the document it belongs to here.
                        If ThisDocPairWithViews.DocumentToCopyFrom Is Nothing Then
                            ThisDocPairWithViews.DocumentToCopyFrom = ThisDoc
                        End If
                        ' Starts from the entry's existing view list. Equals skips a view that is
                        ' already in it, so it is exported only once.
                        Dim MyViews As New List(Of View)
                        If Not ThisDocPairWithViews.MyListOfViews Is Nothing Then
                            MyViews = ThisDocPairWithViews.MyListOfViews
                        End If
                        Dim ViewExists As Boolean = False
                        For Each ExistingView As View In MyViews
                            If ExistingView.Equals(ViewFound) Then
                                'View already exists in this list
                                ViewExists = True
                                Exit For
                            End If
                        Next
                        If ViewExists = False Then MyViews.Add(ViewFound)
                        ThisDocPairWithViews.MyListOfViews = MyViews

                        'DocPairWithDims needs to be removed and readded in order to update its ListOfViews
                        For Each DocumentWithViewsItem As DocumentWithViewsToCopy In DocumentsToCopyFrom
                            If DocumentWithViewsItem.DocumentToCopyFrom.Equals(ThisDoc) Then
                                'Remove existing version.
                                DocumentsToCopyFrom.Remove(DocumentWithViewsItem)
                                'Document is already in list, use this existing instance
                                Exit For
                            End If
                        Next
                        DocumentsToCopyFrom.Add(ThisDocPairWithViews)

                    End If
                End If

                ' Rows reaching here with no view found are painted red and the missing-file label
                ' is shown. This covers an unopenable model, a missing file, or an unmatched name
                ' or type. Rows skipped earlier because their cache was current never reach this
                ' check.
                If ViewFound Is Nothing Then
                    SelectedRow.Cells(0).Style.ForeColor = System.Drawing.Color.Red
                    SelectedRow.Cells(1).Style.ForeColor = System.Drawing.Color.Red
                    SelectedRow.Cells(2).Style.ForeColor = System.Drawing.Color.Red
                    Me.MissingFileLabel.Visible = True
                End If

            Next
        End If

        'Create Views From Active List
        For Each Item As DocumentWithViewsToCopy In DocumentsToCopyFrom
            Dim ThisDoc As Document = Item.DocumentToCopyFrom
            ' The export base path is the cache folder plus the model's file name. The cache
            ' matching above expects exported names to start with the model name.
            MyImageOptions.FilePath = IO.Path.Combine(FolderPath, ExtractFilename(ThisDoc.PathName))

            'Switch to Create Each View Preview.
            For Each ThisView As View In Item.MyListOfViews
                Dim ViewsCollection As New List(Of ElementId)
                ' Views are exported one at a time, each with its own id list. A view that cannot
                ' be printed leaves the list empty, and its export is skipped.
                If ThisView.CanBePrinted = True Then
                    ViewsCollection.Add(ThisView.Id)
                End If

                If ViewsCollection.Count > 0 Then
                    MyImageOptions.SetViewsAndSheets(ViewsCollection)
                    ThisDoc.ExportImage(MyImageOptions)
                End If
            Next
        Next

        'look for Preview Images (eliminates charts and old images)
        Dim PreviewImages As New List(Of String)
        ' Rescans the cache after export, so newly written images are included.
        Dim FilesInFolder() As String = System.IO.Directory.GetFiles(FolderPath, "*.png")
        Dim ThisRowCount_1 As Int32 = DataGridViewInsertViewsSelected.SelectedRows.Count
        If ThisRowCount_1 <> 0 Then
            For i = 0 To ThisRowCount_1 - 1
                Dim SelectedRow As DataGridViewRow = DataGridViewInsertViewsSelected.SelectedRows(i)
                Dim MyViewName As String = SelectedRow.Cells(0).Value
                Dim MyViewType As String = SelectedRow.Cells(1).Value
                Dim ModelPath As String = SelectedRow.Cells(2).Value
                Dim OnlyModelName As String = ExtractFilename(ModelPath)
                If OnlyModelName.Length > 4 Then
                    'remove extension for display name
                    OnlyModelName = OnlyModelName.Substring(0, OnlyModelName.Length - 4)
                End If

                Dim MyFileName As String = MyViewName
                ' Sheet rows drop their "number: " prefix before matching, so "A101: Plan" is
                ' looked up as "Plan".
                If MyViewType = "DrawingSheet" Then
                    MyFileName = MyFileName.Substring(MyFileName.IndexOf(": ") + 2)
                End If
                MyFileName = MyFileName.Replace("*", "-")
                MyFileName = MyFileName.Replace(".", "-")

                ' Uses the same starts-with-model, ends-with-view test as the first pass. Every
                ' matching file goes into the page.
                For Each FileInFolder As String In FilesInFolder
                    Dim ThisFileName As Object = ExtractFilename(FileInFolder)
                    ThisFileName = ThisFileName.Substring(0, ThisFileName.Length - 4)
                    If ThisFileName.StartsWith(OnlyModelName) _
                        And ThisFileName.EndsWith(MyFileName) Then
                        PreviewImages.Add(FileInFolder)
                    End If
                Next

            Next
        End If

        ' Loads a blank page and opens a fresh document so the HTML below replaces whatever was
        ' shown before.
        WebBrowser2.Navigate("about:blank")
        WebBrowser2.Document.OpenNew(True)

        'Start of HTML code for preview Web Page
        Dim MyWebSite As String = "<HTML>"
        ' Declares UTF-8 and the page style; the shadow classes are defined here alongside the
        ' body border.
        MyWebSite &= "<head><meta http-equiv=""Content-Type"" content=""text/html; charset=utf-8""><style type=""text/css"">" & _
        "BODY { border-style:solid;}" & _
        " .RoundedShadow{border-radius: 14px;box-shadow: 4px 4px 10px #888888;}.SquareShadow{box-shadow: 4px 4px 10px #888888;} </style>"
        MyWebSite &= "<TITLE>View Previews</TITLE></head><BODY bgcolor=""#ededf1"">"

        ' Each image is scaled to 90% of the page width, up to 300 pixels, and captioned with a
        ' name taken from its file name.
        For Each PreviewImage As String In PreviewImages

            'Path to Image for preview
            MyWebSite &= "<div align=""center""><img style=""height: auto; width: 90%; max-width: 300px; padding:0px 0px 0px 0px;"" src=""" & PreviewImage & """ alt=""" & PreviewImage & """></div>"

            'Add Image Label
            Dim PreviewImageName As String = System.IO.Path.GetFileNameWithoutExtension(PreviewImage)
            ' The caption starts two characters after the first hyphen, and a leftover " - " is
            ' trimmed. For example, "Model-X - Level 1" gives " - Level 1" and then "Level 1".
            PreviewImageName = PreviewImageName.Substring(PreviewImageName.IndexOf("-") + 2)
            If PreviewImageName.Length > 3 Then
                If PreviewImageName.StartsWith(" - ") Then
                    PreviewImageName = PreviewImageName.Substring(3)
                End If
            End If
            MyWebSite &= "<div align=""center""><p><u>" & PreviewImageName & "</u></p></div>"

            MyWebSite &= "<BR><BR>"

        Next

        'End of html data
        MyWebSite &= "</BODY></HTML>"

        ' Writing the assembled string and refreshing displays the preview page.
        WebBrowser2.Document.Write(MyWebSite)
        WebBrowser2.Refresh()

    End Sub

#End Region

#Region "Insert View Handlers"

    ''' <summary>
    ''' Runs on both check and uncheck. When checked, it asks for a model file if the path box is
    ''' empty, or otherwise reloads that file's views into the grid. The file path controls are
    ''' shown only in file mode, and the preset rename and delete buttons only in preset mode.
    ''' </summary>
    Private Sub RadioButtonRVTFile_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonRVTFile.CheckedChanged
        If RadioButtonRVTFile.Checked = True Then
            If Me.TextBoxRVTFilePath.Text = "" Then
                SelectRVTFile()
            Else
                GetCurrentViewListFromRVTFile(Me.TextBoxRVTFilePath.Text)
                FillDataGridFromCurrentViewList()
            End If

        End If
        Me.TextBoxRVTFilePath.Visible = RadioButtonRVTFile.Checked
        Me.ButtonSelectRVTFile.Visible = RadioButtonRVTFile.Checked

        Me.RenameButton.Visible = Not RadioButtonRVTFile.Checked
        Me.DeletePresetButton.Visible = Not RadioButtonRVTFile.Checked
        Me.DeleteFromSourceButton.Visible = Not RadioButtonRVTFile.Checked
    End Sub

    Private Sub DataGridViewInsertViewsSelected_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridViewInsertViewsSelected.CellContentClick

    End Sub

    ''' <summary>
    ''' Does nothing until DoneInitializing is set. After that, each selection change reruns the
    ''' whole preview pass, which may open model files, but only when previews are switched on.
    ''' </summary>
    Private Sub DataGridViewInsertViewsSelected_SelectionChanged(sender As Object, e As System.EventArgs) Handles DataGridViewInsertViewsSelected.SelectionChanged
        If Me.DoneInitializing = False Then Exit Sub

        If Me.CheckBoxShowPreviews.Checked = True Then GeneratePreviewsOfSelectedViews()

    End Sub

    ''' <summary>
    ''' The timer is stopped first, so each start yields one refresh. The list is refreshed from the
    ''' model file or from the selected presets, depending on mode. A non-empty search box is tinted
    ''' to show a filter is active.
    ''' </summary>
    Private Sub InsertViewsSearchTimer_Tick(sender As Object, e As EventArgs) Handles InsertViewsSearchTimer.Tick
        InsertViewsSearchTimer.Stop()

        If RadioButtonRVTFile.Checked = True Then
            FillDataGridFromCurrentViewList()
        Else
            RefreshViewsListFromSelectedPreset()
        End If

        If Not Me.InsertViewsSearchBox.Text = "" Then
            InsertViewsSearchBox.BackColor = System.Drawing.Color.LightGoldenrodYellow
        Else
            InsertViewsSearchBox.BackColor = System.Drawing.Color.Empty
        End If

    End Sub

    ''' <summary>
    ''' Rows are removed from the last selected index down, because each removal shrinks
    ''' SelectedRows. The grid is then resized and sorted by view name, and missing-file rows are
    ''' marked again.
    ''' </summary>
    Private Sub RemoveFromListButton_Click(sender As Object, e As EventArgs) Handles RemoveFromListButton.Click

        'Check each ListBoxViewSheetSetRVT is selected
        Dim SelectedRowCount As Int32 = DataGridViewInsertViewsSelected.SelectedRows.Count
        If SelectedRowCount <> 0 Then
            For i = SelectedRowCount - 1 To 0 Step -1
                Me.DataGridViewInsertViewsSelected.Rows.Remove(Me.DataGridViewInsertViewsSelected.SelectedRows(i))
            Next
            Me.DataGridViewInsertViewsSelected.AutoResizeRows()
            Me.DataGridViewInsertViewsSelected.AutoResizeColumns()
            Me.DataGridViewInsertViewsSelected.Sort(DataGridViewInsertViewsSelected.Columns(0), ListSortDirection.Ascending)
        End If

        MarkMissingFileRowsRed()

    End Sub

    ''' <summary>
    ''' Empties the selected-views grid and hides the missing-file label, since no rows remain to be
    ''' flagged.
    ''' </summary>
    Private Sub ClearSelectedSPListBox_Click(sender As Object, e As EventArgs) Handles ClearSelectedSPListBox.Click
        Me.DataGridViewInsertViewsSelected.Rows.Clear()
        Me.MissingFileLabel.Visible = False
    End Sub

    Private Sub DataGridInsertViewList_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridInsertViewList.CellContentClick

    End Sub

    ''' <summary>
    ''' A double-click on a cell's content adds the selected views to the selected-views grid.
    ''' </summary>
    Private Sub DataGridInsertViewList_CellContentDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridInsertViewList.CellContentDoubleClick
        AddSelectedViewsToList()
    End Sub

#End Region

#Region "Saved Preset Handlers"

    ''' <summary>
    ''' Saves every row of the selected-views grid under a name the user enters. An existing preset
    ''' with that name is replaced. The file is then rewritten and read back, and the preset list
    ''' boxes and view list are refreshed.
    ''' </summary>
    Private Sub SavePresetButton_Click(sender As Object, e As EventArgs) Handles SavePresetButton.Click
        Dim MyTextFileName As String = Me.CurrentPresetsFileBox.Text
        'Make sure text file exists
        If Not IO.File.Exists(MyTextFileName) Then
            ' A missing presets file is first created holding one empty line, in UTF-16. If that
            ' fails, the dialog is shown, and the in-use check below then reports the missing file
            ' and exits.
            Try
                Dim TempList As New List(Of String)
                TempList.Add("")
                Dim MyArray As Array
                MyArray = TempList.ToArray
                Dim enumerableData As System.Collections.Generic.IEnumerable(Of String) = TryCast(MyArray, System.Collections.Generic.IEnumerable(Of String))
                IO.File.WriteAllLines(MyTextFileName, enumerableData, System.Text.Encoding.Unicode)
            Catch ex As Exception
                TaskDialog.Show("Unable to Write Presets File", "Unable to Write Presets File.  Folder may be read-only.")
            End Try
        End If

        ' Saving stops here if the file is missing or cannot be opened exclusively.
        If FileInUse(MyTextFileName) = True Then
            MsgBox("File: " & MyTextFileName & " is in use or read-only.  Check file permissions or try saving to a different file.",, "Permission Denied")
            Exit Sub
        End If

        ' The dialog receives the existing names; an empty result means the user cancelled.
        Dim SPSave As New SPTemplateSave(ListOfPresetNames)
        SPSave.Text = "Save As Preset"
        SPSave.Label1.Text = "Enter preset name:"
        SPSave.ShowDialog()
        Dim ChosenName As String = SPSave.SelectedName
        If ChosenName = "" Then Exit Sub

        'If NewName is in the list, delete the existing preset from global list
        If ListOfPresetNames.Contains(ChosenName) Then
            ' Matching entries are gathered first and removed afterwards, because removing from
            ' AllInsertViewsProperties while looping over it would throw.
            Dim TempList As New List(Of InsertViewsProperty)
            For Each IVP As InsertViewsProperty In AllInsertViewsProperties
                If IVP.PresetName = ChosenName Then TempList.Add(IVP)
            Next
            For Each IVP As InsertViewsProperty In TempList
                AllInsertViewsProperties.Remove(IVP)
            Next
        End If

        ' All rows are saved, not only the selected ones.
        Dim ThisRowCount As Int32 = DataGridViewInsertViewsSelected.Rows.Count
        If ThisRowCount <> 0 Then

            For i = 0 To ThisRowCount - 1

                Dim SelectedRow As DataGridViewRow = DataGridViewInsertViewsSelected.Rows(i)
                Dim MyViewName As String = SelectedRow.Cells(0).Value
                Dim MyViewType As String = SelectedRow.Cells(1).Value
                Dim Modelpath As String = SelectedRow.Cells(2).Value

                'Save Into List of All Items
                'Add to PresetViews List
                Dim TempIV As New InsertViewsProperty
                TempIV.PresetName = ChosenName
                TempIV.ViewName = MyViewName
                TempIV.ViewType = MyViewType
                TempIV.ModelPath = Modelpath
                AllInsertViewsProperties.Add(TempIV)

            Next
        End If

        ' Reading the file back rebuilds ListOfPresetNames and AllInsertViewsProperties from what
        ' was actually written.
        WriteTextFileFromPresets()
        'Set ListBoxInsertViewsPresets
        ReadPresetsFromTextFile(Me.CurrentPresetsFileBox.Text)

        ' DoneInitializing is cleared while the list boxes are reset, so the preview handler does
        ' not run during that change.
        DoneInitializing = False
        ' The first selected preset stays selected; with none selected, the saved one is.
        SetListBoxesFromPresets(If(ListBoxInsertViewsPresets.SelectedItems.Count > 0, ListBoxInsertViewsPresets.SelectedItems(0).ToString, ChosenName))
        DoneInitializing = True

        ' Reloads the view list so it reflects the saved preset.
        RefreshViewsListFromSelectedPreset()

    End Sub

    ''' <summary>
    ''' Fills the view list with entries from every selected preset. When the search box has text,
    ''' only entries containing it, case-insensitively, in name, type or path are kept. Every row is
    ''' then selected and the grid sorted by view name.
    ''' </summary>
    Private Sub RefreshViewsListFromSelectedPreset()

        'Clear Existing Rows
        Me.DataGridInsertViewList.Rows.Clear()

        'Add Values to Rows
        If InsertViewsSearchBox.Text = "" Then

            For Each IVP As InsertViewsProperty In AllInsertViewsProperties
                If ListBoxInsertViewsPresets.SelectedItems.Contains(IVP.PresetName) Then
                    Me.DataGridInsertViewList.Rows.Add(IVP.ViewName, IVP.ViewType, IVP.ModelPath)
                End If
            Next

        Else

            For Each IVP As InsertViewsProperty In AllInsertViewsProperties
                If ListBoxInsertViewsPresets.SelectedItems.Contains(IVP.PresetName) Then
                    If IVP.ViewName.ToLower.Contains(InsertViewsSearchBox.Text.ToLower) _
                        Or IVP.ViewType.ToLower.Contains(InsertViewsSearchBox.Text.ToLower) _
                        Or IVP.ModelPath.ToLower.Contains(InsertViewsSearchBox.Text.ToLower) Then
                        Me.DataGridInsertViewList.Rows.Add(IVP.ViewName, IVP.ViewType, IVP.ModelPath)
                    End If
                End If
            Next

        End If

        'Refresh DataGrid
        Me.DataGridInsertViewList.AutoResizeRows()
        Me.DataGridInsertViewList.AutoResizeColumns()
        ' Selecting every row means a following add takes the whole filtered list unless the user
        ' narrows it.
        For Each row As DataGridViewRow In Me.DataGridInsertViewList.Rows
            row.Selected = True
        Next
        Me.DataGridInsertViewList.Sort(DataGridInsertViewList.Columns(0), ListSortDirection.Ascending)

    End Sub

    ''' <summary>
    ''' Returns True if the file is missing or cannot be opened with a read-write lock. Otherwise
    ''' the function keeps its default result of False. The file is closed again straight after a
    ''' successful open.
    ''' </summary>
    Function FileInUse(ByVal sFile As String) As Boolean
        Dim iFileNumber As Short

        If System.IO.File.Exists(sFile) Then
            'Ok, now we know the file exists...try to open it
            Try
                'Get a free file number
                iFileNumber = FreeFile()
                'If we get here, we know that we can get a free file number
                '  and therefore we can open the file
                '  if the file is in use by someone else, this will error out
                FileOpen(iFileNumber, sFile, OpenMode.Binary, OpenAccess.ReadWrite,
                  OpenShare.LockReadWrite)
                'If we get here, then we were able to open the file
                'Meaning the file is NOT in use.
                'Close the file and return False
                FileClose(iFileNumber)
            Catch
                'We'll get here if the FileOpen failed
                'Meaning the file is in use, or the filepath doesn't exist.
                'Return True
                FileInUse = True
            End Try
        Else
            'Oops, the file doesn't exist!
            FileInUse = True
        End If

    End Function

#End Region

#Region "Read Preset Lists from Text File"

    ''' <summary>
    ''' Clears both preset lists before reading, so a missing file leaves them empty. Each useful
    ''' line holds five tab-separated fields: the marker "InsertViewsPreset", preset name, view
    ''' name, view type and model path. Lines with any other marker are ignored.
    ''' </summary>
    Private Sub ReadPresetsFromTextFile(MyFileName As String)

        ListOfPresetNames.Clear()
        AllInsertViewsProperties.Clear()

        'Read from File
        Dim MyFileContents As Array
        Dim MyListOfFileContents As New List(Of String)

        'Transfer Arary to List
        If IO.File.Exists(MyFileName) Then
            ' ReadAllLines picks up the encoding from the byte-order mark, so the UTF-16 file
            ' written by the save routine reads correctly.
            MyFileContents = System.IO.File.ReadAllLines(MyFileName)
            MyListOfFileContents.AddRange(MyFileContents)

        Else

            Exit Sub

        End If

        'Parse each line with Tabs
        Try

            For Index As Int32 = 0 To MyListOfFileContents.Count - 1

                Try

                    'Look for "" return entry
                    If MyListOfFileContents(Index).Trim = "" Then
                        'this line is blank
                        Continue For
                    End If

                    ' A line with fewer than five fields throws an index error. The inner Catch
                    ' reports it with a 1-based line number and moves on to the next line.
                    Dim ThisLineSplit() As String = MyListOfFileContents(Index).Split(vbTab)

                    If ThisLineSplit(0) = "InsertViewsPreset" Then

                        Dim ivp As New InsertViewsProperty
                        ivp.PresetName = ThisLineSplit(1)
                        ' Each preset name is added once, in the order it first appears in the
                        ' file.
                        If Not ListOfPresetNames.Contains(ivp.PresetName) Then
                            ListOfPresetNames.Add(ivp.PresetName)
                        End If
                        ivp.ViewName = ThisLineSplit(2)
                        ivp.ViewType = ThisLineSplit(3)

                        Dim ModelPath As String = ThisLineSplit(4)
                        ' A leading %UserProfile% is replaced with the current user's profile
                        ' folder, so saved paths can work on other accounts.
                        If ModelPath.StartsWith("%UserProfile%") Then
                            Dim HomeFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
                            ModelPath = ModelPath.Replace("%UserProfile%", HomeFolder)
                        End If
                        ivp.ModelPath = ModelPath

                        AllInsertViewsProperties.Add(ivp)

                    End If
                Catch ex As Exception

                    TaskDialog.Show("Read Error", "Error reading line " & Index + 1 & " of file: " & MyFileName & " .  This line will be skipped." & vbCrLf & vbCrLf & _
                                    "Contents of entry with error: " & MyListOfFileContents(Index) & vbCrLf & vbCrLf & ex.Message)
                End Try


            Next

        Catch ex As Exception
            ' Catches anything the per-line handler does not; the message is shown and reading
            ' stops.
            MsgBox(ex.Message,, "Read Error")
        End Try

    End Sub

#End Region


End Class
