Imports Autodesk.Revit.DB
Imports System.IO
Imports Excel = Microsoft.Office.Interop.Excel

''' <summary>
''' One line of the project's history file: a range drafted from a workbook, where it went and the options
''' it was drawn with (all text, in the order the file and the history grid keep them).
''' </summary>
Public Structure DraftXLProjectFile
    Public Source, Range, RevitView, CADFile, DateUpdated, FontBaseSize, FontNumerator, FontDenominator, FontUnits,
        CellWidthScale, CellHeightScale, TextboxWidthScale, ViewFactorScale, LineStyleThin, LineStyleMedium,
        LineStyleThick, UseShading, UseColors As String
End Structure

''' <summary>
''' One drawing step ("Rectangle", "MText" or "Line") with its inputs as text; a Structure, so Distinct
''' drops repeats by value. GetDrawingCommandsFromExcelRange says what each input holds.
''' </summary>
Public Structure DrawingCommand
    Public TypeName, Input1, Input2, Input3, Input4, Input5, Input6, Input7, Input8, Input9, Input10,
        Input11, Input12, Input13, Input14, Input15, Input16 As String
End Structure

''' <summary>A text note to move after drawing, from where it was created to where its cell wants it.</summary>
Public Structure TextElementToMove
    Public TextElementID As ElementId
    Public TextOriginalLocation As XYZ
    Public TextNewLocation As XYZ
    Public Justification As Integer
    Public TextAngle As Double
End Structure

Partial Public Class DraftXL
    Inherits System.Windows.Forms.Form

    ''' <summary>The options a range is drawn with, as the option boxes (or a history line) give them.</summary>
    Public Structure XLImportOptions
        Public FontSize, FontSizeNumerator, FontDenominator, InchesVsMm, CellWidthScale, CellHeight, TextBoxWidth,
            ViewScaleFactor, ThinLineStyle, MediumLineStyle, ThickLineStyle As String
        Public UseExcelShading, UseExcelColors As Boolean
    End Structure

    Private Delegate Function GetDrawingCommandsFromExcelRangeMultiThreadDelegate(ByVal MyRange As Excel.Range, ByVal IsMultiThreaded As Boolean, ByVal Options As XLImportOptions) As List(Of DrawingCommand)

    ''' <summary>
    ''' Turns the cells of a range into drawing commands, in inches, with the whole range's top left at 0,0
    ''' and Y going up. A cell (a merged area counts once, at its first cell) gives a Rectangle when it has a
    ''' border or a fill, and an MText when it shows text. An Excel font of FontSize points becomes
    ''' FontSizeNumerator/FontDenominator (inches or mm); cells scale with the text, times CellWidthScale or
    ''' CellHeight, and everything but the text size times ViewScaleFactor.
    ''' Rectangle: Input1 left X, Input2 top Y, Input3 width, Input4 height, Input5 fill colour, Input7 to
    ''' Input10 the top, bottom, left and right borders (0 none, 1 thin, 2 medium, 3 thick, 4 double), Input11
    ''' "True" when filled. MText: Input1 X (left, right or middle by alignment), Input2 top Y, Input3 text size
    ''' (inches or mm), Input4 box width, Input5 justification (1-3 top, 4-6 middle, 7-9 bottom; in each
    ''' left, right, centre), Input6 angle, Input7 text, Input8 to Input10 bold, italic, underline ("True"),
    ''' Input11 font, Input12 to Input15 the cell's top, bottom, left and right, Input16 the font colour.
    ''' In the multi-threaded read each block of rows is placed within GlobalExcelRange.
    ''' </summary>
    Private Function GetDrawingCommandsFromExcelRange(ByVal MyRange As Excel.Range, ByVal IsMultiThreaded As Boolean, ByVal Options As XLImportOptions) As List(Of DrawingCommand)
        Dim Commands As New List(Of DrawingCommand)
        Dim Whole As Excel.Range = If(IsMultiThreaded, GlobalExcelRange, MyRange)
        Dim TextPerPoint As Double = CDbl(Options.FontSizeNumerator) / CDbl(Options.FontDenominator) / CDbl(Options.FontSize)
        Dim InchPerPoint As Double = If(Options.InchesVsMm = "mm", TextPerPoint / 25.4, TextPerPoint)
        Dim Sx As Double = InchPerPoint * CDbl(Options.CellWidthScale) * CDbl(Options.ViewScaleFactor)
        Dim Sy As Double = InchPerPoint * CDbl(Options.CellHeight) * CDbl(Options.ViewScaleFactor)
        Dim Left0 As Double, Top0 As Double
        SyncLock Whole.Worksheet ' Excel answers one call at a time
            Left0 = Whole.Left : Top0 = Whole.Top
        End SyncLock
        For Each RowRange As Excel.Range In MyRange.Rows
            For Each Cell As Excel.Range In RowRange.Cells
                SyncLock Whole.Worksheet
                    AddCellDrawingCommands(Commands, Cell, Left0, Top0, Sx, Sy, TextPerPoint, Options)
                End SyncLock
            Next
            SyncLock _lockObject
                ProgCurrent += 1
                If Not IsMultiThreaded Then ProgressBar1.Value = Math.Min(ProgCurrent, ProgressBar1.Maximum)
            End SyncLock
        Next
        Return Commands
    End Function

    Private Sub AddCellDrawingCommands(Commands As List(Of DrawingCommand), Cell As Excel.Range, Left0 As Double, Top0 As Double, Sx As Double, Sy As Double, TextPerPoint As Double, Options As XLImportOptions)
        Dim Area As Excel.Range = Cell.MergeArea
        If Area.Row <> Cell.Row Or Area.Column <> Cell.Column Then Exit Sub ' drawn at the area's first cell
        Dim X As Double = (Area.Left - Left0) * Sx, Y As Double = -(Area.Top - Top0) * Sy
        Dim W As Double = Area.Width * Sx, H As Double = Area.Height * Sy
        If W <= 0 Or H <= 0 Then Exit Sub ' hidden row or column
        Dim Filled As Boolean = CInt(Area.Interior.Pattern) <> Excel.XlPattern.xlPatternNone
        Dim Codes As Integer() = {BorderCode(Area.Borders(Excel.XlBordersIndex.xlEdgeTop)), BorderCode(Area.Borders(Excel.XlBordersIndex.xlEdgeBottom)),
                                  BorderCode(Area.Borders(Excel.XlBordersIndex.xlEdgeLeft)), BorderCode(Area.Borders(Excel.XlBordersIndex.xlEdgeRight))}
        If Filled Or Codes.Max() > 0 Then
            Commands.Add(New DrawingCommand With {.TypeName = "Rectangle", .Input1 = CStr(X), .Input2 = CStr(Y), .Input3 = CStr(W), .Input4 = CStr(H),
                         .Input5 = CStr(Area.Interior.Color), .Input6 = "", .Input7 = CStr(Codes(0)), .Input8 = CStr(Codes(1)), .Input9 = CStr(Codes(2)),
                         .Input10 = CStr(Codes(3)), .Input11 = CStr(Filled), .Input12 = "", .Input13 = "", .Input14 = "", .Input15 = "", .Input16 = ""})
        End If
        Dim Text As String = CStr(Area.Text)
        If Text = "" Then Exit Sub
        Dim Pad As Double = 2 * Sx
        Dim Horizontal As Integer = 1, TextX As Double = X + Pad ' 1 left, 2 right, 3 centre
        Select Case CInt(Area.HorizontalAlignment)
            Case Excel.XlHAlign.xlHAlignRight : Horizontal = 2 : TextX = X + W - Pad
            Case Excel.XlHAlign.xlHAlignCenter, Excel.XlHAlign.xlHAlignCenterAcrossSelection : Horizontal = 3 : TextX = X + W / 2
            Case Excel.XlHAlign.xlHAlignGeneral
                If TypeOf Area.Value Is Double Then Horizontal = 2 : TextX = X + W - Pad ' Excel puts numbers right
        End Select
        Dim Vertical As Integer = 2 ' 0 top, 1 middle, 2 bottom
        Select Case CInt(Area.VerticalAlignment)
            Case Excel.XlVAlign.xlVAlignTop : Vertical = 0
            Case Excel.XlVAlign.xlVAlignCenter : Vertical = 1
        End Select
        Dim MyFont As Excel.Font = Area.Font
        Commands.Add(New DrawingCommand With {.TypeName = "MText", .Input1 = CStr(TextX), .Input2 = CStr(Y), .Input3 = CStr(CDbl(MyFont.Size) * TextPerPoint),
                     .Input4 = CStr((W - 2 * Pad) * CDbl(Options.TextBoxWidth)), .Input5 = CStr(Vertical * 3 + Horizontal), .Input6 = "0", .Input7 = Text,
                     .Input8 = CStr(CBool(MyFont.Bold)), .Input9 = CStr(CBool(MyFont.Italic)), .Input10 = CStr(CInt(MyFont.Underline) <> Excel.XlUnderlineStyle.xlUnderlineStyleNone),
                     .Input11 = CStr(MyFont.Name), .Input12 = CStr(Y), .Input13 = CStr(Y - H), .Input14 = CStr(X), .Input15 = CStr(X + W), .Input16 = CStr(MyFont.Color)})
    End Sub

    ''' <summary>0 no border, 1 thin (or hairline), 2 medium, 3 thick, 4 double.</summary>
    Private Function BorderCode(ByVal MyBorder As Excel.Border) As Integer
        If CInt(MyBorder.LineStyle) = Excel.XlLineStyle.xlLineStyleNone Then Return 0
        If CInt(MyBorder.LineStyle) = Excel.XlLineStyle.xlDouble Then Return 4
        If CInt(MyBorder.Weight) = Excel.XlBorderWeight.xlThick Then Return 3
        If CInt(MyBorder.Weight) = Excel.XlBorderWeight.xlMedium Then Return 2
        Return 1
    End Function

    ''' <summary>The history line a grid row shows (column 0 is its status, the 18 fields follow).</summary>
    Private Function GetDraftXLProjectFileFromSelectedDataGridRow(ByVal MyRow As DataGridViewRow) As DraftXLProjectFile
        Dim F(17) As String
        For i = 0 To 17
            F(i) = CStr(If(MyRow.Cells(i + 1).Value, ""))
        Next
        Return New DraftXLProjectFile With {.Source = F(0), .Range = F(1), .RevitView = F(2), .CADFile = F(3), .DateUpdated = F(4),
            .FontBaseSize = F(5), .FontNumerator = F(6), .FontDenominator = F(7), .FontUnits = F(8), .CellWidthScale = F(9),
            .CellHeightScale = F(10), .TextboxWidthScale = F(11), .ViewFactorScale = F(12), .LineStyleThin = F(13),
            .LineStyleMedium = F(14), .LineStyleThick = F(15), .UseShading = F(16), .UseColors = F(17)}
    End Function

    ''' <summary>The history file's line for a record: its 18 fields and five empty ones, tab-separated.</summary>
    Private Function DraftXLProjectFileLine(ByVal P As DraftXLProjectFile) As String
        Return String.Join(vbTab, {P.Source, P.Range, P.RevitView, P.CADFile, P.DateUpdated, P.FontBaseSize, P.FontNumerator,
            P.FontDenominator, P.FontUnits, P.CellWidthScale, P.CellHeightScale, P.TextboxWidthScale, P.ViewFactorScale,
            P.LineStyleThin, P.LineStyleMedium, P.LineStyleThick, P.UseShading, P.UseColors}) & vbTab & vbTab & vbTab & vbTab & vbTab
    End Function

    Private Sub DraftXL_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            FileRoutines.TranslateThisForm(Me, True)
        Catch ex As Exception
            MsgBox("Unable to translate this form.  " & ex.Message, , "Translation Error")
        End Try
    End Sub

    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        HasCancelled = True
    End Sub

    ''' <summary>Draws each selected history row again from its workbook and records the new date.</summary>
    Private Sub UpdateSelectedButton_Click(sender As Object, e As EventArgs) Handles UpdateSelectedButton.Click
        For Each cell As DataGridViewCell In DataGridView1.SelectedCells
            DataGridView1.Rows(cell.RowIndex).Selected = True
        Next
        Dim DraftXLFilePath As String = GetDraftXLFilePath()
        Dim ProjectFiles = DataGridView1.SelectedRows.Cast(Of DataGridViewRow)().Select(Function(r) GetDraftXLProjectFileFromSelectedDataGridRow(r)).ToList()
        If ProjectFiles.Count = 0 Then
            MsgBox("Please select a row to update.", MsgBoxStyle.OkOnly, "Select Row")
            Exit Sub
        End If
        CancelButton.Enabled = True
        For Each ProjectFile In ProjectFiles
            RunDrawingCommandsFromDXLFile(ProjectFile)
            ProjectFile.DateUpdated = ConvertDateToConcatenatedString(Date.Now())
            AddOrReplaceLineInTextFile(DraftXLFilePath, DraftXLProjectFileLine(ProjectFile))
        Next
        CancelButton.Enabled = False
        RefreshDataGridWithProjectFiles(DraftXLFilePath)
    End Sub

    ''' <summary>Opens the workbooks of the selected history rows in their own program.</summary>
    Private Sub OpenFileButton_Click(sender As Object, e As EventArgs) Handles OpenFileButton.Click
        For Each cell As DataGridViewCell In DataGridView1.SelectedCells
            Dim FileName As String = CStr(DataGridView1.Rows(cell.RowIndex).Cells(1).Value)
            FileName = FileName.Replace("%UserProfile%", Environment.GetFolderPath(Environment.SpecialFolder.UserProfile))
            Try
                Process.Start(FileName)
            Catch ex As Exception
                MsgBox("Unable to open file: " & FileName & vbCrLf & vbCrLf & ex.Message, , "Open File")
            End Try
        Next
    End Sub

    ''' <summary>Writes the grid, as edited, back to the history file.</summary>
    Private Sub ApplyChangesButton_Click(sender As Object, e As EventArgs) Handles ApplyChangesButton.Click
        Dim DraftXLFilePath As String = GetDraftXLFilePath()
        Dim Lines = DataGridView1.Rows.Cast(Of DataGridViewRow)().Where(Function(r) Not r.IsNewRow).Select(
            Function(r) DraftXLProjectFileLine(GetDraftXLProjectFileFromSelectedDataGridRow(r))).ToArray()
        Try
            File.WriteAllLines(DraftXLFilePath, Lines, System.Text.Encoding.Unicode)
        Catch ex As Exception
            MsgBox("Unable to Write History File for this Project to " + DraftXLFilePath + ".  " + ex.Message, , "Unable to Write History File")
        End Try
        RefreshDataGridWithProjectFiles(DraftXLFilePath)
    End Sub

    Private Sub DiscardButton_Click(sender As Object, e As EventArgs) Handles DiscardButton.Click
        RefreshDataGridWithProjectFiles(GetDraftXLFilePath())
    End Sub

    Private Sub DataGridView1_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick
    End Sub

    Private Sub DataGridView1_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellEnter
        If DoneInitializing = False Or e.ColumnIndex < 1 Then Exit Sub
        ' With cells (not whole rows) selected, typing goes straight into the cell.
        If DataGridView1.SelectedRows.Count = 0 Then DataGridView1.BeginEdit(True)
    End Sub

    Private Sub DataGridView1_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridView1.CellMouseDown
        If e.ColumnIndex >= 0 Then selectedcells = DataGridView1.SelectedCells
    End Sub

    Private Sub DataGridView1_CellMouseUp(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridView1.CellMouseUp
        If e.ColumnIndex >= 0 Then selectedcells = DataGridView1.SelectedCells
    End Sub

    Private Sub DataGridView1_RowHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridView1.RowHeaderMouseClick
        If e.RowIndex >= 0 Then DataGridView1.Rows(e.RowIndex).Selected = True
    End Sub

    Private Sub DataGridView1_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles DataGridView1.CurrentCellDirtyStateChanged
        If DataGridView1.IsCurrentCellDirty Then DataGridView1.CommitEdit(DataGridViewDataErrorContexts.Commit)
    End Sub

    ''' <summary>A value typed into one cell goes into every selected cell of its column; the change waits for
    ''' Apply Changes (or Discard Changes).</summary>
    Private Sub DataGridView1_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellValueChanged
        If DoneInitializing = False Or e.RowIndex < 0 Or Not DataGridView1.IsCurrentCellInEditMode Then Exit Sub
        DoneInitializing = False
        If selectedcells IsNot Nothing Then
            For Each Cell As DataGridViewCell In selectedcells
                If Cell.ColumnIndex = e.ColumnIndex Then Cell.Value = DataGridView1.Rows(e.RowIndex).Cells(e.ColumnIndex).Value
            Next
        End If
        DoneInitializing = True
        ApplyChangesButton.BackColor = Drawing.Color.LightGreen
        DiscardButton.BackColor = Drawing.Color.LightCoral
    End Sub

    Private Sub DataGridView1_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles DataGridView1.DataError
        e.ThrowException = False
    End Sub

    Private Sub ListBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox1.SelectedIndexChanged
        If ExcelFileNameTextBox.Text = "" Or ListBox1.SelectedItems.Count = 0 Then Exit Sub
        If ListBox1.SelectedItems.Count > 1 Then
            RevitViewNameTextBox.Text = "<Default_Multiple_Ranges>"
        Else
            Dim FileNameString As String = New FileInfo(ExcelFileNameTextBox.Text).Name
            If FileNameString.Contains(".") Then FileNameString = FileNameString.Substring(0, FileNameString.LastIndexOf("."))
            RevitViewNameTextBox.Text = FileNameString & "_" & Strings.Mid(ListBox1.SelectedItem.ToString, 2)
        End If
    End Sub

    Private Sub TextBoxSearch_TextChanged(sender As Object, e As EventArgs) Handles TextBoxSearch.TextChanged
        ' The list is filtered once typing pauses.
        SearchTimer1.Stop()
        SearchTimer1.Start()
    End Sub

    Private Sub SearchTimer1_Tick(sender As Object, e As EventArgs) Handles SearchTimer1.Tick
        SearchTimer1.Stop()
        RefreshRadioVisibilityOptions()
    End Sub

    Private Sub ShowNonVisRangesCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles ShowNonVisRangesCheckBox.CheckedChanged
        If ExcelFileNameTextBox.Text <> "" Then RefreshExcelFile()
    End Sub

    Private Sub SaveAsRevitViewCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles SaveAsRevitViewCheckBox.CheckedChanged
        RevitViewNameTextBox.Enabled = SaveAsRevitViewCheckBox.Checked
    End Sub

    Private Sub SaveAsDXFCheckbox_CheckedChanged(sender As Object, e As EventArgs) Handles SaveAsDXFCheckbox.CheckedChanged
        DXFFilePathTextBox.Enabled = SaveAsDXFCheckbox.Checked
        BrowseDXFButton.Enabled = SaveAsDXFCheckbox.Checked
    End Sub

    Private Sub BrowseDXFButton_Click(sender As Object, e As EventArgs) Handles BrowseDXFButton.Click
        Dim MySaveAsDXFDialog As New SaveFileDialog With {.Title = "Select Location for CAD Output File ...", .Filter = "CAD DXF Files|*.dxf", .OverwritePrompt = False}
        If MySaveAsDXFDialog.ShowDialog() = DialogResult.OK Then DXFFilePathTextBox.Text = MySaveAsDXFDialog.FileName
    End Sub

    ''' <summary>The font map follows the units: the same size in mm (to 0.01) or in 64ths of an inch.</summary>
    Private Sub InchesVsMmComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles InchesVsMmComboBox.SelectedIndexChanged
        If DoneInitializing = False Then Exit Sub
        Try
            Dim Size As Double = CDbl(FontSizeNumeratorBox.Text) / CDbl(FontDenominatorTextBox.Text)
            If InchesVsMmComboBox.Text = "mm" And Size < 1 Then
                FontSizeNumeratorBox.Text = Math.Round(Size * 25.4, 2) : FontDenominatorTextBox.Text = 1
            ElseIf InchesVsMmComboBox.Text = "inches" And Size >= 1 Then
                FontSizeNumeratorBox.Text = Math.Round(Size / 25.4 * 64) : FontDenominatorTextBox.Text = 64
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>Saves the options as the defaults, in RFSettings.ini [DraftXLSettings], in the order RunStartupTasks reads them.</summary>
    Private Sub SaveSettingsButton_Click(sender As Object, e As EventArgs) Handles SaveSettingsButton.Click
        Dim BradeRiaDir As String = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\BradeRia Files\"
        My.Computer.FileSystem.CreateDirectory(BradeRiaDir)
        FileRoutines.WriteorCreateValueAndIni(BradeRiaDir & "RFSettings.ini", "DraftXLSettings", String.Join(vbTab, {ExcelFontSizeTextBox.Text,
            FontSizeNumeratorBox.Text, FontDenominatorTextBox.Text, InchesVsMmComboBox.Text, CellWidthScaleTextBox.Text, CellHeightTextBox.Text,
            TextBoxWidthTextBox.Text, ViewScaleFactorTextBox.Text, ThinLineStyleComboBox.Text, ThickLineStyleComboBox.Text,
            CStr(UseExcelShadingCheckBox.Checked), CStr(UseExcelColorsCheckBox.Checked), MediumLineStyleComboBox.Text, CStr(OpenFilesReadOnlyCheckBox.Checked)}))
        SetGlobalXLImportOptionsFromBoxes()
    End Sub

    ''' <summary>Puts the options back to the tool's own defaults (saved defaults change only by Save Settings).</summary>
    Private Sub ResetDefaultsButton_Click(sender As Object, e As EventArgs) Handles ResetDefaultsButton.Click
        ExcelFontSizeTextBox.Text = "11" : FontSizeNumeratorBox.Text = "3" : FontDenominatorTextBox.Text = "32"
        InchesVsMmComboBox.Text = "inches"
        CellWidthScaleTextBox.Text = "1" : CellHeightTextBox.Text = "1" : TextBoxWidthTextBox.Text = "1" : ViewScaleFactorTextBox.Text = "1"
        ThinLineStyleComboBox.Text = "Thin Lines" : MediumLineStyleComboBox.Text = "Medium Lines" : ThickLineStyleComboBox.Text = "Wide Lines"
        UseExcelShadingCheckBox.Checked = True : UseExcelColorsCheckBox.Checked = False : OpenFilesReadOnlyCheckBox.Checked = False
        SetGlobalXLImportOptionsFromBoxes()
    End Sub

    Private Sub ChangePathLinkLabel_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles ChangePathLinkLabel.LinkClicked
        If GetAndStoreUserSelectedProjectFilesPath(MyDoc) <> "" Then RefreshDataGridWithProjectFiles(GetDraftXLFilePath())
    End Sub

    ''' <summary>Clears the history folder stored on Project Information, so the model's own folder is used again.</summary>
    Private Sub ResetPathLinkLabel_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles ResetPathLinkLabel.LinkClicked
        Dim s As ExtensibleStorage.Schema = ExtensibleStorage.Schema.Lookup(New Guid("DF0080CB-DA99-40DC-9415-E53F280AA1FD"))
        If s IsNot Nothing Then
            Dim t As New Transaction(MyDoc, "ResetProjectPath")
            t.Start()
            MyDoc.ProjectInformation.DeleteEntity(s)
            t.Commit()
        End If
        RefreshDataGridWithProjectFiles(GetDraftXLFilePath())
    End Sub

    Private Sub LanguageOptionsButton_Click(sender As Object, e As EventArgs) Handles LanguageOptionsButton.Click
        Dim f As New RFTranslate("DraftXL")
        f.ShowDialog()
        FileRoutines.TranslateThisForm(Me, False)
    End Sub

    Private Sub WatchVideoButton_Click(sender As Object, e As EventArgs) Handles WatchVideoButton.Click
        Try
            Process.Start("https://www.zenvarexprojects.com")
        Catch ex As Exception
            MsgBox("Unable to open video.  Please go to www.zenvarexprojects.com and click on the video link.", , "Web error")
        End Try
    End Sub

End Class
