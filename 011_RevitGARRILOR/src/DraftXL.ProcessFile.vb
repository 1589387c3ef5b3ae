' Runs the DraftXL import for each Excel range selected on the form and keeps a tab-separated
' history of those imports beside the project. ProcessFileButton_Click checks the inputs and
' builds one DraftXLProjectFile record per selected list item from the form controls. It passes
' each record to RunDrawingCommandsFromDXLFile. When a DraftXL file path with a folder is
' available, it also timestamps the record, writes it as a row to that text file and reloads the
' grid. SetGlobalXLImportOptionsFromDXLFile works the other way: it loads a stored record into the
' shared GlobalXLImportOptions, and the form's current settings fill any empty fields.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture

Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

Imports System.IO


Partial Public Class DraftXL
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' For each setting, a non-empty value in the record wins and an empty one falls back to the
    ''' matching form control. A record with only some columns filled is therefore completed with
    ''' whatever the form shows now. The values are assigned as they come, with no range checks
    ''' here.
    ''' </summary>
    Private Sub SetGlobalXLImportOptionsFromDXLFile(ByVal CurrentDraftXLProjectFile As DraftXLProjectFile)
        ' Be sure that all needed values are populated ...
        If CurrentDraftXLProjectFile.FontBaseSize <> "" Then
            GlobalXLImportOptions.FontSize = CurrentDraftXLProjectFile.FontBaseSize
        Else
            GlobalXLImportOptions.FontSize = ExcelFontSizeTextBox.Text
        End If
        If CurrentDraftXLProjectFile.FontNumerator <> "" Then
            GlobalXLImportOptions.FontSizeNumerator = CurrentDraftXLProjectFile.FontNumerator
        Else
            GlobalXLImportOptions.FontSizeNumerator = FontSizeNumeratorBox.Text
        End If
        If CurrentDraftXLProjectFile.FontDenominator <> "" Then
            GlobalXLImportOptions.FontDenominator = CurrentDraftXLProjectFile.FontDenominator
        Else
            GlobalXLImportOptions.FontDenominator = FontDenominatorTextBox.Text
        End If
        If CurrentDraftXLProjectFile.FontUnits <> "" Then
            GlobalXLImportOptions.InchesVsMm = CurrentDraftXLProjectFile.FontUnits
        Else
            GlobalXLImportOptions.InchesVsMm = InchesVsMmComboBox.Text
        End If
        If CurrentDraftXLProjectFile.CellWidthScale <> "" Then
            GlobalXLImportOptions.CellWidthScale = CurrentDraftXLProjectFile.CellWidthScale
        Else
            GlobalXLImportOptions.CellWidthScale = CellWidthScaleTextBox.Text
        End If
        If CurrentDraftXLProjectFile.CellHeightScale <> "" Then
            GlobalXLImportOptions.CellHeight = CurrentDraftXLProjectFile.CellHeightScale
        Else
            GlobalXLImportOptions.CellHeight = CellHeightTextBox.Text
        End If
        If CurrentDraftXLProjectFile.TextboxWidthScale <> "" Then
            GlobalXLImportOptions.TextBoxWidth = CurrentDraftXLProjectFile.TextboxWidthScale
        Else
            GlobalXLImportOptions.TextBoxWidth = TextBoxWidthTextBox.Text
        End If
        If CurrentDraftXLProjectFile.ViewFactorScale <> "" Then
            GlobalXLImportOptions.ViewScaleFactor = CurrentDraftXLProjectFile.ViewFactorScale
        Else
            GlobalXLImportOptions.ViewScaleFactor = ViewScaleFactorTextBox.Text
        End If
        If CurrentDraftXLProjectFile.LineStyleThin <> "" Then
            GlobalXLImportOptions.ThinLineStyle = CurrentDraftXLProjectFile.LineStyleThin
        Else
            GlobalXLImportOptions.ThinLineStyle = ThinLineStyleComboBox.Text
        End If
        If CurrentDraftXLProjectFile.LineStyleThick <> "" Then
            GlobalXLImportOptions.ThickLineStyle = CurrentDraftXLProjectFile.LineStyleThick
        Else
            GlobalXLImportOptions.ThickLineStyle = ThickLineStyleComboBox.Text
        End If
        ' The click handler stores UseShading and UseColors as CStr of a checkbox state, so the
        ' text is "True" or "False" and CBool turns it back into the Boolean.
        If CurrentDraftXLProjectFile.UseShading <> "" Then
            GlobalXLImportOptions.UseExcelShading = CBool(CurrentDraftXLProjectFile.UseShading)
        Else
            GlobalXLImportOptions.UseExcelShading = UseExcelShadingCheckBox.Checked
        End If
        If CurrentDraftXLProjectFile.UseColors <> "" Then
            GlobalXLImportOptions.UseExcelColors = CBool(CurrentDraftXLProjectFile.UseColors)
        Else
            GlobalXLImportOptions.UseExcelColors = UseExcelColorsCheckBox.Checked
        End If
        If CurrentDraftXLProjectFile.LineStyleMedium <> "" Then
            GlobalXLImportOptions.MediumLineStyle = CurrentDraftXLProjectFile.LineStyleMedium
        Else
            GlobalXLImportOptions.MediumLineStyle = MediumLineStyleComboBox.Text
        End If

    End Sub

    ''' <summary>
    ''' The two checks return before any work is done. Otherwise each selected list item is drawn,
    ''' and possibly recorded, in selection order, and a self-closing completion message follows.
    ''' </summary>
    Private Sub ProcessFileButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProcessFileButton.Click
        If ExcelFileNameTextBox.Text = "" Then
            MsgBox("Please select a file.", MsgBoxStyle.OkOnly, "Select File")
        ElseIf ListBox1.SelectedItems.Count < 1 Then
            MsgBox("Please select a Range.", MsgBoxStyle.OkOnly, "Select Range")
        Else
            ' CancelButton is enabled only while items are processed and is disabled again after
            ' the loop. The Exit Sub on an invalid cell range skips that reset.
            CancelButton.Enabled = True
            Dim MyVELRANIAFile As String
            ' MyVELRANIAFile stays Nothing unless the model is workshared and has a central model
            ' path. It is only used as the starting folder of the DXF dialog.
            If MyDoc.IsWorkshared = True Then
                ' The central model's folder is used only as the starting folder of the DXF save
                ' dialog. For a model that is not workshared, the dialog opens with no set folder.
                If Not (MyDoc.GetWorksharingCentralModelPath Is Nothing) Then
                    MyVELRANIAFile = Path.GetDirectoryName(ModelPathUtils.ConvertModelPathToUserVisiblePath(MyDoc.GetWorksharingCentralModelPath))
                End If
            End If
            Dim DraftXLFilePath As String = GetDraftXLFilePath()
            Dim i, CounterLast As Integer
            Dim MyUpdatePath As String
            ' Finds the position of the last "\" or "/". For "C:\Proj\list.txt" CounterLast is 8
            ' and MyUpdatePath becomes "C:\Proj\". An empty path, or one with no separator, leaves
            ' MyUpdatePath as "". That turns off history saving and selects the first completion
            ' message.
            For i = 1 To Len(DraftXLFilePath)
                If Mid(DraftXLFilePath, i, 1) = "\" Or Mid(DraftXLFilePath, i, 1) = "/" Then CounterLast = i
            Next
            MyUpdatePath = ""
            If CounterLast > 0 Then
                MyUpdatePath = Mid(DraftXLFilePath, 1, CounterLast)
            End If
            ' create a record of the file to write to the external text file
            For Each Item As String In ListBox1.SelectedItems

                Dim DraftXLProjectFile As New DraftXLProjectFile
                DraftXLProjectFile.Source = ExcelFileNameTextBox.Text
                If NamedRangeRadioButton.Checked = True Then
                    ' The first character of every list item is dropped. An item of 7 characters
                    ' keeps its last 6, and the same trimming is applied wherever the item names a
                    ' view or a DXF file.
                    DraftXLProjectFile.Range = Microsoft.VisualBasic.Right(Item, Len(Item) - 1)
                Else
                    ' With explicit cells, both corners are required. Exit Sub abandons the
                    ' remaining items, while items earlier in the loop have already been drawn and
                    ' recorded.
                    If TopLeftCellTextBox.Text = "" Or BottomRightCellTextbox.Text = "" Then
                        MsgBox("Please input a valid Range", MsgBoxStyle.OkOnly, "Invalid Range")
                        Exit Sub
                    Else
                        ' The cell bounds are appended to the range name, so range "Sheet1" with
                        ' A1 and D10 is stored as "Sheet1_[A1:D10]".
                        DraftXLProjectFile.Range = Microsoft.VisualBasic.Right(Item, Len(Item) - 1) + "_[" + TopLeftCellTextBox.Text + ":" + BottomRightCellTextbox.Text + "]"
                    End If
                End If
                DraftXLProjectFile.RevitView = ""
                If SaveAsRevitViewCheckBox.Checked = True Then
                    If RevitViewNameTextBox.Text <> "" Then
                        ' The literal "<Default_Multiple_Ranges>" gives each range its own view
                        ' name: the workbook name up to its last dot, "_", then the trimmed item.
                        ' Workbook "Budget.xlsx" with range "Summary" gives "Budget_Summary".
                        If RevitViewNameTextBox.Text = "<Default_Multiple_Ranges>" Then
                            Dim MyExcelFileNameWithStuff As New FileInfo(ExcelFileNameTextBox.Text)
                            Dim MyExcelFileNameOnly As String = MyExcelFileNameWithStuff.Name
                            Dim CounterLast1 As Integer
                            CounterLast1 = MyExcelFileNameOnly.LastIndexOfAny(".")
                            Dim myNewName As String = MyExcelFileNameOnly.Substring(0, CounterLast1)
                            If Not (Item Is Nothing) Then
                                DraftXLProjectFile.RevitView = myNewName + "_" + Microsoft.VisualBasic.Right(Item, Len(Item) - 1)
                            Else
                            End If
                        Else
                            DraftXLProjectFile.RevitView = RevitViewNameTextBox.Text
                        End If
                    Else
                        ' An empty view name box produces the same workbook_range name as the
                        ' default token. The name uses only the trimmed item, without any
                        ' cell-bounds suffix.
                        Dim MyExcelFileNameWithStuff1 As New FileInfo(DraftXLProjectFile.Source)
                        Dim MyExcelFileNameOnly1 As String = MyExcelFileNameWithStuff1.Name
                        Dim CounterLast1 As Integer
                        CounterLast1 = MyExcelFileNameOnly1.LastIndexOfAny(".")
                        Dim myNewName1 As String = MyExcelFileNameOnly1.Substring(0, CounterLast1)
                        DraftXLProjectFile.RevitView = myNewName1 + "_" + Microsoft.VisualBasic.Right(Item, Len(Item) - 1)
                    End If
                End If
                DraftXLProjectFile.CADFile = ""
                If SaveAsDXFCheckbox.Checked = True Then
                    ' now get the CAD file if the user wants to import
                    If DXFFilePathTextBox.Text = "" Then
                        ' With no DXF path typed, a save dialog opens once for every selected
                        ' item, suggesting the trimmed item name plus ".dxf". Choosing an existing
                        ' file gives no overwrite warning. Cancelling leaves CADFile empty for
                        ' that item.
                        Dim MySaveAsDXFDialog As New SaveFileDialog
                        MySaveAsDXFDialog.InitialDirectory = MyVELRANIAFile
                        If Not (Item Is Nothing) Then
                            MySaveAsDXFDialog.FileName = Microsoft.VisualBasic.Right(Item, Len(Item) - 1) + ".dxf"
                        Else
                        End If
                        MySaveAsDXFDialog.Title = "Select Location for CAD Output File ..."
                        MySaveAsDXFDialog.Filter = "CAD DXF Files|*.dxf"
                        MySaveAsDXFDialog.OverwritePrompt = False
                        Dim MyResults As System.Windows.Forms.DialogResult = MySaveAsDXFDialog.ShowDialog()
                        If MyResults = System.Windows.Forms.DialogResult.OK Then
                            DraftXLProjectFile.CADFile = MySaveAsDXFDialog.FileName
                        End If
                    Else
                        DraftXLProjectFile.CADFile = DXFFilePathTextBox.Text
                    End If
                End If
                ' Every setting is copied as text into the record, so a stored row carries
                ' everything SetGlobalXLImportOptionsFromDXLFile needs to rebuild the options.
                DraftXLProjectFile.FontBaseSize = ExcelFontSizeTextBox.Text
                DraftXLProjectFile.FontNumerator = FontSizeNumeratorBox.Text
                DraftXLProjectFile.FontDenominator = FontDenominatorTextBox.Text
                DraftXLProjectFile.FontUnits = InchesVsMmComboBox.Text
                DraftXLProjectFile.CellWidthScale = CellWidthScaleTextBox.Text
                DraftXLProjectFile.CellHeightScale = CellHeightTextBox.Text
                DraftXLProjectFile.TextboxWidthScale = TextBoxWidthTextBox.Text
                DraftXLProjectFile.ViewFactorScale = ViewScaleFactorTextBox.Text
                DraftXLProjectFile.LineStyleThin = ThinLineStyleComboBox.Text
                DraftXLProjectFile.LineStyleMedium = MediumLineStyleComboBox.Text
                DraftXLProjectFile.LineStyleThick = ThickLineStyleComboBox.Text
                DraftXLProjectFile.UseShading = CStr(UseExcelShadingCheckBox.Checked)
                DraftXLProjectFile.UseColors = CStr(UseExcelColorsCheckBox.Checked)
                ' Drawing happens for every item, even when the history cannot be saved. The
                ' record still holds the real source path at this point.
                RunDrawingCommandsFromDXLFile(DraftXLProjectFile)
                If MyUpdatePath = "" Then
                Else

                    ' The timestamp is set only when the row will be written.
                    DraftXLProjectFile.DateUpdated = ConvertDateToConcatenatedString(Date.Now())
                    ' convert a path in the user profile to a token
                    Dim MyUserProfile100 As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.UserProfile)
                    ' Check to see if path selected by user is in User Profile and convert source path to a token, if it is there
                    If DraftXLProjectFile.Source.StartsWith(MyUserProfile100) = True Then
                        ' Replace acts on every occurrence of the profile path, not only the
                        ' leading one. For a profile folder P, the source "P\Docs\Book.xlsx" is
                        ' stored as "%UserProfile%\Docs\Book.xlsx".
                        DraftXLProjectFile.Source = DraftXLProjectFile.Source.Replace(MyUserProfile100, "%UserProfile%")
                    End If

                    ' Eighteen fields are joined by tabs and followed by five more tabs, giving 23
                    ' columns whose last five are empty. The order of fields here fixes each
                    ' column's position in the file.
                    Dim Row As String = DraftXLProjectFile.Source +
                        vbTab + DraftXLProjectFile.Range +
                        vbTab + DraftXLProjectFile.RevitView +
                        vbTab + DraftXLProjectFile.CADFile +
                        vbTab + DraftXLProjectFile.DateUpdated +
                        vbTab + DraftXLProjectFile.FontBaseSize +
                        vbTab + DraftXLProjectFile.FontNumerator +
                        vbTab + DraftXLProjectFile.FontDenominator +
                        vbTab + DraftXLProjectFile.FontUnits +
                        vbTab + DraftXLProjectFile.CellWidthScale +
                        vbTab + DraftXLProjectFile.CellHeightScale +
                        vbTab + DraftXLProjectFile.TextboxWidthScale +
                        vbTab + DraftXLProjectFile.ViewFactorScale +
                        vbTab + DraftXLProjectFile.LineStyleThin +
                        vbTab + DraftXLProjectFile.LineStyleMedium +
                        vbTab + DraftXLProjectFile.LineStyleThick +
                        vbTab + DraftXLProjectFile.UseShading +
                        vbTab + DraftXLProjectFile.UseColors +
                        vbTab &
                        vbTab &
                        vbTab &
                        vbTab &
                        vbTab

                    ' The file is written and the grid reloaded once per item, so the grid
                    ' reflects each row as soon as it is saved.
                    AddOrReplaceLineInTextFile(DraftXLFilePath, Row)
                    RefreshDataGridWithProjectFiles(DraftXLFilePath)

                End If
            Next
            CancelButton.Enabled = False
            ' The message differs only in a note saying the history was not saved, which happens
            ' when no DraftXL folder could be derived.
            If MyUpdatePath = "" Then
                Dim MsgModeless As ModelessMessage = New ModelessMessage("Finished." + vbCrLf + vbCrLf +
                "Note: History of converted files for this project cannot be saved until the project is saved." +
                vbCrLf + vbCrLf +
                "Note: This message can be ignored and will automatically close.", "Process Complete", 0.75, 3)
                MsgModeless.StartPosition = FormStartPosition.Manual
                Try
                    ' The message is moved to the bottom-right corner of the working area of its
                    ' screen. If that lookup throws, the error is caught and the message is shown
                    ' without being moved.
                    Dim workingArea As Rectangle = Screen.GetWorkingArea(MsgModeless)
                    MsgModeless.Location = New Point(workingArea.Right - MsgModeless.Size.Width, workingArea.Bottom - MsgModeless.Size.Height)
                Catch ex As Exception
                    Dim errorLCA As String = ex.Message
                End Try
                MsgModeless.Show()
            Else
                Dim MsgModeless As ModelessMessage = New ModelessMessage("Finished." + vbCrLf + vbCrLf +
                "Note: This message can be ignored and will automatically close.", "Process Complete", 0.75, 3)
                MsgModeless.StartPosition = FormStartPosition.Manual
                Try
                    Dim workingArea As Rectangle = Screen.GetWorkingArea(MsgModeless)
                    MsgModeless.Location = New Point(workingArea.Right - MsgModeless.Size.Width, workingArea.Bottom - MsgModeless.Size.Height)
                Catch ex As Exception
                    Dim errorLCA As String = ex.Message
                End Try
                MsgModeless.Show()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Builds year_month_day_hour_minute_second with no zero padding, and the hour runs 0–23. Month
    ''' 3, day 7 at 09:05:00 of year Y gives "Y_3_7_9_5_0". Because of the missing padding, these
    ''' strings do not sort by time as text.
    ''' </summary>
    Private Function ConvertDateToConcatenatedString(ByVal MyFileDate As Date) As String
        Dim yyyy As String = CStr(MyFileDate.Year)
        Dim mm As String = CStr(MyFileDate.Month)
        Dim dd As String = CStr(MyFileDate.Day)
        Dim hh As String = CStr(MyFileDate.Hour)
        Dim nn As String = CStr(MyFileDate.Minute)
        Dim ss As String = CStr(MyFileDate.Second)
        Dim ConcatenatedFileDateTime As String = yyyy + "_" + mm + "_" + dd + "_" + hh + "_" + nn + "_" + ss
        Return ConcatenatedFileDateTime
    End Function

End Class
