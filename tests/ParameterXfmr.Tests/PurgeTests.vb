Imports Autodesk.Revit.DB

' PURGE TOOLS: the checked groups purged (after a confirmation), the sheets with their revisions listed, the sheets
' printed to one PDF, and the clashes of the current view.
Public Class PurgeTests
    Inherits FormTests

    Private Shared Function Ids(host As RevitHost.HostSession, type As Type) As Integer()
        Return New FilteredElementCollector(host.ActiveDocument).OfClass(type).ToElementIds().Select(Function(i) i.IntegerValue).OrderBy(Function(i) i).ToArray()
    End Function

    ''' <summary>
    ''' Opens the PURGE TOOLS tab. The designer hides its PDF, clash and revision-list buttons and no code shows
    ''' them: the tests show them to click them.
    ''' </summary>
    Private Shared Sub OpenPurge(f As Form)
        C(Of TabControl)(f, "TabControl1").SelectedTab = C(Of TabPage)(f, "TabPage4")
        For Each hidden In {"ModelExportButton", "ClashViewButton", "ListOfRevisedSheetsButton"}
            C(Of Button)(f, hidden).Visible = True
        Next
    End Sub

    ' Refused, nothing goes; confirmed, the 3D views but the default and the group type no group uses go.
    <Fact>
    Public Sub PurgeRemovesTheCheckedGroupsOnceConfirmed()
        Dim host = OpenPlant(Model.Replace("</Model>",
            "<Element id=""5"" class=""View3D"" category=""OST_Views"" name=""{3D}""/><Element id=""6"" class=""View3D"" category=""OST_Views"" name=""Coordination""/>" &
            "<Element id=""60"" class=""GroupType"" name=""Used""/><Element id=""61"" class=""Group"" name=""Used"" type=""60""/>" &
            "<Element id=""62"" class=""GroupType"" name=""Unused""/></Model>"))
        Dim answer = "No"
        Dim purge = Sub(f As Form)
                        If f.Name = "ParameterXfmrForm" Then
                            OpenPurge(f)
                            Dim list = C(Of CheckedListBox)(f, "PurgeItemsListBox")
                            list.SetItemChecked(list.Items.IndexOf("3D Views (except default)"), True)
                            list.SetItemChecked(list.Items.IndexOf("Unused Groups"), True)
                            Click(f, "PurgeButton")
                        ElseIf f.Text = "Confirm Purge" Then
                            f.Controls.OfType(Of Button).First(Function(b) b.Text = answer).PerformClick()
                        End If
                    End Sub
        Dim refused = RunForm(host, purge)
        Dim afterRefusal = Ids(host, GetType(View3D)).Concat(Ids(host, GetType(GroupType))).ToArray()
        answer = "Yes"
        Dim confirmed = RunForm(host, purge)

        Assert.Equal("Cancelled: Cancelled by user.", refused.Last())
        Assert.Equal({5, 6, 60, 62}, afterRefusal)
        Assert.Equal("Completed Purge: Completed Purge.", confirmed.Last())
        Assert.Equal({5}, Ids(host, GetType(View3D)))
        Assert.Equal({60}, Ids(host, GetType(GroupType)))
    End Sub

    ' The model's sheets printed to one PDF in Documents\RFPDFExport, a page each.
    <Fact>
    Public Sub SheetsPrintToOneCombinedPdf()
        Dim host = OpenPlant(Model.Replace("</Model>",
            "<Element id=""70"" class=""ViewSheet"" category=""OST_Sheets"" name=""First Floor""><Parameter bip=""SHEET_NUMBER"" name=""Sheet Number"">E101</Parameter></Element>" &
            "<Element id=""71"" class=""ViewSheet"" category=""OST_Sheets"" name=""Second Floor""><Parameter bip=""SHEET_NUMBER"" name=""Sheet Number"">E102</Parameter></Element></Model>"))
        Dim pdf = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "RFPDFExport", "MyPDFFilename.pdf")
        If File.Exists(pdf) Then File.Delete(pdf)
        Dim dialogs = RunForm(host, Sub(f)
                                        If f.Name <> "ParameterXfmrForm" Then Return
                                        OpenPurge(f)
                                        Click(f, "ModelExportButton")
                                    End Sub)
        Assert.Equal("Finished PDF Export: Finished Exporting PDFs", dialogs.Last())
        Dim text = File.ReadAllText(pdf)
        Assert.StartsWith("%PDF", text)
        Assert.Contains("/Count 2", text)
        Assert.Contains("(E101 - First Floor)", text)
    End Sub

    ' In a workshared model a revision cloud's workset names its sheet (View "Sheet: A101 - Plan") or its view,
    ' whose sheet parameters give the sheet; the rows go into the revision list template. A cloud of no sheet
    ' is left out.
    <Fact>
    Public Sub SheetsWithRevisionsListedFromTheCloudsWorksets()
        Dim cloud = Function(id As Integer, number As String, workset As Integer) String.Format("<Element id=""{0}"" class=""RevisionCloud"" category=""OST_RevisionClouds"" name=""Cloud"">" &
            "<Parameter name=""Revision Number"">{1}</Parameter><Parameter name=""Issued by"">JD</Parameter><Parameter bip=""ELEM_PARTITION_PARAM"" name=""Workset"" storage=""Integer"">{2}</Parameter></Element>", id, number, workset)
        Dim host = OpenPlant(Model.Replace("<Model ", "<Model central=""C:\central\Plant.rvt"" ").Replace("viewType=""FloorPlan""/>",
            "viewType=""FloorPlan""><Parameter name=""Sheet Number"">E101</Parameter><Parameter name=""Sheet Name"">Lighting</Parameter></Element>").Replace("</Model>",
            "<Element id=""70"" class=""ViewSheet"" category=""OST_Sheets"" name=""Plan""><Parameter bip=""SHEET_NUMBER"" name=""Sheet Number"">A101</Parameter></Element>" &
            cloud(80, "1", 3) & cloud(81, "2", 4) & cloud(82, "3", 2) & "</Model>"))
        Using t As New Transaction(host.ActiveDocument, "View worksets")
            t.Start()
            Workset.Create(host.ActiveDocument, "View ""Sheet: A101 - Plan""")
            Workset.Create(host.ActiveDocument, "View ""Floor Plan: Level 1""")
            t.Commit()
        End Using
        Dim list = Path.Combine(NewFolder(), "Revisions.xlsx")
        Dim dialogs = RunForm(host, Sub(f)
                                        If f.Name = "ParameterXfmrForm" Then
                                            OpenPurge(f)
                                            Click(f, "ListOfRevisedSheetsButton")
                                        ElseIf f.Controls.OfType(Of Button).Any(Function(b) b.Text = "Save") Then
                                            ChooseFile(f, list)
                                        End If
                                    End Sub)

        Assert.Equal("Finished Export: Finished exporting to file: " & list, dialogs.Last())
        Using book As New ClosedXML.Excel.XLWorkbook(list)
            Dim sheet = book.Worksheet(1)
            Dim rows = Enumerable.Range(2, 3).Select(Function(r) String.Join(",", Enumerable.Range(1, 8).Select(Function(c) sheet.Cell(r, c).GetString()))).ToArray()
            Assert.Equal({"1,Cloud,,JD,,A101,Plan,70", "2,Cloud,,JD,,E101,Lighting,", ",,,,,,,"}, rows)
        End Using
    End Sub

    ''' <summary>A light crossing a unit of mechanical equipment, and a second unit apart; the solid fill pattern.</summary>
    Private Const Clashing As String =
        "<Element id=""80"" class=""FamilyInstance"" category=""OST_LightingFixtures"" name=""x"" type=""10"" level=""1""><BoundingBox min=""0 0 8"" max=""2 2 9""/></Element>" &
        "<Element id=""81"" class=""FamilyInstance"" category=""OST_MechanicalEquipment"" name=""x"" type=""30"" level=""1""><BoundingBox min=""1 1 8.5"" max=""3 3 9.5""/></Element>" &
        "<Element id=""82"" class=""FamilyInstance"" category=""OST_MechanicalEquipment"" name=""x"" type=""30"" level=""1""><BoundingBox min=""5 5 8"" max=""6 6 9""/></Element>" &
        "<Element id=""90"" class=""FillPatternElement"" name=""Solid fill""/>"

    ''' <summary>Clashes between lights and mechanical equipment, chosen in the category selector.</summary>
    Private Shared Sub ChooseLightsAndEquipment(f As Form)
        Dim list = C(Of CheckedListBox)(f, "CategoryCheckedListBox")
        list.SetItemChecked(list.Items.IndexOf("Lighting Fixtures"), True)
        list.SetItemChecked(list.Items.IndexOf("Mechanical Equipment"), True)
        Click(f, "OKButton")
    End Sub

    ' The current view's clashes between the chosen categories: the clashing elements selected and their faces
    ' coloured in the view.
    <Fact>
    Public Sub ClashesOfTheCurrentViewAreSelectedAndColoured()
        Dim host = OpenPlant(Model.Replace("</Model>",
            Clashing & "</Model>"))
        Dim dialogs = RunForm(host, Sub(f)
                                        If f.Name = "ParameterXfmrForm" Then
                                            OpenPurge(f)
                                            Click(f, "ClashViewButton")
                                        ElseIf f.Name = "CategorySelector2" Then
                                            ChooseLightsAndEquipment(f)
                                        End If
                                    End Sub)
        Assert.Equal(2, dialogs.Count)
        Assert.Equal({80, 81}, Selected(host))
        Assert.True(Analysis.SpatialFieldManager.GetSpatialFieldManager(host.ActiveDocument.ActiveView).PrimitiveCount > 0)
    End Sub

    ' A link placed 100 feet along X: its light 82 (the id of the host's second unit) stands on that unit and is a
    ' clash; its light 7 would stand on a third unit, 83, only if the link stood at the origin, so 83 is no clash.
    <Fact>
    Public Sub ClashesOfTheCurrentViewWithALinkAreFoundWhereItStands()
        Dim linked = Path.Combine(NewFolder(), "Moved.xml")
        File.WriteAllText(linked, "<Model title=""Moved""><Element id=""82"" class=""FamilyInstance"" category=""OST_LightingFixtures"" name=""x""><BoundingBox min=""-95 5 8"" max=""-94 6 9""/></Element>" &
                          "<Element id=""7"" class=""FamilyInstance"" category=""OST_LightingFixtures"" name=""x""><BoundingBox min=""10 10 8"" max=""11 11 9""/></Element></Model>")
        Dim host = OpenPlant(Model.Replace("</Model>",
            Clashing & "<Element id=""83"" class=""FamilyInstance"" category=""OST_MechanicalEquipment"" name=""x"" type=""30"" level=""1""><BoundingBox min=""10 10 8"" max=""11 11 9""/></Element>" &
            "<Element id=""40"" class=""RevitLinkType"" category=""OST_RvtLinks"" name=""Moved"" path=""" & linked & """/>" &
            "<Element id=""41"" class=""RevitLinkInstance"" category=""OST_RvtLinks"" name=""Moved"" type=""40""><Location point=""100 0 0""/></Element></Model>"))
        RunForm(host, Sub(f)
                          If f.Name = "ParameterXfmrForm" Then
                              OpenPurge(f)
                              Click(f, "ClashViewButton")
                          ElseIf f.Name = "CategorySelector2" Then
                              ChooseLightsAndEquipment(f)
                          End If
                      End Sub)
        Assert.Equal({80, 81, 82}, Selected(host))
    End Sub

    ' The view's display style is its template's (read-only), so colouring its clashes fails; the failure leaves no
    ' transaction open, so a second try fails the same way and not for an open transaction.
    <Fact>
    Public Sub FailedClashOfTheCurrentViewLeavesNoTransactionOpen()
        Dim host = OpenPlant(Model.Replace("viewType=""FloorPlan""/>", "viewType=""FloorPlan""><Parameter bip=""VIS_GRAPHICS_ANALYSIS_DISPLAY_STYLE"" name=""Display Style"" storage=""ElementId"" readOnly=""true"">-1</Parameter></Element>").Replace("</Model>",
            Clashing & "</Model>"))
        Dim failures As New List(Of String)
        RunForm(host, Sub(f)
                          If f.Name = "ParameterXfmrForm" Then
                              OpenPurge(f)
                              For i = 1 To 2
                                  Try
                                      Click(f, "ClashViewButton")
                                  Catch ex As Exception
                                      failures.Add(ex.Message)
                                  End Try
                              Next
                          ElseIf f.Name = "CategorySelector2" Then
                              ChooseLightsAndEquipment(f)
                          End If
                      End Sub)
        Assert.Equal({"The parameter is read-only.", "The parameter is read-only."}, failures)
    End Sub

    ' The working set's clashes found, and shown in a new 3D view boxed around them (SetBoundingBoxSelector).
    <Fact>
    Public Sub ClashingElementsFoundAndCoordinatedInA3DView()
        Dim host = OpenPlant(Model.Replace("</Model>",
            "<Element id=""4"" class=""ViewFamilyType"" name=""3D View"" viewFamily=""ThreeDimensional""/>" &
            Clashing & "</Model>"))
        Dim dialogs = RunForm(host, Sub(f)
                                        If f.Name = "ParameterXfmrForm" Then
                                            UseCategories(f, "Lighting Fixtures")
                                            Click(f, "CheckClashesButton")
                                        ElseIf f.Name = "CategorySelector2" Then
                                            Dim list = C(Of CheckedListBox)(f, "CategoryCheckedListBox")
                                            list.SetItemChecked(list.Items.IndexOf("Mechanical Equipment"), True)
                                            Click(f, "OKButton")
                                        ElseIf f.Name = "SetBoundingBoxSelector" Then
                                            Check(f, "RadioButtonSelectedItems")
                                            Click(f, "ButtonOK")
                                        End If
                                    End Sub)
        Dim view = New FilteredElementCollector(host.ActiveDocument).OfClass(GetType(View3D)).Cast(Of View3D)().Single(Function(v) v.Name.StartsWith("Coordinate_Elements_"))
        Assert.Equal("2 Clashing Elements Found in Current Model.  View in 3D:", dialogs(2))
        Assert.Equal({80, 81}, Selected(host))
        Assert.Equal({New XYZ(0, 0, 8).ToString(), New XYZ(2, 2, 9).ToString()}, {view.GetSectionBox().Min.ToString(), view.GetSectionBox().Max.ToString()})
    End Sub

End Class
