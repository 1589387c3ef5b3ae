Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Analysis
Imports RevitHost

''' <summary>
''' Display Clashes run as the ribbon runs it (the Bridge's UpdateQuickClash, QuickClash, QuickClashOptions) on a
''' plan where a duct crosses a beam; a second duct passes under the beam. A coordination view template stands beside.
''' </summary>
Public Class ClashTests
    Inherits FormTests

    Private Shared ReadOnly ClashModel As String =
        "<Model title=""Clash"" activeView=""3"">" &
        "<Element id=""1"" class=""Level"" category=""OST_Levels"" name=""Level 1"" elevation=""0""/>" &
        "<Element id=""3"" class=""ViewPlan"" category=""OST_Views"" name=""Level 1"" level=""1"" viewType=""FloorPlan"">" &
        "<Parameter bip=""VIEW_ANALYSIS_DISPLAY_STYLE"" name=""Display Style"" storage=""ElementId"">-1</Parameter></Element>" &
        "<Element id=""4"" class=""ViewPlan"" category=""OST_Views"" name=""Coordination"" viewType=""FloorPlan"" template=""true""/>" &
        "<Element id=""5"" class=""ViewSheet"" category=""OST_Sheets"" name=""Mechanical""><Parameter bip=""SHEET_NUMBER"">M-101</Parameter></Element>" &
        "<Element id=""6"" class=""Viewport"" category=""OST_Viewports"" name=""Level 1"" view=""5"" viewId=""3"" center=""1 1 0""/>" &
        "<Element id=""20"" class=""Duct"" category=""OST_DuctCurves"" name=""Duct"" level=""1""><Location start=""0 5 9"" end=""20 5 9""/><BoundingBox min=""0 4.5 8.5"" max=""20 5.5 9.5""/></Element>" &
        "<Element id=""21"" class=""Duct"" category=""OST_DuctCurves"" name=""Duct"" level=""1""><Location start=""0 15 1"" end=""20 15 1""/><BoundingBox min=""0 14.5 0.5"" max=""20 15.5 1.5""/></Element>" &
        "<Element id=""30"" class=""FamilySymbol"" category=""OST_StructuralFraming"" name=""W12x26"" family=""Beam""/>" &
        "<Element id=""31"" class=""FamilyInstance"" category=""OST_StructuralFraming"" name=""W12x26"" type=""30"" level=""1""><Location start=""10 0 9"" end=""10 20 9""/><BoundingBox min=""9.5 0 8.5"" max=""10.5 20 9.5""/></Element>" &
        "</Model>"

    Private Shared Function RunClash(host As HostSession, drive As Action(Of Form)) As List(Of String)
        Return RunForm(host, drive, "UpdateQuickClash")
    End Function

    ''' <summary>Customize mode (on the categories' tab) with only these categories checked.</summary>
    Private Shared Sub ClashCategories(f As Form, ParamArray names As String())
        C(Of TabControl)(f, "TabControl1").SelectedIndex = 1
        Check(f, "CustomizeSettingsRadioButton")
        Dim list = C(Of CheckedListBox)(f, "CategoryCheckedListBox")
        For i = 0 To list.Items.Count - 1
            list.SetItemChecked(i, names.Contains(CStr(list.Items(i))))
        Next
    End Sub

    Private Shared Function Manager(host As HostSession) As SpatialFieldManager
        Return SpatialFieldManager.GetSpatialFieldManager(host.ActiveDocument.ActiveView)
    End Function

    ' The current view: the duct and the beam each find the other, the duct also a beam of a linked model with the
    ' duct's own id, and the lower duct the link's beam 2 (four records of one clash type); the five elements' faces
    ' are coloured in the view through the RFClashDisplay style, the view shows the chosen template for the while,
    ' and the report lists the view, the type and the host's and the link's ids (2 though 20 is listed); Clear Clash
    ' Results In Current View takes the colours and the template off again.
    <Fact>
    Public Sub ClashInTheCurrentViewFoundColouredReportedAndCleared()
        Dim linked = Path.Combine(NewFolder(), "Structure.xml")
        File.WriteAllText(linked, "<Model title=""Structure""><Element id=""20"" class=""FamilyInstance"" category=""OST_StructuralFraming"" name=""W12x26"">" &
                          "<Location start=""15 0 9"" end=""15 20 9""/><BoundingBox min=""14.5 0 8.5"" max=""15.5 20 9.5""/></Element>" &
                          "<Element id=""2"" class=""FamilyInstance"" category=""OST_StructuralFraming"" name=""W12x26""><Location start=""5 10 1"" end=""5 20 1""/><BoundingBox min=""4.5 10 0.5"" max=""5.5 20 1.5""/></Element></Model>")
        Dim host = OpenPlant(ClashModel.Replace("</Model>", "<Element id=""40"" class=""RevitLinkType"" category=""OST_RvtLinks"" name=""Structure"" path=""" & linked & """/>" &
                                                 "<Element id=""41"" class=""RevitLinkInstance"" category=""OST_RvtLinks"" name=""Structure"" type=""40""/></Model>"))
        Dim report As String = Nothing
        Dim coloured, template As Integer
        Dim dialogs = RunClash(host, Sub(f)
                                         If f.Name = "ReportViewer" Then
                                             report = CStr(f.GetType().GetField("StringToWrite", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f))
                                         ElseIf f.Name = "QuickClashOptions" Then
                                             ClashCategories(f, "Duct Curves", "Structural Framing")
                                             C(Of CheckBox)(f, "TemporaryViewTemplateCheckBox").Checked = True
                                             C(Of ComboBox)(f, "ViewTemplateComboBox").Text = "Coordination"
                                             Click(f, "RunQuickClashButton")
                                             coloured = Manager(host).PrimitiveCount
                                             template = host.ActiveDocument.ActiveView.TemporaryTemplateId.IntegerValue
                                             Click(f, "ClearClashesCurrentViewButton")
                                         End If
                                     End Sub)

        Assert.Equal({"Display Clashes", "RF Display Clashes Detailed Results", "Clear Clash Results: Finished clearing clash results in current view"}, dialogs)
        Assert.Contains("CLASHES FOUND (4)", report)
        Assert.Contains("<li>Level 1<ul><li>(4) <b>Duct Curves vs. Structural Framing</b><br> &nbsp &nbsp &nbsp &nbsp &nbsp &nbsp <u>ElementIDs</u> In Current Model: 20; 31; 21  [Linked ElementIDs: 20; 2]<br>", report)
        Assert.Equal(30, coloured)
        Assert.Equal(4, template)
        Assert.Equal(0, Manager(host).PrimitiveCount)
        Assert.Equal(-1, host.ActiveDocument.ActiveView.TemporaryTemplateId.IntegerValue)
        Dim view = host.ActiveDocument.ActiveView
        Assert.Equal("RFClashDisplay", host.ActiveDocument.GetElement(view.Parameter(BuiltInParameter.VIEW_ANALYSIS_DISPLAY_STYLE).AsElementId()).Name)
        Assert.Equal({20, 21, 31}, Selected(host))
    End Sub

    ' A link placed 100 feet along X: its beam at link X -85 crosses the upper duct and the one at link X 5
    ' would cross the lower duct only if the link stood at the origin, so only the first is reported.
    <Fact>
    Public Sub LinkPlacedAwayFromTheOriginIsClashedWhereItStands()
        Dim linked = Path.Combine(NewFolder(), "Moved.xml")
        File.WriteAllText(linked, "<Model title=""Moved""><Element id=""7"" class=""FamilyInstance"" category=""OST_StructuralFraming"" name=""W12x26""><BoundingBox min=""-85.5 0 8.5"" max=""-84.5 20 9.5""/></Element>" &
                          "<Element id=""8"" class=""FamilyInstance"" category=""OST_StructuralFraming"" name=""W12x26""><BoundingBox min=""4.5 10 0.5"" max=""5.5 20 1.5""/></Element></Model>")
        Dim host = OpenPlant(ClashModel.Replace("</Model>", "<Element id=""40"" class=""RevitLinkType"" category=""OST_RvtLinks"" name=""Moved"" path=""" & linked & """/>" &
                                                 "<Element id=""41"" class=""RevitLinkInstance"" category=""OST_RvtLinks"" name=""Moved"" type=""40""><Location point=""100 0 0""/></Element></Model>"))
        Dim report As String = Nothing
        RunClash(host, Sub(f)
                           If f.Name = "ReportViewer" Then
                               report = CStr(f.GetType().GetField("StringToWrite", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f))
                           ElseIf f.Name = "QuickClashOptions" Then
                               ClashCategories(f, "Duct Curves", "Structural Framing")
                               Click(f, "RunQuickClashButton")
                           End If
                       End Sub)

        Assert.Contains("In Current Model: 20; 31  [Linked ElementIDs: 7]<br>", report)
    End Sub

    ' The view's display style is its template's (read-only), so colouring its clashes fails; the failure leaves no
    ' transaction open, and Clear Clash Results In Current View then runs.
    <Fact>
    Public Sub FailedClashOfTheCurrentViewLeavesNoTransactionOpen()
        Dim host = OpenPlant(ClashModel.Replace("storage=""ElementId"">-1", "storage=""ElementId"" readOnly=""true"">-1"))
        Dim failed As Exception = Nothing
        Dim dialogs = RunClash(host, Sub(f)
                                         If f.Name <> "QuickClashOptions" Then Return
                                         ClashCategories(f, "Duct Curves", "Structural Framing")
                                         Try
                                             Click(f, "RunQuickClashButton")
                                         Catch ex As Exception
                                             failed = ex
                                         End Try
                                         Click(f, "ClearClashesCurrentViewButton")
                                     End Sub)

        Assert.Contains("read-only", failed.Message)
        Assert.Equal("Clear Clash Results: Finished clearing clash results in current view", dialogs.Last())
    End Sub

    ' Set As Defaults writes the checked categories' ids and the template to RFSettings.ini; the next run starts
    ' with them; Restore Defaults empties both values and checks the built-in list (of these categories, ducts,
    ' lighting fixtures and structural framing) without a template.
    <Fact>
    Public Sub DefaultsSavedReadByTheNextRunAndRestored()
        Directory.CreateDirectory(Path.GetDirectoryName(Settings)) ' as the ribbon leaves it at start
        Dim host = OpenPlant(ClashModel)
        Dim saved As String() = Nothing
        Dim reread As New List(Of String), restored As New List(Of String)
        Dim first = RunClash(host, Sub(f)
                                       If f.Name <> "QuickClashOptions" Then Return
                                       ClashCategories(f, "Duct Curves", "Structural Framing")
                                       C(Of CheckBox)(f, "TemporaryViewTemplateCheckBox").Checked = True
                                       C(Of ComboBox)(f, "ViewTemplateComboBox").Text = "Coordination"
                                       Click(f, "SetAsDefaultsButton")
                                   End Sub)
        saved = File.ReadAllLines(Settings).Where(Function(l) l.StartsWith("[DefaultClash")).ToArray()
        Dim second = RunClash(host, Sub(f)
                                        If f.Name <> "QuickClashOptions" Then Return
                                        C(Of TabControl)(f, "TabControl1").SelectedIndex = 1
                                        Dim list = C(Of CheckedListBox)(f, "CategoryCheckedListBox")
                                        reread.AddRange(list.CheckedItems.Cast(Of String))
                                        reread.Add(C(Of ComboBox)(f, "ViewTemplateComboBox").Text & " " & C(Of CheckBox)(f, "TemporaryViewTemplateCheckBox").Checked)
                                        Click(f, "RestoreDefaultsButton")
                                        restored.AddRange(list.CheckedItems.Cast(Of String))
                                        restored.Add(C(Of ComboBox)(f, "ViewTemplateComboBox").Text & " " & C(Of CheckBox)(f, "TemporaryViewTemplateCheckBox").Checked)
                                    End Sub)

        Assert.Equal({"Display Clashes", "Settings Stored: Settings have been stored as defaults"}, first)
        Assert.Equal({"[DefaultClashCategoryIDs]=-2008000,-2001320", "[DefaultClashViewTemplate]=Coordination"}, saved)
        Assert.Equal({"Duct Curves", "Structural Framing", "Coordination True"}, reread)
        Assert.Equal({"Display Clashes", "Defaults restored: Original defaults have been restored"}, second)
        Assert.Equal({"Duct Curves", "Lighting Fixtures", "Structural Framing", " False"}, restored)
    End Sub

    ' Chosen views: the view's row takes its clash count, Copy puts the rows with clashes and then the whole list
    ' on the clipboard, and Clear Clash Results In All Views takes the colours off.
    <Fact>
    Public Sub ChosenViewCountedListCopiedAndResultsClearedInAllViews()
        Dim host = OpenPlant(ClashModel)
        Dim rows As String() = Nothing, copied As String = Nothing
        Dim dialogs = RunClash(host, Sub(f)
                                         If f.Name <> "QuickClashOptions" Then Return
                                         ClashCategories(f, "Duct Curves", "Structural Framing")
                                         C(Of TabControl)(f, "TabControl1").SelectedIndex = 0
                                         Check(f, "SelectedViewsRadioButton")
                                         C(Of CheckBox)(f, "SheetsCheckBox").Checked = False
                                         C(Of CheckBox)(f, "ViewsCheckBox").Checked = True
                                         Dim list = C(Of CheckedListBox)(f, "SheetsViewsCheckedListBox")
                                         list.SetItemChecked(list.Items.IndexOf("View: Level 1"), True)
                                         Click(f, "RunQuickClashButton")
                                         rows = list.Items.Cast(Of String).ToArray()
                                         C(Of LinkLabel)(f, "CopyToClipboardLinkLabel").GetType().GetMethod("OnLinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(C(Of LinkLabel)(f, "CopyToClipboardLinkLabel"), {New LinkLabelLinkClickedEventArgs(Nothing)})
                                         copied = Clipboard.GetText()
                                         Click(f, "ClearClashesAllViewsButton")
                                     End Sub)

        Assert.Equal({"View: Coordination", "View: Level 1 (Clashes: 2)"}, rows)
        Assert.Equal("////FOUND CLASHES////" & vbCrLf & "View: Level 1 (Clashes: 2)" & vbCrLf & vbCrLf & "////FULL LIST////" & vbCrLf & "View: Coordination" & vbCrLf & "View: Level 1 (Clashes: 2)", copied)
        Assert.Equal(0, Manager(host).PrimitiveCount)
        Assert.Equal("Clear Clash Results: Finished clearing clash results in all views", dialogs.Last())
    End Sub

    ' A chosen sheet is clashed through its viewports and counted on its row; the report's Print Clash Sheets
    ' writes the sheet as one PDF through the host's export (opening it then fails here: no PDF viewer).
    <Fact>
    Public Sub ChosenSheetClashedThroughItsViewportAndPrinted()
        Dim host = OpenPlant(ClashModel)
        Dim pdf = Path.Combine(NewFolder(), "Clash Sheets.pdf")
        Dim rows As String() = Nothing, button As String = Nothing
        Dim dialogs = RunClash(host, Sub(f)
                                         If f.Name = "ReportViewer" Then
                                             button = C(Of Button)(f, "PrintClashSheetsButton").Text
                                             Click(f, "PrintClashSheetsButton")
                                         ElseIf f.Text = "Save As" Then
                                             ChooseFile(f, pdf)
                                         ElseIf f.Name = "QuickClashOptions" Then
                                             ClashCategories(f, "Duct Curves", "Structural Framing")
                                             C(Of TabControl)(f, "TabControl1").SelectedIndex = 0
                                             Check(f, "SelectedViewsRadioButton")
                                             Click(f, "RunQuickClashButton")
                                             rows = C(Of CheckedListBox)(f, "SheetsViewsCheckedListBox").Items.Cast(Of String).ToArray()
                                         End If
                                     End Sub)

        Assert.Equal({"Sheet: M-101: Mechanical (Clashes: 2)"}, rows)
        Assert.Equal("Print 1 Sheet Shown in Report", button)
        Assert.Contains("(M-101 - Mechanical) Tj", File.ReadAllText(pdf))
        Assert.Equal({"Display Clashes", "RF Display Clashes Detailed Results", "Save As"}, dialogs.Take(3))
        Assert.StartsWith("2025ParameterXfmr: Cannot Save File: " & pdf, dialogs(3))
    End Sub

End Class
