Imports Autodesk.Revit.DB
Imports RevitHost

' The Parameter Scheduler (FamilyParamScheduler, the PSched2 form), run through the Bridge's
' UpdateFamilyParamScheduler and driven through its controls while it is shown.
Public Class PSchedTests

    ''' <summary>A shared parameter file as the host writes it: three parameters in one group.</summary>
    Private Shared Function WriteSharedParameterFile(folder As String) As String
        Dim file = Path.Combine(folder, "Shared.txt")
        IO.File.WriteAllLines(file, {"# This is a Revit shared parameter file.", "*META" & vbTab & "VERSION" & vbTab & "MINVERSION", "META" & vbTab & "2" & vbTab & "1",
            "*GROUP" & vbTab & "ID" & vbTab & "NAME", "GROUP" & vbTab & "1" & vbTab & "Electrical",
            "*PARAM" & vbTab & "GUID" & vbTab & "NAME" & vbTab & "DATATYPE" & vbTab & "DATACATEGORY" & vbTab & "GROUP" & vbTab & "VISIBLE" & vbTab & "DESCRIPTION" & vbTab & "USERMODIFIABLE",
            "PARAM" & vbTab & "11111111-1111-1111-1111-111111111111" & vbTab & "Circuit Note" & vbTab & "TEXT" & vbTab & vbTab & "1" & vbTab & "1" & vbTab & vbTab & "1",
            "PARAM" & vbTab & "22222222-2222-2222-2222-222222222222" & vbTab & "Mount Height" & vbTab & "LENGTH" & vbTab & vbTab & "1" & vbTab & "1" & vbTab & vbTab & "1",
            "PARAM" & vbTab & "33333333-3333-3333-3333-333333333333" & vbTab & "Spare" & vbTab & "TEXT" & vbTab & vbTab & "1" & vbTab & "1" & vbTab & vbTab & "1"}, Text.Encoding.Unicode)
        Return file
    End Function

    ''' <summary>A family document (Receptacle.rfa) with a Width type parameter and one type.</summary>
    Private Shared Function FamilyXml() As String
        Return "<Model title=""Receptacle"" family=""true""><Element id=""1"" class=""Level"" category=""OST_Levels"" name=""Ref. Level""/>" &
            "<Element id=""2"" class=""ViewPlan"" category=""OST_Views"" name=""Ref. Level"" level=""1"" viewType=""FloorPlan""/>" &
            "<FamilyParameter name=""Width"" instance=""false"" group=""PG_GEOMETRY"" spec=""autodesk.spec.aec:length-2.0.0""/>" &
            "<FamilyType name=""Standard"" current=""true""><Value parameter=""Width"">1</Value></FamilyType></Model>"
    End Function

    Private Shared Function Open(xml As String, fileName As String) As HostSession
        Dim host = NewHost()
        Dim file = Path.Combine(NewFolder(), fileName)
        IO.File.WriteAllText(file, xml)
        host.OpenDocument(file)
        Return host
    End Function

    ''' <summary>
    ''' Find with searchAllChildren set to True also searches nested containers such as tab pages
    ''' and panels. Single throws when the name matches no control or more than one, and DirectCast
    ''' throws when the control is not a T. Either way, a renamed or retyped control fails at the
    ''' lookup rather than at a later step.
    ''' </summary>
    Private Shared Function Control(Of T As Windows.Forms.Control)(form As Form, name As String) As T
        Return DirectCast(form.Controls.Find(name, True).Single(), T)
    End Function

    ''' <summary>Runs the Parameter Scheduler; drive gets its window, answer the other dialogs (else they are answered Yes); all are listed.</summary>
    Private Shared Function RunScheduler(host As HostSession, drive As Action(Of Form), Optional answer As Func(Of Form, Boolean) = Nothing) As List(Of String)
        ' Whatever the drive throws is held here instead of escaping the dialog callback. The
        ' scheduler window is then still closed and the command can return. The exception is
        ' rethrown after Answering has finished.
        Dim failure As Exception = Nothing
        ' Answering runs the command and hands each form it shows to this handler. Its result is
        ' what the tests search for message text such as "Parameter Scheduler: Done Setting
        ' Parameters". In the template test it is expected to hold a single entry.
        Dim seen = Answering(Sub() Run(host, "UpdateFamilyParamScheduler"),
            Sub(f)
                ' The window is recognised by its runtime type name, so the test needs no
                ' compile-time reference to the form's class. The same late-bound style is used
                ' for the other dialogs through CObj.
                If f.GetType().Name = "PSched2" Then
                    Try
                        drive(f)
                    Catch ex As Exception
                        failure = ex
                    End Try
                    ' The form is closed after the drive, even when the drive failed, so the
                    ' command showing it can go on and return control to the test.
                    f.Close()
                ElseIf answer IsNot Nothing AndAlso answer(f) Then
                Else
                    ' This is reached for any dialog the answer function declines by returning
                    ' False, and for every dialog when no function was passed. Setting
                    ' DialogResult on a modal form closes it with that result.
                    f.DialogResult = DialogResult.Yes
                End If
            End Sub)
        ' The drive's original exception becomes the InnerException, so its message and stack stay
        ' visible in the test failure.
        If failure IsNot Nothing Then Throw New Exception("The drive failed", failure)
        Return seen
    End Function

    ''' <summary>Shows a shared parameter file's parameters in the list (the file is the host's shared parameter file).</summary>
    Private Shared Sub BrowseSharedParameterFile(f As Form, file As String)
        ' The file radio button is checked before the path box is used, so the list's source is
        ' the shared parameter file when the path is picked.
        Control(Of RadioButton)(f, "SPFileRadioButton").Checked = True
        Dim box = Control(Of ComboBox)(f, "SPFilePathBox")
        ' Both sides are lowered, so the match ignores case. If no item matches, FindIndex gives
        ' -1, and setting SelectedIndex to -1 clears the box's selection rather than throwing.
        box.SelectedIndex = box.Items.Cast(Of String)().ToList().FindIndex(Function(i) i.ToLower() = file.ToLower())
    End Sub

    Private Shared Function Names(grid As DataGridView) As List(Of String)
        ' The first cell of each row is taken as the parameter name, in grid order. Tests sort the
        ' result wherever that order is not fixed by the source.
        Return grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(0).Value)).ToList()
    End Function

    ''' <summary>Selects the rows of the list with these names and adds them to the selection list.</summary>
    Private Shared Sub AddToSelection(f As Form, ParamArray names As String())
        Dim grid = Control(Of DataGridView)(f, "SPListDataGrid")
        ' Clearing first and then setting Selected on every row, True or False, makes the
        ' selection exactly the named rows. Names with no matching row are skipped without error.
        grid.ClearSelection()
        For Each r As DataGridViewRow In grid.Rows
            r.Selected = names.Contains(CStr(r.Cells(0).Value))
        Next
        ' PerformClick runs the button's Click handler as a user click would. The added rows then
        ' appear in SelectedParamsDataGrid, which EditSelected and the tests read.
        Control(Of Button)(f, "AddToListButton").PerformClick()
    End Sub

    ''' <summary>Types a value into a cell of the selection grid (row by parameter name, column by index).</summary>
    Private Shared Sub EditSelected(f As Form, name As String, column As Integer, value As String)
        Dim grid = Control(Of DataGridView)(f, "SelectedParamsDataGrid")
        ' First throws if no row has this name. Setting CurrentCell moves the grid to that cell,
        ' which BeginEdit then opens for editing.
        grid.CurrentCell = grid.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(0).Value) = name).Cells(column)
        grid.BeginEdit(True)
        ' Combo box cells take the value through SelectedItem, so the value must equal one of the
        ' items exactly, for example "Type" or "ELECTRICAL". Text cells take the typed text as it
        ' is.
        If TypeOf grid.EditingControl Is ComboBox Then DirectCast(grid.EditingControl, ComboBox).SelectedItem = value Else grid.EditingControl.Text = value
        ' EndEdit commits the editing control's value into the cell. Without it, the apply buttons
        ' clicked next could read the cell's old value.
        grid.EndEdit()
    End Sub

    ''' <summary>
    ''' Column 11 of the selection grid is where the formula is typed. Mount Height gets Width * 2,
    ''' which refers to the family's existing Width parameter. Circuit Note gets a quoted text
    ''' formula. The document is then saved and reopened, so the asserts read what was written to
    ''' disk.
    ''' </summary>
    <Fact>
    Public Sub SharedParametersAppliedToAFamilyAreSavedWithTheirFormulas()
        Dim host = Open(FamilyXml(), "Receptacle.rfa")
        Dim spFile = WriteSharedParameterFile(NewFolder())
        ' The shared parameter file is set to this path so that BrowseSharedParameterFile can find
        ' it among the path box's items. The last assert checks the setting is unchanged after the
        ' run.
        host.Application.SharedParametersFilename = spFile
        Dim listed As List(Of String) = Nothing

        Dim dialogs = RunScheduler(host, Sub(f)
                                             BrowseSharedParameterFile(f, spFile)
                                             ' The list is captured right after browsing and
                                             ' before any add, so it shows all three parameters of
                                             ' the file in file order.
                                             listed = Names(Control(Of DataGridView)(f, "SPListDataGrid"))
                                             AddToSelection(f, "Circuit Note", "Mount Height")
                                             EditSelected(f, "Mount Height", 11, "Width * 2")
                                             EditSelected(f, "Circuit Note", 11, """A""")
                                             Control(Of Button)(f, "ApplySelectedParametersButton").PerformClick()
                                         End Sub)
        host.SaveDocument()
        ' Opening the saved path again gives a document read back from the file rather than the
        ' one still held in memory.
        Dim saved = host.Application.OpenDocumentFile(host.ActiveDocument.PathName).FamilyManager

        Assert.Equal({"Circuit Note", "Mount Height", "Spare"}, listed)
        Assert.Contains("Parameter Scheduler: Done Setting Parameters", dialogs)
        ' Entries are sorted, so FamilyManager's order does not matter. Width ends in an empty
        ' formula after the pipe, so the existing parameter is left without one. Circuit Note's
        ' formula keeps its quotes.
        Assert.Equal({"Circuit Note|""A""", "Mount Height|Width * 2", "Width|"}, saved.Parameters.Cast(Of FamilyParameter)().Select(Function(p) p.Definition.Name & "|" & p.Formula).OrderBy(Function(p) p))
        ' A GUID equal to the file's row shows Mount Height was added as the shared parameter from
        ' the file.
        Assert.Equal(New Guid("22222222-2222-2222-2222-222222222222"), saved.Parameter("Mount Height").GUID)
        Assert.Equal(host.Application.SharedParametersFilename, spFile)
    End Sub

    ' The folder run: each family file in the folder is opened, given the parameters, saved and closed.
    <Fact>
    Public Sub ParametersAppliedToAFolderOfFamiliesAreSavedInEachFile()
        ' A project is the active document here, so the parameters go only to the family files in
        ' the folder.
        Dim host = Open(ProjectXml(), "Tower.xml")
        Dim spFile = WriteSharedParameterFile(NewFolder())
        host.Application.SharedParametersFilename = spFile
        Dim folder = NewFolder()
        IO.File.WriteAllText(Path.Combine(folder, "Receptacle.rfa"), FamilyXml())
        ' Within the family XML, "Receptacle" appears only in the title attribute. The second file
        ' therefore differs from the first by title alone.
        IO.File.WriteAllText(Path.Combine(folder, "Switch.rfa"), FamilyXml().Replace("Receptacle", "Switch"))

        Dim dialogs = RunScheduler(host, Sub(f)
                                             BrowseSharedParameterFile(f, spFile)
                                             AddToSelection(f, "Circuit Note")
                                             ' The folder button shows an Open dialog, which the
                                             ' answer function below handles.
                                             Control(Of Button)(f, "ProcessFolderOfFamiliesButton").PerformClick()
                                         End Sub,
                                   Function(f)
                                       ' Only the dialog titled "Open" is handled here. Any other
                                       ' dialog returns False and is answered Yes by RunScheduler.
                                       If f.Text <> "Open" Then Return False
                                       ' The dialog is answered with the folder holding the two
                                       ' .rfa files, joined with the literal name "[CURRENT
                                       ' FOLDER]".
                                       ChooseFile(f, Path.Combine(folder, "[CURRENT FOLDER]"))
                                       Return True
                                   End Function)

        Assert.Contains("Parameter Scheduler: Done Setting Parameters", dialogs)
        ' No family document is left open, so each family opened by the folder run was also
        ' closed.
        Assert.Empty(host.Application.Documents.Cast(Of Document)().Where(Function(d) d.IsFamilyDocument))
        For Each file In {"Receptacle.rfa", "Switch.rfa"}
            Dim saved = host.Application.OpenDocumentFile(Path.Combine(folder, file)).FamilyManager
            ' Each file must hold the added shared parameter beside its own Width. The names are
            ' sorted before comparing.
            Assert.Equal({"Circuit Note", "Width"}, saved.Parameters.Cast(Of FamilyParameter)().Select(Function(p) p.Definition.Name).OrderBy(Function(n) n))
        Next
    End Sub

    ''' <summary>
    ''' In a project, Mount Height is set to Type in column 1 and applied. The category dialog that
    ''' follows is answered with Electrical Fixtures by ChooseCategories.
    ''' </summary>
    <Fact>
    Public Sub ASharedParameterAppliedToTheProjectIsBoundToTheChosenCategoryAsATypeParameter()
        Dim host = Open(ProjectXml(), "Tower.xml")
        Dim spFile = WriteSharedParameterFile(NewFolder())
        host.Application.SharedParametersFilename = spFile
        Dim listed As List(Of String) = Nothing

        Dim dialogs = RunScheduler(host, Sub(f)
                                             BrowseSharedParameterFile(f, spFile)
                                             AddToSelection(f, "Mount Height")
                                             EditSelected(f, "Mount Height", 1, "Type")
                                             Control(Of Button)(f, "ApplySelectedParametersButton").PerformClick()
                                             ' After the apply, switching the source to the
                                             ' current document lists the project's own
                                             ' parameters. The last assert expects only Mount
                                             ' Height there.
                                             Control(Of RadioButton)(f, "CurrentDocumentRadioButton").Checked = True
                                             listed = Names(Control(Of DataGridView)(f, "SPListDataGrid"))
                                         End Sub, ChooseCategories("Electrical Fixtures"))
        host.SaveDocument()
        Dim saved = host.Application.OpenDocumentFile(host.ActiveDocument.PathName)
        ' The bindings are walked with a forward iterator. The first MoveNext reaches the first
        ' binding, and the final MoveNext returning False shows it is the only one.
        Dim it = saved.ParameterBindings.ForwardIterator()
        it.MoveNext()

        ' The category dialog's title appears among the collected dialogs, which shows it was
        ' shown and answered.
        Assert.Contains("Categories for All Parameters", dialogs)
        Assert.Equal("Mount Height", it.Key.Name)
        Assert.IsType(Of TypeBinding)(it.Current)
        Assert.Equal({"Electrical Fixtures"}, DirectCast(it.Current, TypeBinding).Categories.Cast(Of Category)().Select(Function(c) c.Name))
        Assert.False(it.MoveNext())
        ' Element 10 of the reopened document carries Mount Height, so the binding reached an
        ' element of the saved model.
        Assert.NotNull(saved.GetElement(New ElementId(10)).LookupParameter("Mount Height"))
        Assert.Equal({"Mount Height"}, listed)
    End Sub

    ' A project without levels can't list its own parameters (no temporary wall); the failed listing leaves no transaction open.
    <Fact>
    Public Sub AFailedListingOfTheProjectsParametersStillLetsParametersBeApplied()
        ' Both Level elements are removed by exact text match. If the model text changes, Replace
        ' leaves it as it was and the levels stay in.
        Dim host = Open(ProjectXml().Replace("<Element id=""1"" class=""Level"" category=""OST_Levels"" name=""Level 1"" elevation=""0""/>", "").Replace("<Element id=""2"" class=""Level"" category=""OST_Levels"" name=""Level 2"" elevation=""10""/>", ""), "Tower.xml")
        Dim spFile = WriteSharedParameterFile(NewFolder())
        host.Application.SharedParametersFilename = spFile

        Dim dialogs = RunScheduler(host, Sub(f)
                                             ' The current document is chosen first, so the
                                             ' listing of the project's parameters is attempted
                                             ' and fails. Browsing the file and applying come
                                             ' after that failure.
                                             Control(Of RadioButton)(f, "CurrentDocumentRadioButton").Checked = True
                                             BrowseSharedParameterFile(f, spFile)
                                             AddToSelection(f, "Mount Height")
                                             Control(Of Button)(f, "ApplySelectedParametersButton").PerformClick()
                                         End Sub, ChooseCategories("Electrical Fixtures"))

        Assert.Contains("Parameter Scheduler: Done Setting Parameters", dialogs)
        ' The check runs on the active, unsaved document, since nothing is saved in this test.
        Assert.NotNull(host.ActiveDocument.GetElement(New ElementId(11)).LookupParameter("Mount Height"))
    End Sub

    ''' <summary>
    ''' There are two runs. The first saves the selected Circuit Note and Spare as a template named
    ''' Lights. The second opens a fresh scheduler and reads back the template list and the
    ''' parameter list.
    ''' </summary>
    <Fact>
    Public Sub ATemplateSavedAndReopenedListsTheSameParameters()
        Dim host = Open(ProjectXml(), "Tower.xml")
        Dim spFile = WriteSharedParameterFile(NewFolder())
        host.Application.SharedParametersFilename = spFile
        Dim templates As List(Of String) = Nothing, listed As List(Of String) = Nothing

        RunScheduler(host, Sub(f)
                               BrowseSharedParameterFile(f, spFile)
                               AddToSelection(f, "Circuit Note", "Spare")
                               Control(Of Button)(f, "SaveTemplateButton").PerformClick()
                           End Sub,
                     Function(f)
                         ' Only the template-save dialog is handled. Its controls are reached
                         ' late-bound through CObj: a name is typed and OK is clicked.
                         If f.GetType().Name <> "SPTemplateSave" Then Return False
                         CObj(f).NameComboBox.Text = "Lights"
                         CObj(f).OKButton.PerformClick()
                         Return True
                     End Function)
        Dim dialogs = RunScheduler(host, Sub(f)
                                             ' The second run only reads controls, so any other
                                             ' entry in dialogs would mean an extra dialog
                                             ' appeared.
                                             templates = Control(Of ListBox)(f, "ScheduleTypeListBox").Items.Cast(Of String)().ToList()
                                             listed = Names(Control(Of DataGridView)(f, "SPListDataGrid"))
                                         End Sub)

        Assert.Equal({"Lights"}, templates)
        ' The second run never browses the file, yet the list holds exactly the two names saved
        ' with the template.
        Assert.Equal({"Circuit Note", "Spare"}, listed)
        Assert.Single(dialogs)
    End Sub

    ' Job 2: the selection list grows from the file and the new-parameter dialog, loses removed rows, and is cleared.
    <Fact>
    Public Sub TheSelectionListIsBuiltFromTheFileAndNewParameters()
        Dim host = Open(ProjectXml(), "Tower.xml")
        Dim spFile = WriteSharedParameterFile(NewFolder())
        host.Application.SharedParametersFilename = spFile
        Dim afterNew As List(Of String) = Nothing, afterRemove As List(Of String) = Nothing, afterClear As List(Of String) = Nothing, newGuid As String = Nothing

        RunScheduler(host, Sub(f)
                               Dim grid = Control(Of DataGridView)(f, "SelectedParamsDataGrid")
                               BrowseSharedParameterFile(f, spFile)
                               AddToSelection(f, "Circuit Note", "Spare")
                               ' The new-parameter button opens SPNewDialog. The answer function
                               ' below fills it with a name and the LENGTH type, and the new row
                               ' joins the selection grid.
                               Control(Of Button)(f, "NewParamButton").PerformClick()
                               afterNew = Names(grid)
                               ' Cell 6 of the new row holds the GUID text. It is checked below
                               ' with Guid.TryParse, which only tests its form.
                               newGuid = CStr(grid.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells(0).Value) = "Ceiling Height").Cells(6).Value)
                               grid.ClearSelection()
                               ' Single throws unless exactly one Spare row exists. Only that row
                               ' is selected before Remove is clicked.
                               grid.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells(0).Value) = "Spare").Selected = True
                               Control(Of Button)(f, "RemoveFromListButton").PerformClick()
                               afterRemove = Names(grid)
                               ' Despite its name, this control is a button. Clicking it is
                               ' expected to leave the selection grid empty.
                               Control(Of Button)(f, "ClearSelectedSPListBox").PerformClick()
                               afterClear = Names(grid)
                           End Sub,
                     Function(f)
                         If f.GetType().Name <> "SPNewDialog" Then Return False
                         CObj(f).NameTextBox.Text = "Ceiling Height"
                         ' SelectedItem must equal the combo's item "LENGTH" exactly, or the
                         ' selection does not change.
                         CObj(f).DataTypeComboBox.SelectedItem = "LENGTH"
                         CObj(f).OKButton.PerformClick()
                         Return True
                     End Function)

        Assert.Equal({"Ceiling Height", "Circuit Note", "Spare"}, afterNew.OrderBy(Function(n) n))
        Assert.True(Guid.TryParse(newGuid, Nothing))
        Assert.Equal({"Ceiling Height", "Circuit Note"}, afterRemove.OrderBy(Function(n) n))
        Assert.Empty(afterClear)
    End Sub

    ' Job 5: each selected element's family is edited, given the parameters and loaded back into the project.
    <Fact>
    Public Sub ParametersAppliedToSelectedElementsReachTheirFamilies()
        Dim host = Open(ProjectXml(), "Tower.xml")
        Dim spFile = WriteSharedParameterFile(NewFolder())
        host.Application.SharedParametersFilename = spFile
        ' Element 11 is made the current selection before the run. The selected-elements button
        ' works on it.
        host.SelectElements({New ElementId(11)})

        Dim dialogs = RunScheduler(host, Sub(f)
                                             BrowseSharedParameterFile(f, spFile)
                                             AddToSelection(f, "Mount Height")
                                             EditSelected(f, "Mount Height", 1, "Type")
                                             ' Column 10 takes the value "3". With Type chosen in
                                             ' column 1, the assert below reads it as 3.0 from
                                             ' element 10, not from the selected element 11.
                                             EditSelected(f, "Mount Height", 10, "3")
                                             Control(Of Button)(f, "AddToSelectedElementsButton").PerformClick()
                                         End Sub)
        Dim doc = host.ActiveDocument
        Dim height = doc.GetElement(New ElementId(10)).LookupParameter("Mount Height")

        Assert.Contains("Parameter Scheduler: Done Setting Parameters", dialogs)
        Assert.Equal(3.0, height.AsDouble())
        Assert.Equal(New Guid("22222222-2222-2222-2222-222222222222"), height.GUID)
        ' The family documents opened for editing are all closed again after being loaded back.
        Assert.Empty(host.Application.Documents.Cast(Of Document)().Where(Function(d) d.IsFamilyDocument))
        ' EditFamily opens the family loaded in the project. Its only parameter is the added Mount
        ' Height.
        Assert.Equal({"Mount Height"}, doc.EditFamily(DirectCast(doc.GetElement(New ElementId(10)), FamilySymbol).Family).FamilyManager.Parameters.Cast(Of FamilyParameter)().Select(Function(p) p.Definition.Name))
    End Sub

    ' Job 8: parameters picked in the family's own list are deleted from it.
    <Fact>
    Public Sub DeletingFromTheFamilyRemovesThePickedParameters()
        Dim host = Open(FamilyXml(), "Receptacle.rfa")
        Dim listed As List(Of String) = Nothing

        Dim dialogs = RunScheduler(host, Sub(f)
                                             Control(Of RadioButton)(f, "CurrentDocumentRadioButton").Checked = True
                                             listed = Names(Control(Of DataGridView)(f, "SPListDataGrid"))
                                             ' Row 0 is Width, the only parameter the family
                                             ' lists.
                                             Control(Of DataGridView)(f, "SPListDataGrid").Rows(0).Selected = True
                                             Control(Of Button)(f, "DeleteFromSourceButton").PerformClick()
                                         End Sub)

        Assert.Equal({"Width"}, listed)
        Assert.Contains("Finished Delete: Selected parameters (non-BuiltIn) have been deleted from the family.", dialogs)
        ' A size of 0 shows that Width was removed from the family.
        Assert.Equal(0, host.ActiveDocument.FamilyManager.Parameters.Size)
    End Sub

    ' Job 8: the scheduled elements become the selection.
    <Fact>
    Public Sub AScheduleSetsItsElementsAsTheSelection()
        Dim host = Open(ProjectXml(), "Tower.xml")

        Dim dialogs = RunScheduler(host, Sub(f)
                                             Control(Of RadioButton)(f, "CurrentDocumentRadioButton").Checked = True
                                             ' Both radio buttons are set before the button click,
                                             ' so the schedule source is in place when the
                                             ' selection is made.
                                             Control(Of RadioButton)(f, "ScheduledParamsRadioButton").Checked = True
                                             Control(Of Button)(f, "SetScheduledElementsButton").PerformClick()
                                         End Sub)

        Assert.Contains("Selected All Elements on Schedule: Done setting selection.", dialogs)
        ' The selection must be exactly element 11.
        Assert.Equal({New ElementId(11)}, host.UIApplication.ActiveUIDocument.Selection.GetElementIds())
    End Sub

    ' Job 9: a schedule's shared field missing from its families is listed and added to them.
    <Fact>
    Public Sub AScheduledSharedParameterMissingFromItsFamiliesIsAddedToThem()
        Dim host = Open(ProjectXml(), "Tower.xml")
        ' The file is only set as the host's shared parameter file and is never browsed. The fix
        ' still finds Spare's definition by its GUID.
        host.Application.SharedParametersFilename = WriteSharedParameterFile(NewFolder())
        Dim fields As List(Of String) = Nothing, families As List(Of String) = Nothing, missing As List(Of String) = Nothing

        Dim dialogs = RunScheduler(host, Sub(f)
                                             ' The second tab is selected first, and its lists are
                                             ' read only after the switch.
                                             Control(Of TabControl)(f, "TabControl1").SelectedIndex = 1
                                             fields = Control(Of ListBox)(f, "ProjectReviewScheduledParametersListBox").Items.Cast(Of String)().ToList()
                                             families = Control(Of ListBox)(f, "ProjectReviewFamiliesListBox").Items.Cast(Of String)().ToList()
                                             ' The control name is used exactly as the form spells
                                             ' it.
                                             missing = Names(Control(Of DataGridView)(f, "ProjectReviewParamenterDataGridView"))
                                             Control(Of Button)(f, "FixMissingParametersButton").PerformClick()
                                         End Sub)
        Dim spare = host.ActiveDocument.GetElement(New ElementId(11)).LookupParameter("Spare")

        ' Fields are listed in schedule order: Mark first, then the shared Spare field.
        Assert.Equal({"Mark", "Spare"}, fields)
        Assert.Equal({"Receptacle"}, families)
        Assert.Equal({"Spare"}, missing)
        Assert.Contains("Parameter Scheduler: Done Setting Parameters", dialogs)
        ' The Spare parameter on element 11 carries the GUID from the file's row, so it came from
        ' the shared definition.
        Assert.Equal(New Guid("33333333-3333-3333-3333-333333333333"), spare.GUID)
    End Sub

    ' The parameter group round trip: "ELECTRICAL" is written as the Electrical group and read back as "ELECTRICAL".
    <Fact>
    Public Sub TheElectricalGroupIsWrittenAndReadBackAsElectrical()
        Dim host = Open(FamilyXml(), "Receptacle.rfa")
        Dim spFile = WriteSharedParameterFile(NewFolder())
        host.Application.SharedParametersFilename = spFile
        Dim readBack As String = Nothing

        RunScheduler(host, Sub(f)
                               BrowseSharedParameterFile(f, spFile)
                               AddToSelection(f, "Circuit Note")
                               ' Column 2 takes the parameter group. The assert below expects
                               ' "ELECTRICAL" to be stored as PG_AELECTRICAL.
                               EditSelected(f, "Circuit Note", 2, "ELECTRICAL")
                               Control(Of Button)(f, "ApplySelectedParametersButton").PerformClick()
                               ' The grid is cleared and the source switched to the family itself.
                               ' Circuit Note is then re-added from the document, so the group
                               ' read back comes from the saved parameter and not from the file
                               ' row.
                               Control(Of Button)(f, "ClearSelectedSPListBox").PerformClick()
                               Control(Of RadioButton)(f, "CurrentDocumentRadioButton").Checked = True
                               AddToSelection(f, "Circuit Note")
                               readBack = CStr(Control(Of DataGridView)(f, "SelectedParamsDataGrid").Rows(0).Cells(2).Value)
                           End Sub)

        Assert.Equal(BuiltInParameterGroup.PG_AELECTRICAL, host.ActiveDocument.FamilyManager.Parameter("Circuit Note").Definition.ParameterGroup)
        Assert.Equal("ELECTRICAL", readBack)
    End Sub

    ' The templates file named in RFSettings.ini is read; a row without the optional columns takes none from the row before.
    <Fact>
    Public Sub TheTemplatesFileIsTheOneTheSettingsNameAndRowsDoNotInheritValues()
        Dim host = Open(ProjectXml(), "Tower.xml")
        ' The settings file is kept in the user's documents folder. Its current content, or
        ' Nothing if it is absent, is saved so the Finally block can restore it.
        Dim settings = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "BradeRia Files", "RFSettings.ini")
        Dim before = If(IO.File.Exists(settings), IO.File.ReadAllText(settings), Nothing)
        Dim templates = Path.Combine(NewFolder(), "Office.rfps")
        ' The first row has extra columns holding a quoted formula and tip text. The Spare row
        ' stops after twelve, so its grid cells 11 and 12 must stay empty and not be copied from
        ' Circuit Note.
        IO.File.WriteAllLines(templates, {"header",
            String.Join(vbTab, {"Office", "11111111-1111-1111-1111-111111111111", "Circuit Note", "TEXT", "", "Electrical", "1", "Instance", "DATA", "", "", "0", "", """A""", "1", "Tip", "1"}),
            String.Join(vbTab, {"Office", "33333333-3333-3333-3333-333333333333", "Spare", "TEXT", "", "Electrical", "1", "Instance", "DATA", "", "", "0"})}, Text.Encoding.Unicode)
        Directory.CreateDirectory(Path.GetDirectoryName(settings))
        ' The single settings line points the templates key at the file just written.
        IO.File.WriteAllLines(settings, {"[ParameterSchedulerTemplatePath]=" & templates})
        Dim formulas As List(Of String) = Nothing
        ' Try/Finally restores the settings file even when the run throws.
        Try
            RunScheduler(host, Sub(f)
                                   AddToSelection(f, "Circuit Note", "Spare")
                                   ' The cell values are joined with pipes. A missing value adds
                                   ' nothing between the pipes, which gives "Spare||" for an empty
                                   ' formula and tip.
                                   formulas = Control(Of DataGridView)(f, "SelectedParamsDataGrid").Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(0).Value & "|" & r.Cells(11).Value & "|" & r.Cells(12).Value)).OrderBy(Function(x) x).ToList()
                               End Sub)
        Finally
            ' If no settings file existed before, the one written here is deleted. Otherwise its
            ' earlier text is put back.
            If before Is Nothing Then IO.File.Delete(settings) Else IO.File.WriteAllText(settings, before)
        End Try

        Assert.Equal({"Circuit Note|""A""|Tip", "Spare||"}, formulas)
    End Sub

    ''' <summary>The test model with a wall type, the fixtures' family and a fixture schedule (Mark and a shared parameter's field).</summary>
    Private Shared Function ProjectXml() As String
        ' The schedule's second field refers to parameter 6, which is the SharedParameterElement
        ' Spare. Receptacle is the only family added here, and the review test expects exactly
        ' that one family name.
        Return ModelXml("<Element id=""5"" class=""WallType"" category=""OST_Walls"" name=""Generic""/>" &
            "<Element id=""7"" class=""Family"" category=""OST_ElectricalFixtures"" name=""Receptacle""/>" &
            "<Element id=""6"" class=""SharedParameterElement"" name=""Spare"" guid=""33333333-3333-3333-3333-333333333333""/>" &
            "<Element id=""30"" class=""ViewSchedule"" category=""OST_Views"" name=""Fixture Schedule"" scheduleCategory=""OST_ElectricalFixtures"">" &
            "<Field parameter=""-5100001"" name=""Mark""/><Field parameter=""6"" name=""Spare""/></Element>")
    End Function

    ''' <summary>Checks these categories in the category dialog and answers OK.</summary>
    Private Shared Function ChooseCategories(ParamArray names As String()) As Func(Of Form, Boolean)
        ' The returned function declines every other dialog by returning False, which leaves it to
        ' be answered Yes.
        Return Function(f)
                   If f.GetType().Name <> "CategorySelector" Then Return False
                   Dim list As CheckedListBox = CObj(f).CategoryCheckedListBox
                   For Each n In names
                       ' IndexOf gives -1 for a name not in the list, and SetItemChecked then
                       ' throws ArgumentOutOfRangeException. A misspelled category fails the test
                       ' at this point.
                       list.SetItemChecked(list.Items.IndexOf(n), True)
                   Next
                   CObj(f).OKButton.PerformClick()
                   Return True
               End Function
    End Function

End Class
