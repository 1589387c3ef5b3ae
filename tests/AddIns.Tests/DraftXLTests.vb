Imports Autodesk.Revit.DB
Imports ClosedXML.Excel

' DraftXL on a model with a text type, a filled region type and a drafting view type; the workbook is an
' .xlsx made here (read through the Excel stand-in), the form driven through its controls.
Public Class DraftXLTests

    Private Shared ReadOnly Model As String = ModelXml(
        "<Element id=""30"" class=""TextNoteType"" name=""Small Text""/>" &
        "<Element id=""31"" class=""FilledRegionType"" name=""Solid fill""/>" &
        "<Element id=""32"" class=""ViewFamilyType"" name=""Drafting View"" viewFamily=""Drafting""/>")

    ''' <summary>Book.xlsx: a header row filled yellow, bold "Item", the table A1:B2 boxed in thin lines with a
    ''' medium line under the header, named MyTable.</summary>
    Private Shared Function MakeBook(folder As String) As String
        Dim file = Path.Combine(folder, "Book.xlsx")
        Using wb As New XLWorkbook()
            Dim ws = wb.AddWorksheet("Sheet1")
            ws.Cell("A1").Value = "Item" : ws.Cell("B1").Value = "Qty"
            ws.Cell("A2").Value = "Lamp" : ws.Cell("B2").Value = 2
            ws.Cell("A1").Style.Font.Bold = True
            ws.Range("A1:B1").Style.Fill.BackgroundColor = XLColor.FromArgb(255, 255, 0)
            ws.Range("A1:B2").Style.Border.OutsideBorder = XLBorderStyleValues.Thin
            ws.Range("A1:B1").Style.Border.BottomBorder = XLBorderStyleValues.Medium
            wb.DefinedNames.Add("MyTable", "Sheet1!$A$1:$B$2")
            wb.SaveAs(file)
        End Using
        Return file
    End Function

    Private Shared Function Statuses(f As Form) As List(Of String)
        Return C(Of DataGridView)(f, "DataGridView1").Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(0).Value) & " " & CStr(r.Cells(2).Value)).ToList()
    End Function

    Private Shared Function HistoryFile(host As RevitHost.HostSession) As String
        Return Path.Combine(Path.GetDirectoryName(host.ActiveDocument.PathName), "DraftXLProjectFiles_Tower.txt")
    End Function

    ''' <summary>A history line for the range, drafted at the given time.</summary>
    Private Shared Function HistoryLine(book As String, range As String, view As String, drafted As Date) As String
        Return String.Join(vbTab, {book, range, view, "", drafted.ToString("yyyy_M_d_H_m_s"), "11", "3", "32", "inches", "1", "1", "1", "1", "Thin Lines", "Medium Lines", "Wide Lines", "True", "True"})
    End Function

    Private Shared Function InView(Of T As Element)(doc As Document, view As View) As List(Of T)
        Return New FilteredElementCollector(doc, view.Id).OfClass(GetType(T)).Cast(Of T)().ToList()
    End Function

    Private Shared Function DraftingView(doc As Document, name As String) As View
        Return New FilteredElementCollector(doc).OfClass(GetType(ViewDrafting)).Cast(Of View)().SingleOrDefault(Function(v) v.Name = name)
    End Function

    ' Job 1: the named range becomes a drafting view (text notes, detail lines in the imported styles, the
    ' filled header cells in the cells' colour, the view at the options' scale, 1:1, kept in the saved model)
    ' and a DXF; the history records it. With no range selected the code's message refuses the draft.
    <Fact>
    Public Sub DraftsNamedRangeIntoDraftingViewAndDxf()
        Dim host = OpenModel(Model)
        Dim folder = NewFolder()
        Dim book = MakeBook(folder)
        Dim dxf = Path.Combine(folder, "MyTable.dxf")
        Dim dialogs = Answering(Sub() Run(host, "UpdateDXL"),
                                Sub(f)
                                    If f.Text <> "DraftXL" Then Return
                                    C(Of TextBox)(f, "ExcelFileNameTextBox").Text = book
                                    C(Of ListBox)(f, "ListBox1").ClearSelected()
                                    C(Of Button)(f, "ProcessFileButton").PerformClick()
                                    C(Of ListBox)(f, "ListBox1").SetSelected(0, True)
                                    C(Of CheckBox)(f, "UseExcelColorsCheckBox").Checked = True
                                    C(Of CheckBox)(f, "SaveAsDXFCheckbox").Checked = True
                                    C(Of TextBox)(f, "DXFFilePathTextBox").Text = dxf
                                    C(Of Button)(f, "ProcessFileButton").PerformClick()
                                End Sub)

        Assert.Equal({"DraftXL", "Select Range: Please select a Range."}, dialogs)
        Dim doc = host.ActiveDocument
        Dim view = DraftingView(doc, "Book_MyTable")
        Assert.Equal({"2", "Item", "Lamp", "Qty"}, InView(Of TextNote)(doc, view).Select(Function(t) t.Text).OrderBy(Function(s) s).ToArray())
        Dim styles = InView(Of DetailCurve)(doc, view).Select(Function(l) l.LineStyle.Name).Distinct().OrderBy(Function(s) s).ToArray()
        Assert.Equal({"Imported_MediumLine", "Imported_ThinLine"}, styles)
        Dim regions = InView(Of FilledRegion)(doc, view)
        Assert.Equal(2, regions.Count)
        Dim fill = view.GetElementOverrides(regions(0).Id).SurfaceForegroundPatternColor
        Assert.Equal({255, 255, 0}, {CInt(fill.Red), CInt(fill.Green), CInt(fill.Blue)})
        host.SaveDocument()
        Assert.Equal(1, DraftingView(host.Application.OpenDocumentFile(doc.PathName), "Book_MyTable").Scale)
        ' The DXF: group code and value pairs, a header naming AutoCAD 2000, the cells' edges and four texts.
        Dim lines = File.ReadAllLines(dxf)
        Assert.True(lines.Length Mod 2 = 0 AndAlso lines(1) = "SECTION" AndAlso lines(7) = "AC1015" AndAlso lines.Last() = "EOF")
        ' Each entity: its group codes and values, the first (code 0) naming it.
        Dim groups As New List(Of Dictionary(Of String, String))
        For i = 0 To lines.Length - 2 Step 2
            If lines(i).Trim() = "0" Then groups.Add(New Dictionary(Of String, String) From {{"0", lines(i + 1)}}) Else groups.Last()(lines(i).Trim()) = lines(i + 1)
        Next
        Dim entities = groups.Select(Function(g) g("0")).ToList()
        Assert.Equal(4, entities.Where(Function(e) e = "MTEXT").Count())
        Assert.True(entities.Where(Function(e) e = "LINE").Count() >= 6)
        ' Each text note sits in its cell where the DXF puts its text: at the MTEXT's X, between the MTEXT's Y (the
        ' cell's top) and the next cell edge below it (the notes in feet, the DXF in inches).
        Dim edges = groups.Where(Function(g) g("0") = "LINE" AndAlso g("20") = g("21")).Select(Function(g) CDbl(g("20"))).ToList()
        Dim notes = InView(Of TextNote)(doc, view)
        For Each m In groups.Where(Function(g) g("0") = "MTEXT")
            Dim note = notes.Single(Function(t) m("1").EndsWith(";" & t.Text & "}"))
            Dim top = CDbl(m("20")), bottom = edges.Where(Function(y) y < top).Max()
            Assert.Equal(CDbl(m("10")), note.Coord.X * 12, 6)
            Assert.InRange(note.Coord.Y * 12, bottom, top)
        Next
        Assert.Contains(book & vbTab & "MyTable" & vbTab & "Book_MyTable" & vbTab & dxf & vbTab, File.ReadAllText(HistoryFile(host)))
    End Sub

    ' Job 2: the history grid shows each range's state; Remove drops a line from the history (the view is
    ' kept when the question is answered No).
    <Fact>
    Public Sub HistoryGridShowsStatusAndRemovesRows()
        Dim host = OpenModel(Model)
        Dim book = MakeBook(NewFolder())
        File.WriteAllLines(HistoryFile(host), {HistoryLine(book, "MyTable", "Now", Date.Now.AddDays(1)), HistoryLine(book, "Old", "Old", New Date(2020, 1, 1)),
                                               HistoryLine(book & ".gone", "Gone", "Gone", Date.Now)}, Text.Encoding.Unicode)
        Dim shown As List(Of String) = Nothing
        Dim dialogs = Answering(Sub() Run(host, "UpdateDXL"),
                                Sub(f)
                                    If f.Text <> "DraftXL" Then Return
                                    shown = Statuses(f)
                                    Dim grid = C(Of DataGridView)(f, "DataGridView1")
                                    grid.ClearSelection()
                                    grid.Rows(2).Selected = True
                                    C(Of Button)(f, "RemoveSelectedButton").PerformClick()
                                End Sub)

        Assert.Equal({"Current MyTable", "Not Current Old", "File Not Found Gone"}, shown)
        Assert.Equal({"DraftXL", "Remove View from Revit?: Would you like to remove Revit View: Gone from the Project?"}, dialogs)
        Assert.Equal({"MyTable", "Old"}, File.ReadAllLines(HistoryFile(host)).Select(Function(l) l.Split(vbTab(0))(1)).ToArray())
    End Sub

    ' Job 3: the options saved as defaults go to RFSettings.ini [DraftXLSettings] and come back on the next
    ' opening (the saved read-only choice sets the box each open reads); Restore Defaults resets them.
    <Fact>
    Public Sub OptionsAreSavedRestoredAndReset()
        Dim host = OpenModel(Model)
        Dim ini = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "BradeRia Files", "RFSettings.ini")
        Dim saved As Byte() = If(File.Exists(ini), File.ReadAllBytes(ini), Nothing)
        Answering(Sub() Run(host, "UpdateDXL"),
                  Sub(f)
                      If f.Text <> "DraftXL" Then Return
                      C(Of TabControl)(f, "TabControl1").SelectedIndex = 1
                      C(Of TextBox)(f, "ExcelFontSizeTextBox").Text = "10"
                      C(Of TextBox)(f, "ViewScaleFactorTextBox").Text = "96"
                      C(Of ComboBox)(f, "InchesVsMmComboBox").Text = "mm"
                      C(Of CheckBox)(f, "OpenFilesReadOnlyCheckBox").Checked = False
                      C(Of Button)(f, "SaveSettingsButton").PerformClick()
                  End Sub)
        Assert.Contains("[DraftXLSettings]=10" & vbTab, File.ReadAllText(ini))
        Dim restored As String = Nothing, reset As String = Nothing
        Answering(Sub() Run(host, "UpdateDXL"),
                  Sub(f)
                      If f.Text <> "DraftXL" Then Return
                      Dim values = Function() String.Join(" ", C(Of TextBox)(f, "ExcelFontSizeTextBox").Text, C(Of TextBox)(f, "ViewScaleFactorTextBox").Text,
                                                          C(Of ComboBox)(f, "InchesVsMmComboBox").Text, C(Of CheckBox)(f, "CheckBoxOpenReadOnly").Checked)
                      restored = values()
                      C(Of TabControl)(f, "TabControl1").SelectedIndex = 1
                      C(Of Button)(f, "ResetDefaultsButton").PerformClick()
                      reset = String.Join(" ", C(Of TextBox)(f, "ExcelFontSizeTextBox").Text, C(Of TextBox)(f, "ViewScaleFactorTextBox").Text, C(Of ComboBox)(f, "InchesVsMmComboBox").Text)
                  End Sub)
        If saved Is Nothing Then File.Delete(ini) Else File.WriteAllBytes(ini, saved)
        Assert.Equal("10 96 mm False", restored)
        Assert.Equal("11 1 inches", reset)
    End Sub

    ' Job 4: a history folder stored on Project Information (extensible storage) holds the history file;
    ' Reset Path clears it, and the model's own folder is used again.
    <Fact>
    Public Sub HistoryFolderComesFromProjectInformationUntilReset()
        Dim sharedFolder = NewFolder()
        Dim host = OpenModel(Model.Replace("</Model>", "<Element id=""40"" class=""ProjectInfo"" category=""OST_ProjectInformation"" name=""Project Information"">" &
            "<Entity schema=""DF0080CB-DA99-40DC-9415-E53F280AA1FD""><Field name=""RFSharedFilesPath"">" & sharedFolder & "</Field></Entity></Element></Model>"))
        Dim before As String = Nothing, after As String = Nothing
        Answering(Sub() Run(host, "UpdateDXL"),
                  Sub(f)
                      If f.Text <> "DraftXL" Then Return
                      before = C(Of Label)(f, "ProjectPathLabel").Text
                      Dim link = C(Of LinkLabel)(f, "ResetPathLinkLabel")
                      GetType(LinkLabel).GetMethod("OnLinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(link, {New LinkLabelLinkClickedEventArgs(link.Links(0))})
                      after = C(Of Label)(f, "ProjectPathLabel").Text
                  End Sub)
        Assert.EndsWith(sharedFolder & "\DraftXLProjectFiles_Tower.txt", before)
        Assert.EndsWith(HistoryFile(host), after)
    End Sub

    ' Job 5: opened at start-up by the ribbon's notice (ExecuteOnStartup), the dialog shows the range whose
    ' workbook changed as Not Current; Update Selected draws it again and records it as Current.
    <Fact>
    Public Sub ExecuteOnStartupUpdatesTheChangedRange()
        Dim host = OpenModel(Model)
        Dim book = MakeBook(NewFolder())
        File.WriteAllLines(HistoryFile(host), {HistoryLine(book, "MyTable", "Book_MyTable", New Date(2020, 1, 1))}, Text.Encoding.Unicode)
        Dim shown As List(Of String) = Nothing, updated As List(Of String) = Nothing
        Dim addIns = Reflection.Assembly.LoadFrom(Path.Combine(Root, "build", "2025AddIns.dll"))
        Dim dxl = addIns.CreateInstance("Revit.GARRILOR.DXL")
        Answering(Sub() dxl.GetType().GetMethod("ExecuteOnStartup").Invoke(dxl, {host.UIApplication}),
                  Sub(f)
                      If f.Text <> "DraftXL" Then Return
                      shown = Statuses(f)
                      C(Of DataGridView)(f, "DataGridView1").Rows(0).Selected = True
                      C(Of Button)(f, "UpdateSelectedButton").PerformClick()
                      updated = Statuses(f)
                  End Sub)
        Assert.Equal({"Not Current MyTable"}, shown)
        Assert.Equal({"Current MyTable"}, updated)
        Assert.Equal(4, InView(Of TextNote)(host.ActiveDocument, DraftingView(host.ActiveDocument, "Book_MyTable")).Count)
    End Sub

    ' Job 5: Update Selected on a range whose workbook is gone says so and leaves its drafting view as it was.
    <Fact>
    Public Sub UpdatingARangeWhoseWorkbookIsGoneKeepsItsView()
        Dim host = OpenModel(Model.Replace("</Model>", "<Element id=""40"" class=""ViewDrafting"" category=""OST_Views"" name=""Book_MyTable""/>" &
            "<Element id=""41"" class=""TextNote"" category=""OST_TextNotes"" view=""40"" text=""Item""/></Model>"))
        Dim book = Path.Combine(NewFolder(), "Book.xlsx")
        File.WriteAllLines(HistoryFile(host), {HistoryLine(book, "MyTable", "Book_MyTable", New Date(2020, 1, 1))}, Text.Encoding.Unicode)
        Dim dialogs = Answering(Sub() Run(host, "UpdateDXL"),
                                Sub(f)
                                    If f.Text <> "DraftXL" Then Return
                                    C(Of DataGridView)(f, "DataGridView1").Rows(0).Selected = True
                                    C(Of Button)(f, "UpdateSelectedButton").PerformClick()
                                End Sub)
        Assert.Equal({"Item"}, InView(Of TextNote)(host.ActiveDocument, DraftingView(host.ActiveDocument, "Book_MyTable")).Select(Function(t) t.Text))
        Assert.Equal({"DraftXL", "File Not Found: Source file not found: " & book}, dialogs)
    End Sub

End Class
