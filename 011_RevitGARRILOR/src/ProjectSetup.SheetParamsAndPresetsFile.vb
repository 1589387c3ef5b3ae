Imports Autodesk.Revit.DB

Partial Public Class ProjectSetup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills the manage-sheets grid's custom column with each sheet's value of the parameter or
    ''' property named in ComboBoxSheetParams.
    ''' </summary>
    Private Sub UpdateCustomSheetColumnValues()
        Dim GT As New GeneralTools
        DoneInitializing = False
        For Each Row As DataGridViewRow In ManageSheetsDataGridView.Rows
            Dim ThisSheet As Element = MyDoc.GetElement(New ElementId(CInt(Row.Cells(0).Value.ToString)))
            If ThisSheet IsNot Nothing Then Row.Cells("ColumnCustom").Value = GT.GetParameterOrPropertyValue(ThisSheet, ComboBoxSheetParams.Text, MyDoc, "Either", MyDoc)
        Next
        DoneInitializing = True
    End Sub

    ''' <summary>The chosen (or typed, on Enter) parameter is shown in the custom column, which an empty choice hides.</summary>
    Private Sub ComboBoxSheetParams_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxSheetParams.SelectedIndexChanged
        ManageSheetsDataGridView.Columns("ColumnCustom").HeaderText = ComboBoxSheetParams.Text
        ManageSheetsDataGridView.Columns("ColumnCustom").Visible = (ComboBoxSheetParams.Text <> "")
        If ComboBoxSheetParams.Text <> "" Then UpdateCustomSheetColumnValues()
    End Sub

    Private Sub ComboBoxSheetParams_KeyDown(sender As Object, e As KeyEventArgs) Handles ComboBoxSheetParams.KeyDown
        If e.KeyCode = Keys.Enter Then ComboBoxSheetParams_SelectedIndexChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Points the insert-views rows' model paths (column 2) at the closest copy of their share and
    ''' at this version's copy of the model (a year in the path changed to this version when that
    ''' file exists): the selection list, and with AlsoPresetList the preset's list too.
    ''' </summary>
    Private Sub ConvertInsertViewsDataGridPathsAndVersions(AlsoPresetList As Boolean)
        Dim Grids As New List(Of DataGridView) From {DataGridViewInsertViewsSelected}
        If AlsoPresetList Then Grids.Add(DataGridInsertViewList)
        For Each Grid As DataGridView In Grids
            For Each Row As DataGridViewRow In Grid.Rows
                Dim ModelPath As String = FileRoutines.ConvertPathToClosestTTNetworkResource(CStr(Row.Cells(2).Value))
                Dim ThisVersionPath As String = System.Text.RegularExpressions.Regex.Replace(ModelPath, "20\d\d", MyApp.Application.VersionNumber)
                If IO.File.Exists(ThisVersionPath) Then ModelPath = ThisVersionPath
                Row.Cells(2).Value = ModelPath
            Next
        Next
    End Sub

    ''' <summary>
    ''' Writes every insert-views preset to the presets file (UTF-16), one tab-separated line per
    ''' view: "InsertViewsPreset", preset, view, view type, model path (the home folder written as
    ''' %UserProfile%, as the reader expands it).
    ''' </summary>
    Public Sub WriteTextFileFromPresets()
        Dim HomeFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
        Dim Lines As New List(Of String)
        For Each IVP As InsertViewsProperty In AllInsertViewsProperties
            Dim ModelPath As String = IVP.ModelPath
            If ModelPath.StartsWith(HomeFolder) Then ModelPath = "%UserProfile%" & ModelPath.Substring(HomeFolder.Length)
            Lines.Add("InsertViewsPreset" & vbTab & IVP.PresetName & vbTab & IVP.ViewName & vbTab & IVP.ViewType & vbTab & ModelPath)
        Next
        Try
            System.IO.File.WriteAllLines(CurrentPresetsFileBox.Text, Lines, System.Text.Encoding.Unicode)
        Catch ex As Exception
            Autodesk.Revit.UI.TaskDialog.Show("Unable to Write Presets File", "Unable to Write Presets File.  Folder may be read-only.")
        End Try
    End Sub

    ''' <summary>Lists the presets (then "&lt;None&gt;") and selects the given one, else the first.</summary>
    Private Sub SetListBoxesFromPresets(ByVal PresetNameToselect As Object)
        ListBoxInsertViewsPresets.Items.Clear()
        For Each MyString In ListOfPresetNames
            ListBoxInsertViewsPresets.Items.Add(MyString)
        Next
        ListBoxInsertViewsPresets.Items.Add("<None>")
        If ListBoxInsertViewsPresets.Items.Contains(PresetNameToselect) Then
            ListBoxInsertViewsPresets.SetSelected(ListBoxInsertViewsPresets.Items.IndexOf(PresetNameToselect), True)
        Else
            ListBoxInsertViewsPresets.SetSelected(0, True)
        End If
    End Sub

    ''' <summary>
    ''' Applies the manage-views grid's changed (red) cells to the views in one transaction: name,
    ''' sheet (the view's viewport is moved to the sheet of that number, "" or "---" takes it off),
    ''' scope box, scale, phase, phase filter, title on sheet, viewport type, the viewport's X/Y (its
    ''' point at the chosen alignment, in project units, as the grid reads it) and its title's line length
    ''' and offset (feet). A cell that fails stays red and is listed; the grid is then read again from the model.
    ''' </summary>
    Private Sub ManageViewsApplyChangesButton_Click(sender As Object, e As EventArgs) Handles ManageViewsApplyChangesButton.Click
        Dim ListOfErrors As New List(Of String)
        Dim ByName = Function(ClassType As Type, Name As String) As ElementId
                         Dim Found As Element = New FilteredElementCollector(MyDoc).OfClass(ClassType).FirstOrDefault(Function(x) x.Name = Name)
                         Return If(Found Is Nothing, ElementId.InvalidElementId, Found.Id)
                     End Function
        Dim GT As New GeneralTools
        Dim Align As String = If(GroupBox12.Controls.OfType(Of RadioButton).FirstOrDefault(Function(r) r.Checked)?.Name.Replace("Viewport", "").Replace("RadioButton", ""), "BottomLeft")
        Dim t As New Transaction(MyDoc, "Set View Parameter Values")
        t.Start()
        For Each Row As DataGridViewRow In ManageViewsDataGridView.Rows
            If Row.Cells(0).Value Is Nothing OrElse CStr(Row.Cells(0).Value) = "" Then Continue For
            Dim ThisView As View = TryCast(MyDoc.GetElement(New ElementId(CInt(Row.Cells(0).Value))), View)
            If ThisView Is Nothing Then Continue For
            For Each Cell As DataGridViewCell In Row.Cells
                If Cell.Style.ForeColor <> System.Drawing.Color.Red Then Continue For
                Dim Value As String = If(Cell.Value Is Nothing, "", Cell.Value.ToString)
                Dim ThisViewport As Viewport = New FilteredElementCollector(MyDoc).OfClass(GetType(Viewport)).Cast(Of Viewport).FirstOrDefault(Function(v) v.ViewId = ThisView.Id)
                Try
                    Select Case Cell.ColumnIndex
                        Case 1 : ThisView.Name = Value
                        Case 2
                            If ThisViewport IsNot Nothing Then MyDoc.Delete(ThisViewport.Id)
                            If Value <> "" And Value <> "---" Then
                                Dim TargetSheet As ViewSheet = New FilteredElementCollector(MyDoc).OfClass(GetType(ViewSheet)).Cast(Of ViewSheet).First(Function(s) s.SheetNumber = Value)
                                Dim SheetBox As BoundingBoxUV = TargetSheet.Outline
                                Viewport.Create(MyDoc, TargetSheet.Id, ThisView.Id, New XYZ((SheetBox.Min.U + SheetBox.Max.U) / 2, (SheetBox.Min.V + SheetBox.Max.V) / 2, 0))
                            End If
                        Case 3 : ThisView.Parameter(BuiltInParameter.VIEWER_VOLUME_OF_INTEREST_CROP).Set(ByName(GetType(Element), Value))
                        Case 4 : ThisView.Scale = CInt(Value)
                        Case 7 : ThisView.Parameter(BuiltInParameter.VIEW_PHASE).Set(ByName(GetType(Phase), Value))
                        Case 8 : ThisView.Parameter(BuiltInParameter.VIEW_PHASE_FILTER).Set(ByName(GetType(PhaseFilter), Value))
                        Case 11 : ThisView.Parameter(BuiltInParameter.VIEW_DESCRIPTION).Set(Value)
                        Case 12 : ThisViewport.ChangeTypeId(ByName(GetType(ElementType), Value))
                        Case 9, 10
                            Dim AtNow As XYZ = GT.GetViewPositionOnSheetFromCrop(ThisView, ThisViewport, MyDoc.GetElement(ThisViewport.SheetId), Align, True, MyDoc)
                            Dim Wanted As Double = ConvertProjectUnitsToFeet(CDbl(Value))
                            GT.MoveAtoB(MyDoc, ThisViewport, AtNow, If(Cell.ColumnIndex = 9, New XYZ(Wanted, AtNow.Y, 0), New XYZ(AtNow.X, Wanted, 0)))
                        Case 13 : ThisViewport.LabelLineLength = CDbl(Value)
                        Case 14 : ThisViewport.LabelOffset = New XYZ(CDbl(Value), ThisViewport.LabelOffset.Y, 0)
                        Case 15 : ThisViewport.LabelOffset = New XYZ(ThisViewport.LabelOffset.X, CDbl(Value), 0)
                    End Select
                    Cell.Style.ForeColor = Nothing
                Catch ex As Exception
                    ListOfErrors.Add("View: " & ThisView.Name & ", " & ManageViewsDataGridView.Columns(Cell.ColumnIndex).HeaderText & ": " & ex.Message)
                End Try
            Next
        Next
        t.Commit()
        ManageViewsDiscardButton.BackColor = Nothing
        ManageViewsApplyChangesButton.BackColor = Nothing
        If ListOfErrors.Count > 0 Then
            Dim EV As New ErrorViewer
            EV.CircuitsListBox.Items.AddRange(ListOfErrors.ToArray)
            EV.ShowDialog()
        End If
        RefreshProjectViewsLists(ManageViewportLocationsCheckBox.Checked)
        MsgBox("Done setting parameters.", , "Modify Views")
    End Sub


End Class
