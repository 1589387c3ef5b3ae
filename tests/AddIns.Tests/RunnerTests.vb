Imports Autodesk.Revit.DB

' Run C# Code and Automate This! (CSRunner, CSharpRunner, RFAutomationTaskTemplate), the translations
' (RFTranslate), RVT/NWC Export (ModelExport, ExportForm) and the MEP Model QA/QC report (ModelQAQCReport,
' ReportViewer).
Public Class RunnerTests

    ''' <summary>
    ''' The preset and translation files these tests check sit under this folder, so the tests
    ''' write, delete and reset them here directly.
    ''' </summary>
    Private Shared ReadOnly Documents As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
    ''' <summary>
    ''' The translations form and the QA/QC report are created or run straight from this library
    ''' rather than through a Bridge Update command.
    ''' </summary>
    Private Shared ReadOnly AddIns As String = Path.Combine(Root, "build", "2025AddIns.dll")

    ''' <summary>
    ''' Searches nested controls too (the True argument). Single throws when the name matches no
    ''' control or several, and DirectCast throws on a different control type, so a renamed control
    ''' fails the test at this call.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(form As Form, name As String) As T
        Return DirectCast(form.Controls.Find(name, True).Single(), T)
    End Function

    ''' <summary>
    ''' Reads a non-public instance field declared on the form's own type. For any other name
    ''' GetField returns Nothing, and the GetValue call then throws.
    ''' </summary>
    Private Shared Function Field(form As Form, name As String) As Object
        Return form.GetType().GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(form)
    End Function

    ''' <summary>
    ''' Calls the protected OnLinkClicked with the label's first link, which raises the same
    ''' LinkClicked handlers as a user's click.
    ''' </summary>
    Private Shared Sub ClickLink(form As Form, name As String)
        Dim link = Find(Of LinkLabel)(form, name)
        GetType(LinkLabel).GetMethod("OnLinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(link, {New LinkLabelLinkClickedEventArgs(link.Links(0))})
    End Sub

    ''' <summary>Runs Run C# Code with this code typed into the editor, answering No to saving it first.</summary>
    Private Shared Function RunCode(host As RevitHost.HostSession, code As String) As List(Of String)
        ' The second lambda receives each form that appears while the command runs. It fills and
        ' runs the runner form, and answers the save prompt No, so no file has to be chosen.
        Return Answering(Sub() Run(host, "UpdateCSRunner"),
                         Sub(form)
                             If form.Name = "CSharpRunner" Then
                                 Find(Of RichTextBox)(form, "CodeRichTextBox").Text = code
                                 Find(Of Button)(form, "RunCodeButton").PerformClick()
                             ElseIf form.Text = "Save Changes to File?" Then
                                 ' Setting DialogResult on a modal form closes it with that
                                 ' answer.
                                 form.DialogResult = DialogResult.No
                             End If
                         End Sub)
    End Function

    ' The code is compiled in memory (Mono's compiler) and its BradeRiaAutomation.Execute("Built", uiapp) runs
    ' on the open model; a syntax error shows the compiler's errors and runs nothing.
    <Fact>
    Public Sub RunCSharpCodeRunsTheCodeOnTheModelOrShowsItsCompileErrors()
        ' Element 12 is the light fixture in ModelXml; the typed code renames it.
        Dim host = OpenModel(ModelXml())
        ' The rename is inside a started and committed Transaction because the Revit API rejects
        ' model changes made outside one.
        Dim code = "using Autodesk.Revit.DB; using Autodesk.Revit.UI;" & vbLf &
            "public class BradeRiaAutomation { public void Execute(string status, UIApplication uiapp) {" & vbLf &
            "  Document doc = uiapp.ActiveUIDocument.Document;" & vbLf &
            "  using (Transaction t = new Transaction(doc, ""Rename"")) { t.Start(); doc.GetElement(new ElementId(12)).Name = ""Renamed "" + status; t.Commit(); }" & vbLf &
            "} }"

        Dim ran = RunCode(host, code)
        ' Without the semicolon after t.Commit() the compile fails with CS1002. The second run
        ' therefore changes nothing, and element 12 keeps the name from the first run.
        Dim broken = RunCode(host, code.Replace("t.Commit();", "t.Commit()"))

        ' Exactly these two entries mean the first run raised no error dialog.
        Assert.Equal({"C# Code Runner", "Save Changes to File?: This form will close and changes will not be saved to the original file.  Would you like to save your changes to a new/existing file?"}, ran)
        Assert.Equal("Renamed Built", host.ActiveDocument.GetElement(New ElementId(12)).Name)
        ' The compiler's error report is the last dialog of the broken run.
        Assert.StartsWith("Compile Errors in C# Code: Compile Errors:", broken.Last())
        Assert.Contains("error CS1002", broken.Last())
    End Sub

    ' Automate This! makes the task line of the chosen .cs file on this model; the preset is saved by name and
    ' a second save under the same name (answered Yes) replaces it.
    <Fact>
    Public Sub AutomateThisSavesTheTaskLineAsAPreset()
        Dim folder = NewFolder()
        Dim model = Path.Combine(folder, "Tower.xml")
        File.WriteAllText(model, ModelXml())
        Dim cs = Path.Combine(folder, "Rename.cs")
        File.WriteAllText(cs, "public class BradeRiaAutomation { }")
        Dim host = NewHost()
        host.OpenDocument(model)
        Dim presets = Path.Combine(Documents, "BradeRia Files", "RFAutomation", "RFAutomationPresets.txt")
        ' Deleting the presets file first means the single-line check below sees only what these
        ' two runs wrote.
        File.Delete(presets)
        ' The same handler serves both runs. On the second run "Nightly" already exists, and the
        ' Yes answer to Confirm Overwrite lets the new line replace the old one.
        Dim automate = Sub(form As Form)
                           If form.Name = "CSharpRunner" Then
                               Find(Of TextBox)(form, "CSFilePathTextBox").Text = cs
                               ClickLink(form, "AutomateThisLinkLabel")
                           ElseIf form.Name = "RFAutomationTaskTemplate" Then
                               Find(Of TextBox)(form, "TemplateNameTextBox").Text = "Nightly"
                               Find(Of Button)(form, "SaveButton").PerformClick()
                           ElseIf form.Text = "Confirm Overwrite" Then
                               form.DialogResult = DialogResult.Yes
                           End If
                       End Sub

        Dim first = Answering(Sub() Run(host, "UpdateCSRunner"), automate)
        Dim again = Answering(Sub() Run(host, "UpdateCSRunner"), automate)

        ' Tab-separated fields: the preset name, the model's file name and full path, "2025", the
        ' task "Run C# Code", the .cs path, the user, then the remaining flags. Consecutive vbTabs
        ' are empty fields.
        Dim line = "Nightly" & vbTab & "Tower.xml" & vbTab & model & vbTab & "2025" & vbTab & vbTab & vbTab & "Run C# Code" & vbTab & vbTab & vbTab &
                   cs & vbTab & User & vbTab & "0" & vbTab & vbTab & "0" & vbTab & "1" & vbTab & vbTab
        ' One line after two saves shows the overwrite replaced the preset rather than adding a
        ' second one. The file is read as UTF-16.
        Assert.Equal({line}, File.ReadAllLines(presets, Text.Encoding.Unicode))
        Assert.Contains(first, Function(d) d.EndsWith(": Saved Preset to " & Documents & "\BradeRia Files\RFAutomation\RFAutomationPresets.txt"))
        Assert.Contains("Confirm Overwrite: The Preset Name already exists.  Do you want to overwrite it?", again)
        ' The automator message appears even though the save still succeeds, because no automator
        ' is installed on the test machine.
        Assert.Contains(first, Function(d) d.EndsWith(": The RF Automator could not be found on your computer or the network drive."))
    End Sub

    ' The shared translations are downloaded from [WebTranslationsAddress] and merged with the user's file:
    ' a language only the user has is kept. An improvement typed in the grid is saved and read back.
    <Fact>
    Public Sub TranslationsDownloadMergeAndSaveAnImprovement()
        Dim folder = NewFolder()
        Dim served = Path.Combine(folder, "RFTranslations.txt")
        File.WriteAllLines(served, {"PreferredLanguage" & vbTab & "English", "Deutsch" & vbTab & "Tower" & vbTab & "Turm" & vbTab}, Text.Encoding.Unicode)
        Dim files = Path.Combine(Documents, "BradeRia Files")
        Directory.CreateDirectory(files)
        ' AbsoluteUri turns the local path into a file: URI, so the download reads the file
        ' written just above.
        File.WriteAllLines(Path.Combine(files, "RFSettings.ini"), {"[WebTranslationsAddress]=" & New Uri(served).AbsoluteUri})
        Dim mine = Path.Combine(files, "RFTranslations.txt")
        ' The user's own file prefers Klingon and holds a language the served file lacks.
        File.WriteAllLines(mine, {"PreferredLanguage" & vbTab & "Klingon", "Klingon" & vbTab & "Tower" & vbTab & "chalqach" & vbTab}, Text.Encoding.Unicode)
        ' The form is constructed by reflection with the single constructor argument "PSched2".
        Dim translate = DirectCast(Reflection.Assembly.LoadFrom(AddIns).CreateInstance("Revit.GARRILOR.RFTranslate", False, Reflection.BindingFlags.Default, Nothing, {"PSched2"}, Nothing, Nothing), Form)
        Dim languages As New List(Of String)

        Dim dialogs = Answering(Sub() translate.ShowDialog(),
                                Sub(form)
                                    If form Is translate Then
                                        ' The combo items are read before any edit, so they show
                                        ' the merged language list.
                                        languages.AddRange(Find(Of ComboBox)(form, "PreferredLanguageComboBox").Items.Cast(Of String)())
                                        ' The file check below shows this cell maps to the fourth
                                        ' field of the Klingon line, the empty one after its
                                        ' trailing tab.
                                        Find(Of DataGridView)(form, "TranslateDataGridView").Rows(0).Cells(3).Value = "QIt chalqach"
                                        Find(Of Button)(form, "SaveChangesButton").PerformClick()
                                        ' Closing ends ShowDialog, which lets Answering return.
                                        Find(Of Button)(form, "CloseButton").PerformClick()
                                    End If
                                End Sub)

        ' The served languages come first, and the user-only Klingon is kept after them.
        Assert.Equal({"English", "Deutsch", "Klingon"}, languages)
        Assert.Contains("Finished Saving: Changes have been saved.", dialogs)
        ' The preferred language stays the user's Klingon rather than the served English.
        Assert.Equal({"PreferredLanguage" & vbTab & "Klingon", "Deutsch" & vbTab & "Tower" & vbTab & "Turm" & vbTab, "Klingon" & vbTab & "Tower" & vbTab & "chalqach" & vbTab & "QIt chalqach"},
                     File.ReadAllLines(mine, Text.Encoding.Unicode))
        ' Restores English as the preferred language, because later tests share this Documents
        ' folder.
        File.WriteAllLines(mine, {"PreferredLanguage" & vbTab & "English"}, Text.Encoding.Unicode)
    End Sub

    ' The export opens the saved model again, detached, so the open model stays as it was: its RVT (without
    ' the CAD import) and its NWC go to the chosen folder.
    <Fact>
    Public Sub ModelExportWritesTheRvtAndNwcToTheChosenFolder()
        ' Element 30 is the CAD import. The central path lets the test see that the export was
        ' detached, by the missing central attribute.
        Dim host = OpenModel(ModelXml("<Element id=""30"" class=""ImportInstance"" name=""Plan.dwg""/>", central:="\\server\Tower.rvt"))
        Dim target = NewFolder()

        Dim dialogs = Answering(Sub() Run(host, "UpdateModelExport"),
                                Sub(form)
                                    If form.Name = "ExportForm" Then
                                        ' The target folder is typed into the combo's text rather
                                        ' than chosen from its list.
                                        Find(Of ComboBox)(form, "SaveLocationComboBox").Text = target
                                        Find(Of CheckBox)(form, "RemoveCADLinksCheckBox").Checked = True
                                        Find(Of CheckBox)(form, "ExportNWCCheckBox").Checked = True
                                        Find(Of Button)(form, "ExportButton").PerformClick()
                                    End If
                                End Sub)

        Assert.Equal({"RVT/NWC Export", "Export Complete: Export finished: " & target}, dialogs)
        ' The host stores models as XML, so the exported RVT is loaded with XDocument.
        Dim rvt = Xml.Linq.XDocument.Load(Path.Combine(target, "Tower.rvt")).Root
        Assert.Null(rvt.Attribute("central"))
        Assert.DoesNotContain(rvt.Elements("Element"), Function(e) e.Attribute("class").Value = "ImportInstance")
        ' The NWC still holds the import, so CAD removal applied only to the RVT.
        Assert.Contains(Xml.Linq.XDocument.Load(Path.Combine(target, "Tower.nwc")).Root.Elements("Element"), Function(e) e.Attribute("class").Value = "ImportInstance")
        ' The open document keeps element 30 and its own path, so the export worked on a separate
        ' copy.
        Assert.NotNull(host.ActiveDocument.GetElement(New ElementId(30)))
        Assert.Equal("Tower.xml", Path.GetFileName(host.ActiveDocument.PathName))
    End Sub

    ' A sheet with no views and a fire/smoke damper on no circuit are listed; the checks with no issue are
    ' left out until "Hide Items With No Issues" is cleared.
    <Fact>
    Public Sub QAQCReportListsTheSeededFaults()
        ' Sheet 20 has no views placed on it. Damper 22, an instance of type 21, is on no circuit.
        Dim host = OpenModel(ModelXml(
            "<Element id=""20"" class=""ViewSheet"" category=""OST_Sheets"" name=""Power Plan""><Parameter bip=""SHEET_NUMBER"">E-101</Parameter></Element>" &
            "<Element id=""21"" class=""FamilySymbol"" category=""OST_DuctAccessory"" name=""Fire Smoke Damper"" family=""Fire Damper""/>" &
            "<Element id=""22"" class=""FamilyInstance"" category=""OST_DuctAccessory"" name=""Fire Smoke Damper"" type=""21"" level=""1""/>"))
        Dim report As Form = Nothing

        ' Each shown form is kept in report; the dialog check below shows the report is the only
        ' one.
        Dim dialogs = Answering(Sub() host.RunCommand(AddIns, "Revit.GARRILOR.ModelQAQCReport"), Sub(form) report = form)
        ' StringToWrite holds the report's HTML and is private, hence the reflection read.
        Dim shown = CStr(Field(report, "StringToWrite"))
        ' Clearing the box rebuilds StringToWrite, so the second read includes the checks with no
        ' issue.
        Find(Of CheckBox)(report, "CheckBoxHideNonIssues").Checked = False
        Dim all = CStr(Field(report, "StringToWrite"))

        Assert.Equal({"MEP Model QA/QC Report"}, dialogs)
        Assert.Contains("<u><BR>Empty Sheets</u>", shown)
        Assert.Contains("Power Plan", shown)
        Assert.Contains("<b>Fire/Smoke Damper</b> with No Electrical Circuit", shown)
        ' The damper's element id appears as its own paragraph.
        Assert.Contains(">22</p>", shown)
        Assert.DoesNotContain("VAV with 0 CFM", shown)
        Assert.Contains("VAV with 0 CFM", all)
        ' Removing every "No Issues Found." (16 characters) shortens the text by 16 per
        ' occurrence, so the integer quotient counts them: 14 occurrences remove 224 characters,
        ' and 224 \ 16 = 14.
        Assert.Equal(14, (all.Length - all.Replace("No Issues Found.", "").Length) \ "No Issues Found.".Length)
    End Sub

End Class
