Imports Autodesk.Revit.DB
Imports ClosedXML.Excel

' EXCEL: the working set's parameters to .xlsx and .csv, and values read back from them.
Public Class ExcelTests
    Inherits FormTests

    ''' <summary>The lights and receptacles as the working set, and these parameters on the export list.</summary>
    Private Shared Sub ChooseParameters(f As Form, ParamArray names As String())
        ' Both categories are added so the working set is lights 11 and 12 plus receptacles 21 and
        ' 22, with fan 31 left out. The row counts and Mark checks in these tests depend on
        ' exactly these four instances.
        UseCategories(f, "Lighting Fixtures", "Electrical Fixtures")
        ' The parameter list, its add button and the radio buttons for the export source sit on
        ' the third tab, so that tab is selected before they are touched.
        C(Of TabControl)(f, "TabControl1").SelectedTab = C(Of TabPage)(f, "TabPage3")
        ' Selected-parameters mode is set before any names are added, so the names added next make
        ' up the export list.
        Check(f, "RadioButtonSelectedParams")
        ' When no names are passed, nothing is added. The import tests call it that way because
        ' they only need the working set, not an export list.
        AddEach(f, "ListBoxParams", "AddToListButton", names)
    End Sub

    ''' <summary>
    ''' Exports Mark for the four instances, then opens the workbook with ClosedXML. The layout
    ''' checked is headers on row 5 and data from row 7.
    ''' </summary>
    <Fact>
    Public Sub ParametersExportToXlsxWithTheirElementIds()
        Dim host = OpenPlant()
        Dim file = Path.Combine(NewFolder(), "Export.xlsx")
        ' RunForm calls this handler for every window. The main form is driven, and every other
        ' window, here only the save dialog, gets the target path.
        Dim dialogs = RunForm(host, Sub(f)
                                        If f.Name = "ParameterXfmrForm" Then
                                            ChooseParameters(f, "Mark")
                                            Click(f, "ExportToExcelButton")
                                        Else
                                            ChooseFile(f, file)
                                        End If
                                    End Sub)
        ' The returned titles show exactly two windows: the form, then one Save As dialog. No
        ' message box opened during the export.
        Assert.Equal({"Model Manager / Parameter Transformer", "Save As"}, dialogs)
        Using book As New XLWorkbook(file)
            Dim sheet = book.Worksheet(1)
            ' Row 5 holds the headers. Column A has the ElementID and column C has the first
            ' chosen parameter, so column B lies between them.
            Assert.Equal("ElementID", sheet.Cell("A5").GetString())
            Assert.Equal("Mark", sheet.Cell("C5").GetString())
            ' Rows 7 to 11 are read as "id=mark" pairs and sorted, so the check does not depend on
            ' the order in which the export writes elements. Five rows are read for four elements,
            ' so one row has to be blank.
            Dim rows = Enumerable.Range(7, 5).Select(Function(r) sheet.Cell(r, 1).GetString() & "=" & sheet.Cell(r, 3).GetString()).OrderBy(Function(x) x)
            ' "=" sorts before the digits and stands for that blank row. It shows the sheet has
            ' nothing after the four elements.
            Assert.Equal({"=", "11=L1", "12=L2", "21=R1", "22=R2"}, rows)
        End Using
    End Sub

    ' The .csv holds the values; edited, it imports back. The .xlsx (all its rows) imports back the same way.
    <Fact>
    Public Sub EditedCsvAndXlsxImportBack()
        Dim host = OpenPlant()
        Dim folder = NewFolder()
        ' Both files share one folder. Whether the csv already exists decides which path each save
        ' dialog receives.
        Dim csv = Path.Combine(folder, "Export.csv"), xlsx = Path.Combine(folder, "Export.xlsx")
        RunForm(host, Sub(f)
                          If f.Name = "ParameterXfmrForm" Then
                              ChooseParameters(f, "Mark")
                              ' The csv export runs before the workbook export, so the first save
                              ' dialog finds no csv yet and is given the csv path.
                              Click(f, "ExportToCSVButton")
                              Click(f, "ExportToExcelButton")
                          Else
                              ' Once the csv exists, the second save dialog gets the xlsx path.
                              ' Windows that are neither the form nor a save dialog are left
                              ' unanswered and so are cancelled.
                              If f.Text = "Save As" Then ChooseFile(f, If(File.Exists(csv), xlsx, csv))
                          End If
                      End Sub)
        Dim lines = File.ReadAllLines(csv)
        Assert.Equal("""11"","""",""L1""", lines(1))
        ' Only L1 becomes L7 in the csv, so the csv and the xlsx now differ from the model in
        ' different elements. That lets the checks tell which file was imported.
        File.WriteAllLines(csv, lines.Select(Function(l) l.Replace("""L1""", """L7""")))
        Using book As New XLWorkbook(xlsx)
            Dim sheet = book.Worksheet(1)
            ' Rows 7 to 10 are the four data rows. Only the row whose ElementID is 21 gets R9 in
            ' column C, so the xlsx still holds L1 for element 11.
            For r = 7 To 10
                If sheet.Cell(r, 1).GetString() = "21" Then sheet.Cell(r, 3).Value = "R9"
            Next
            ' The workbook is saved in place. It now holds L1 and R9, while the csv holds L7 and
            ' R1.
            book.Save()
        End Using
        Dim afterCsv As String = ""
        Dim dialogs = RunForm(host, Sub(f)
                                        If f.Name = "ParameterXfmrForm" Then
                                            ' Called with no names, so it only sets the working
                                            ' set before the imports.
                                            ChooseParameters(f)
                                            ' The first import runs while element 11 still has L1,
                                            ' so the file dialog is given the csv.
                                            Click(f, "WriteParamFromXLButton")
                                            ' Read between the two imports, this captures the
                                            ' value the csv wrote.
                                            afterCsv = Mark(host, 11)
                                            ' The second import finds L7 on element 11, so the
                                            ' dialog gets the xlsx, which writes L1 back and sets
                                            ' R9.
                                            Click(f, "WriteParamFromXLButton")
                                        ElseIf f.Text = "Select File to Import" Then
                                            ' The file choice depends only on element 11's Mark:
                                            ' L1 picks the csv and L7 picks the xlsx. This ties
                                            ' each click to the file it imports.
                                            ChooseFile(f, If(Mark(host, 11) = "L7", xlsx, csv))
                                        End If
                                    End Sub)
        ' The five windows are the form, two import dialogs and the two finish messages counted
        ' next, so no other window opened.
        Assert.Equal(5, dialogs.Count)
        ' A message box comes back as its title, a colon, then its text, so the message is matched
        ' by its start.
        Assert.Equal(2, dialogs.Where(Function(d) d.StartsWith("Parameter Transformer Import/Export: Finished writ")).Count)
        Assert.Equal("L7", afterCsv)
        ' Element 11 is back to L1 from the xlsx and 21 holds R9. Elements 12 and 22 keep their
        ' values through both imports.
        Assert.Equal({"L1", "L2", "R9", "R2"}, {Mark(host, 11), Mark(host, 12), Mark(host, 21), Mark(host, 22)})
    End Sub

    ' Geometry.Edges goes to a side file named after the .csv, its extension replaced.
    <Fact>
    Public Sub CsvExportWritesTheGeometryFileBesideIt()
        Dim host = OpenPlant()
        Dim folder = NewFolder()
        RunForm(host, Sub(f)
                          If f.Name = "ParameterXfmrForm" Then
                              ' Mark is chosen alongside Geometry.Edges, so the csv itself still
                              ' has an ordinary value column.
                              ChooseParameters(f, "Mark", "Geometry.Edges")
                              Click(f, "ExportToCSVButton")
                          ElseIf f.Text = "Save As" Then
                              ' Only the save dialog is answered, with a path in a fresh folder.
                              ' Any other window the export opens is cancelled.
                              ChooseFile(f, Path.Combine(folder, "Export.csv"))
                          End If
                      End Sub)
        ' The sorted folder listing must hold exactly these two names. The side file's name is
        ' "Export" followed by "Geometry.txt" in place of ".csv".
        Assert.Equal({"Export.csv", "ExportGeometry.txt"}, Directory.GetFiles(folder).Select(Function(p) Path.GetFileName(p)).OrderBy(Function(n) n))
    End Sub

    ' With one instance per type, the .csv holds one row per type and no empty rows after them.
    <Fact>
    Public Sub OneInstancePerTypeCsvEndsAfterItsRows()
        Dim host = OpenPlant()
        Dim csv = Path.Combine(NewFolder(), "Types.csv")
        RunForm(host, Sub(f)
                          If f.Name = "ParameterXfmrForm" Then
                              ChooseParameters(f, "Mark")
                              ' Lights 11 and 12 share Troffer type 10, and receptacles 21 and 22
                              ' share Duplex type 20. The expected rows are 11 and 21, one for
                              ' each type in the working set.
                              Check(f, "ExportOneInstancePerTypeCheckBox")
                              Click(f, "ExportToCSVButton")
                          ElseIf f.Text = "Save As" Then
                              ChooseFile(f, csv)
                          End If
                      End Sub)
        ' After the header is skipped, the file must hold exactly these two lines. A trailing
        ' empty line would make the array longer and fail the check.
        Assert.Equal({"""11"","""",""L1""", """21"","""",""R1"""}, File.ReadAllLines(csv).Skip(1).ToArray())
    End Sub

    ' A schedule's elements, then the elements a .csv names by ElementID, become the selection.
    <Fact>
    Public Sub ScheduleAndFileElementsBecomeTheSelection()
        ' A schedule named Lights, covering lighting fixtures, is appended with id 40, which no
        ' element of the base model uses.
        Dim host = OpenPlant(Model.Replace("</Model>", "<Element id=""40"" class=""ViewSchedule"" category=""OST_Schedules"" name=""Lights"" scheduleCategory=""OST_LightingFixtures""/></Model>"))
        Dim ids = Path.Combine(NewFolder(), "Ids.csv")
        ' The file names 21 and 31, neither of which is in the schedule. The second selection must
        ' therefore replace the first, not add to it.
        File.WriteAllLines(ids, {"ElementID,Comments", "21,x", "31,y"})
        Dim fromSchedule As Integer() = Nothing, fromFile As Integer() = Nothing
        Dim dialogs = RunForm(host, Sub(f)
                                        ' Only the main form is driven. Every other window returns
                                        ' at once and is cancelled.
                                        If f.Name <> "ParameterXfmrForm" Then Return
                                        C(Of TabControl)(f, "TabControl1").SelectedTab = C(Of TabPage)(f, "TabPage3")
                                        Check(f, "RadioButtonScheduledParams")
                                        C(Of ListBox)(f, "ListBoxSchedules").SelectedItem = "Lights"
                                        Click(f, "UseScheduledElementsButton")
                                        ' Read straight after the schedule button, before the file
                                        ' step changes the selection.
                                        fromSchedule = Selected(host)
                                        Check(f, "RadioButtonExistingFile")
                                        ' The path is typed into the text box, so this step opens
                                        ' no file dialog.
                                        C(Of TextBox)(f, "TemplatePathTextBox").Text = ids
                                        Click(f, "UseTemplateElementsButton")
                                        fromFile = Selected(host)
                                    End Sub)
        ' The schedule's category is lighting fixtures, so the selection is the two lights, 11 and
        ' 12.
        Assert.Equal({11, 12}, fromSchedule)
        Assert.Equal({21, 31}, fromFile)
        ' The message is matched by its end because its title comes before the colon.
        Assert.Contains(dialogs, Function(d) d.EndsWith(": Done setting selection."))
    End Sub

    ' A "<new>" row (imports may reach past the working set) creates its element from the row's category, family,
    ' type and location, and gets the row's values.
    <Fact>
    Public Sub NewRowOfAnImportCreatesItsElement()
        Dim host = OpenPlant()
        Dim csv = Path.Combine(NewFolder(), "New.csv")
        ' The header names the columns a "<new>" row is placed from: category, family, type,
        ' location type and X, Y, Z. Mark is the value to write.
        File.WriteAllLines(csv, {"ElementID,Linked Model Path,Category,Family,Type,LocationType,Location.X,Location.Y,Location.Z,Mark",
                                 "<new>,,Electrical Fixtures,Receptacle,Duplex,POINT,3,4,0,N1"})
        RunForm(host, Sub(f)
                          If f.Name = "ParameterXfmrForm" Then
                              ChooseParameters(f)
                              ' The working set holds only existing lights and receptacles, so
                              ' this box is ticked for a row that has no element yet.
                              Check(f, "ImportDataNotInFilterCheckBox")
                              Click(f, "WriteParamFromXLButton")
                          ElseIf f.Text = "Select File to Import" Then
                              ChooseFile(f, csv)
                          End If
                      End Sub)
        ' Ids in the model stop at 31, so the one family instance with a higher id is the one the
        ' import made. Single fails if none or more than one was created.
        Dim made = New FilteredElementCollector(host.ActiveDocument).OfClass(GetType(FamilyInstance)).Cast(Of FamilyInstance)().Single(Function(e) e.Id.IntegerValue > 31)
        Assert.Equal("Duplex", made.Symbol.Name)
        ' The points are compared as strings, so the created point has to come out as exactly 3,
        ' 4, 0.
        Assert.Equal(New XYZ(3, 4, 0).ToString(), DirectCast(made.Location, LocationPoint).Point.ToString())
        ' Mark is read through the new element's own id, which shows the row's value reached the
        ' element it created.
        Assert.Equal("N1", Mark(host, made.Id.IntegerValue))
    End Sub

    ' With no level named, the new element goes on the nearest level at or below its point, whatever the levels' order.
    <Fact>
    Public Sub NewRowGoesOnTheLevelBelowItsPoint()
        ' Level 1 moves to elevation 20, and Ground (id 2) at elevation 0 is appended after it.
        ' The levels are therefore not listed in elevation order.
        Dim host = OpenPlant(Model.Replace("elevation=""0""/>", "elevation=""20""/><Element id=""2"" class=""Level"" category=""OST_Levels"" name=""Ground"" elevation=""0""/>"))
        Dim csv = Path.Combine(NewFolder(), "New.csv")
        ' Z is 5. Level 1 at 20 is above the point, so Ground at 0 is the only level at or below
        ' it.
        File.WriteAllLines(csv, {"ElementID,Linked Model Path,Category,Family,Type,LocationType,Location.X,Location.Y,Location.Z",
                                 "<new>,,Electrical Fixtures,Receptacle,Duplex,POINT,3,4,5"})
        RunForm(host, Sub(f)
                          If f.Name = "ParameterXfmrForm" Then
                              ChooseParameters(f)
                              Check(f, "ImportDataNotInFilterCheckBox")
                              Click(f, "WriteParamFromXLButton")
                          ElseIf f.Text = "Select File to Import" Then
                              ChooseFile(f, csv)
                          End If
                      End Sub)
        Dim made = New FilteredElementCollector(host.ActiveDocument).OfClass(GetType(FamilyInstance)).Cast(Of FamilyInstance)().Single(Function(e) e.Id.IntegerValue > 31)
        ' Id 2 is Ground. Placing the element on Level 1, the first level listed, would fail this
        ' check.
        Assert.Equal(2, made.LevelId.IntegerValue)
    End Sub

    ' In a model whose lengths show in plain feet, a "<new>" row's location is read in feet.
    <Fact>
    Public Sub NewRowLocationIsReadInTheModelsFeet()
        ' Only the root element gains the lengthUnit attribute; every element is the same as in
        ' the base model.
        Dim host = OpenPlant(Model.Replace("<Model ", "<Model lengthUnit=""feet"" "))
        Dim csv = Path.Combine(NewFolder(), "New.csv")
        File.WriteAllLines(csv, {"ElementID,Linked Model Path,Category,Family,Type,LocationType,Location.X,Location.Y,Location.Z",
                                 "<new>,,Electrical Fixtures,Receptacle,Duplex,POINT,3,4,0"})
        RunForm(host, Sub(f)
                          If f.Name = "ParameterXfmrForm" Then
                              ChooseParameters(f)
                              Check(f, "ImportDataNotInFilterCheckBox")
                              Click(f, "WriteParamFromXLButton")
                          ElseIf f.Text = "Select File to Import" Then
                              ChooseFile(f, csv)
                          End If
                      End Sub)
        Dim made = New FilteredElementCollector(host.ActiveDocument).OfClass(GetType(FamilyInstance)).Cast(Of FamilyInstance)().Single(Function(e) e.Id.IntegerValue > 31)
        ' The point must come back as 3, 4, 0 unchanged, so the csv numbers were taken as feet
        ' with no scaling.
        Assert.Equal(New XYZ(3, 4, 0).ToString(), DirectCast(made.Location, LocationPoint).Point.ToString())
    End Sub

    ' A column no element has becomes a shared parameter of the elements' categories when it is ticked to be made.
    <Fact>
    Public Sub MissingParameterIsMadeWhereTheImportAsks()
        Dim host = OpenPlant()
        Dim csv = Path.Combine(NewFolder(), "Notes.csv")
        ' The rows name only light 11 and receptacle 21. Their categories decide where the new
        ' parameter is bound.
        File.WriteAllLines(csv, {"ElementID,Linked Model Path,Install Note", "11,,Above desk", "21,,Below desk"})
        RunForm(host, Sub(f)
                          If f.Name = "ParameterXfmrForm" Then
                              ChooseParameters(f)
                              ' Ticked so the import offers to create parameters for columns that
                              ' no element has.
                              Check(f, "EnableParamCreateCheckBox")
                              Click(f, "WriteParamFromXLButton")
                          ElseIf f.Text = "Select File to Import" Then
                              ChooseFile(f, csv)
                          ElseIf f.Name = "ParameterToCreateSelector" Then
                              C(Of CheckedListBox)(f, "CheckedListBox1").SetItemChecked(0, True)
                              Click(f, "ProceedButton")
                          End If
                      End Sub)
        ' Mark is given a parameter name here because it looks up any parameter by that name.
        Assert.Equal({"Above desk", "Below desk"}, {Mark(host, 11, "Install Note"), Mark(host, 21, "Install Note")})
        ' Fan 31's category is not among the rows' categories, so it never receives the parameter
        ' and LookupParameter returns Nothing.
        Assert.Null(host.ActiveDocument.GetElement(New ElementId(31)).LookupParameter("Install Note"))
    End Sub

    ' A column to be made that differs only in case from a bound parameter is bound once; the value it still can't
    ' take is listed and the import ends.
    <Fact>
    Public Sub ColumnNamedLikeABoundParameterEndsTheImport()
        ' A binding named Install Note already exists, but only for lighting fixtures.
        Dim host = OpenPlant(Model.Replace("</Model>", "<Binding name=""Install Note"" spec=""TEXT"" kind=""Instance"" categories=""OST_LightingFixtures""/></Model>"))
        Dim csv = Path.Combine(NewFolder(), "Notes.csv")
        ' The column name is lowercase, so it matches the bound name only when case is ignored.
        File.WriteAllLines(csv, {"ElementID,Linked Model Path,install note", "11,,Above desk"})
        Dim dialogs = RunForm(host, Sub(f)
                                        If f.Name = "ParameterXfmrForm" Then
                                            ChooseParameters(f)
                                            Check(f, "EnableParamCreateCheckBox")
                                            Click(f, "WriteParamFromXLButton")
                                        ElseIf f.Text = "Select File to Import" Then
                                            ChooseFile(f, csv)
                                        ElseIf f.Name = "ParameterToCreateSelector" Then
                                            C(Of CheckedListBox)(f, "CheckedListBox1").SetItemChecked(0, True)
                                            Click(f, "ProceedButton")
                                        End If
                                    End Sub)
        ' A window titled Errors lists the value that could not be written.
        Assert.Contains("Errors", dialogs)
        ' The finish message still appears after the error list.
        Assert.Contains(dialogs, Function(d) d.StartsWith("Parameter Transformer Import/Export: Finished writ"))
    End Sub

End Class
