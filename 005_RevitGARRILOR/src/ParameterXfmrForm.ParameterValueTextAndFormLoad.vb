' Turns Revit parameter values into display text and sets up the parameter form when it loads.
' ReturnParameterValue reads a parameter according to its storage type and resolves element ids,
' worksets and a few numeric codes into readable names. The Load handler checks the running Revit
' version, limits buttons by registration status, then fills the category, discipline, preset and
' linked-model controls before choosing entire-project or selection mode. FinishedInitializing is
' switched off around programmatic control changes so change handlers skip refresh work while the
' form is still being filled. GetDocCentralName and GetCategoryFromString turn documents and
' display strings into names and categories.
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB

Imports System.IO
Imports Autodesk.Revit.DB.Lighting
Imports Autodesk.Revit.DB.Visual
Imports System.Math
Partial Public Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Load compares this against the running application's version number, and any other version
    ''' closes the form before anything is populated.
    ''' </summary>
    Private Const Version As Integer = 2025
    ''' <summary>
    ''' Passed as a string to the registration status call in Load.
    ''' </summary>
    Private Const Yearnum As Integer = 25

    ''' <summary>
    ''' Filled in Load with the link instance elements found in the active document.
    ''' </summary>
    Private ListOfLinkedModelElements As IList(Of Element)

#Region "Utilities"

    ''' <summary>
    ''' Returns "" for an empty double or integer, and keeps whatever text was built before an error
    ''' if anything throws. The flag only affects string parameters, where it can prefix an
    ''' apostrophe.
    ''' </summary>
    Public Function ReturnParameterValue(ByVal ParameterToReturn As Parameter, ByVal MyDoc As Document, ByVal AddApostropheToNumberStringStartingWithZero As Boolean) As String
        'works for double, integer, ElementID, or string values -- now displays the DISPLAY UNITS!
        ReturnParameterValue = ""
        ' Any exception that escapes the inner handlers ends up in the outer Catch, and the
        ' function returns the value assigned so far.
        Try
            Select Case ParameterToReturn.StorageType
                Case StorageType.Double
                    Dim ParamVal As Double = ParameterToReturn.AsDouble
                    ' An unset double yields "", which reaches the Return at the end of the
                    ' function.
                    If Not ParameterToReturn.HasValue Then
                        ReturnParameterValue = ""
                    Else
                        Try
                            ' Converts from Revit's internal units to the parameter's own unit.
                            ' For example, a length stored as 10 feet on a millimetre parameter
                            ' gives 3048, returned as a plain number string with no unit symbol.
                            Dim NewParamVal = UnitUtils.ConvertFromInternalUnits(ParamVal, ParameterToReturn.GetUnitTypeId)
                            Return NewParamVal
                        Catch
                            ' If the unit lookup or conversion throws, the raw internal value is
                            ' returned instead.
                            Return ParameterToReturn.AsDouble.ToString
                        End Try
                    End If
                Case StorageType.ElementId
                    Try
                        Dim IsBoolean As Boolean = False
                        ' Labels are read through LabelUtils so that name matching also works in a
                        ' localized user interface. The hard-coded English names in the test below
                        ' cover the English case.
                        Dim ReferenceLevelText As String = LabelUtils.GetLabelFor(CType(-1001952, BuiltInParameter))
                        Dim ScheduleLevelText As String = LabelUtils.GetLabelFor(CType(-1001383, BuiltInParameter))
                        Dim ScopeBoxText As String = LabelUtils.GetLabelFor(CType(-1006922, BuiltInParameter))
                        Dim LevelText As String = LabelUtils.GetLabelFor(CType(-1001350, BuiltInParameter))
                        Dim BaseConstraintText As String = LabelUtils.GetLabelFor(BuiltInParameter.WALL_BASE_CONSTRAINT)
                        Dim TopConstraintText As String = LabelUtils.GetLabelFor(BuiltInParameter.WALL_HEIGHT_TYPE)
                        Dim BaseLevelText As String = LabelUtils.GetLabelFor(CType(-1001365, BuiltInParameter))
                        Dim PhaseText As String = LabelUtils.GetLabelFor(BuiltInParameter.PHASE_CREATED)
                        Dim TopLevelText As String = LabelUtils.GetLabelFor(CType(-1012202, BuiltInParameter))
                        Dim DistributionSysText1 As String = LabelUtils.GetLabelFor(CType(-1140755, BuiltInParameter))
                        Dim ViewTemplateText As String = LabelUtils.GetLabelFor(CType(-1005176, BuiltInParameter))
                        Dim ViewTargetText As String = LabelUtils.GetLabelFor(CType(-1002108, BuiltInParameter))
                        ' Kept as a fallback because the label lookup for this parameter is
                        ' wrapped in its own Try and may throw.
                        Dim BaseUnderlayText As String = "Underlay"
                        Try
                            BaseUnderlayText = LabelUtils.GetLabelFor(CType(-1005153, BuiltInParameter))
                        Catch ex As Exception
                            Dim errstring As String = ""
                        End Try
                        Dim DistributionSysText2 As String = LabelUtils.GetLabelFor(CType(-1140064, BuiltInParameter))
                        Dim materialtext1 As String = LabelUtils.GetLabelFor(CType(-1140088, BuiltInParameter))
                        Dim materialtext2 As String = LabelUtils.GetLabelFor(CType(-1140120, BuiltInParameter))
                        Dim materialtext3 As String = LabelUtils.GetLabelFor(CType(-1012113, BuiltInParameter))
                        Dim CurveLibraryElementid As String = LabelUtils.GetLabelFor(CType(-1002107, BuiltInParameter))
                        Dim LoadClassificiationParam As String = LabelUtils.GetLabelFor(CType(-1140333, BuiltInParameter))
                        ' Names in this list show only the referenced element's name. Because some
                        ' tests use Contains, any parameter whose name includes "material" or
                        ' "phase" also takes this branch.
                        If IsBoolean _
                        Or ParameterToReturn.Definition.Name.ToLower = "distribution system" _
                        Or ParameterToReturn.Definition.Name.ToLower = "secondary distribution system" _
                        Or ParameterToReturn.Definition.Name.ToLower = "level" _
                        Or ParameterToReturn.Definition.Name.ToLower = "reference level" _
                        Or ParameterToReturn.Definition.Name.ToLower = "upper limit" _
                        Or ParameterToReturn.Definition.Name.ToLower = "base level" _
                        Or ParameterToReturn.Definition.Name.ToLower = "top level" _
                        Or ParameterToReturn.Definition.Name.ToLower = "base constraint" _
                        Or ParameterToReturn.Definition.Name.ToLower = "top constraint" _
                        Or ParameterToReturn.Definition.Name.ToLower = "schedule level" _
                        Or ParameterToReturn.Definition.Name.ToLower.Contains("load classification") _
                        Or ParameterToReturn.Definition.Name.ToLower = "phase created" _
                        Or ParameterToReturn.Definition.Name.ToLower.Contains("phase") _
                        Or ParameterToReturn.Definition.Name.ToLower = "scope box" _
                        Or ParameterToReturn.Definition.Name.ToLower = "target view" _
                        Or ParameterToReturn.Definition.Name.ToLower = "view template" _
                        Or ParameterToReturn.Definition.Name.ToLower = "underlay" _
                        Or (ParameterToReturn.Definition.Name.ToLower.Contains("material")) _
                        Or ParameterToReturn.Definition.Name.ToLower = LoadClassificiationParam.ToLower() _
                        Or ParameterToReturn.Definition.Name.ToLower = DistributionSysText2.ToLower() _
                        Or ParameterToReturn.Definition.Name.ToLower = materialtext1.ToLower() _
                        Or ParameterToReturn.Definition.Name.ToLower = ReferenceLevelText.ToLower() _
                        Or ParameterToReturn.Definition.Name.ToLower = ScheduleLevelText.ToLower() _
                        Or ParameterToReturn.Definition.Name.ToLower = ScopeBoxText.ToLower() _
                        Or ParameterToReturn.Definition.Name.ToLower = LevelText.ToLower() _
                        Or ParameterToReturn.Definition.Name.ToLower = BaseConstraintText.ToLower() _
                        Or ParameterToReturn.Definition.Name.ToLower = TopConstraintText.ToLower() _
                        Or ParameterToReturn.Definition.Name.ToLower = BaseLevelText.ToLower() _
                        Or ParameterToReturn.Definition.Name.ToLower.Contains(materialtext2.ToLower()) _
                        Or ParameterToReturn.Definition.Name.ToLower.Contains(materialtext3.ToLower()) _
                        Or ParameterToReturn.Definition.Name.ToLower = PhaseText.ToLower() _
                        Or ParameterToReturn.Definition.Name.ToLower = TopLevelText.ToLower() _
                        Or ParameterToReturn.Definition.Name.ToLower = DistributionSysText1.ToLower() _
                        Or ParameterToReturn.Definition.Name.ToLower = ViewTemplateText.ToLower() _
                        Or ParameterToReturn.Definition.Name.ToLower = BaseUnderlayText.ToLower() _
                        Or ParameterToReturn.Definition.Name.ToLower.Contains(CurveLibraryElementid.ToLower()) _
                        Then
                            ' An id that resolves to no element leaves El as Nothing, so the bare
                            ' integer is shown. An id of -1 is then changed to "none" below.
                            Dim El As Element = MyDoc.GetElement(ParameterToReturn.AsElementId)
                            If TypeOf El Is Element Then
                                ReturnParameterValue = El.Name
                            Else
                                ReturnParameterValue = ParameterToReturn.AsElementId.IntegerValue.ToString
                            End If
                        Else
                            ' This parameter shows only the raw id number, with no element name.
                            If ParameterToReturn.Definition.Name.ToLower = ViewTargetText.ToLower() Then
                                ReturnParameterValue = ParameterToReturn.AsElementId.IntegerValue.ToString
                            Else
                                ' Other id parameters show both the id and the name. For example,
                                ' id 12345 pointing at a level named Level 1 gives "ID:[12345]
                                ' Level 1".
                                Dim El As Element = MyDoc.GetElement(ParameterToReturn.AsElementId)
                                If TypeOf El Is Element Then
                                    ReturnParameterValue = "ID:[" + ParameterToReturn.AsElementId.IntegerValue.ToString + "] " & El.Name
                                Else
                                    ReturnParameterValue = "ID:[" + ParameterToReturn.AsElementId.IntegerValue.ToString + "]"
                                End If
                            End If
                        End If
                        ' Both output formats of an invalid id (-1) are shown as "none".
                        If ReturnParameterValue = "-1" Or ReturnParameterValue = "ID:[-1]" Then
                            ReturnParameterValue = "none"
                        End If
                    Catch ex As Exception
                        ' This fallback skips the "none" mapping, so a -1 id that lands here shows
                        ' as "ID:[-1]".
                        ReturnParameterValue = "ID:[" + ParameterToReturn.AsElementId.IntegerValue.ToString + "]"
                    End Try
                    Return ReturnParameterValue

                ' Integers start as their decimal text. The name checks that follow replace that
                ' text for worksets and for a few coded parameters.
                Case StorageType.Integer
                    If Not ParameterToReturn.HasValue Then
                        ReturnParameterValue = ""
                    Else
                        ReturnParameterValue = ParameterToReturn.AsInteger.ToString
                    End If

                    'Special Handling for workset parameters
                    Dim WorksetText As String = LabelUtils.GetLabelFor(BuiltInParameter.ELEM_PARTITION_PARAM)
                    ' The workset parameter stores a workset id. Worksets are searched by kind in
                    ' the order view, standard, user, family, other, and the first id match wins.
                    ' If nothing matches, the integer text stays.
                    If ParameterToReturn.Definition.Name.ToLower = WorksetText.ToLower() Then
                        Dim WorksetFound As Boolean = False
                        ' OfKind already limits the collector, so the Kind test inside each loop
                        ' repeats the same filter.
                        Dim wsInstanceFilter As New FilteredWorksetCollector(MyDoc)
                        wsInstanceFilter.OfKind(WorksetKind.ViewWorkset)
                        For Each ws As Workset In wsInstanceFilter
                            If ws.Kind = WorksetKind.ViewWorkset Then
                                If ParameterToReturn.AsInteger = ws.Id.IntegerValue Then
                                    ReturnParameterValue = ws.Name
                                    WorksetFound = True
                                    Exit For
                                End If
                            End If
                        Next

                        ' Each later kind is searched only while no name has been found.
                        If Not WorksetFound Then
                            Dim wsInstanceFilter2 As New FilteredWorksetCollector(MyDoc)
                            wsInstanceFilter2.OfKind(WorksetKind.StandardWorkset)
                            For Each ws As Workset In wsInstanceFilter2
                                If ws.Kind = WorksetKind.StandardWorkset Then
                                    If ParameterToReturn.AsInteger = ws.Id.IntegerValue Then
                                        ReturnParameterValue = ws.Name
                                        WorksetFound = True
                                        Exit For
                                    End If
                                End If
                            Next
                        End If

                        If Not WorksetFound Then
                            Dim wsInstanceFilter3 As New FilteredWorksetCollector(MyDoc)
                            wsInstanceFilter3.OfKind(WorksetKind.UserWorkset)
                            For Each ws As Workset In wsInstanceFilter3
                                If ws.Kind = WorksetKind.UserWorkset Then
                                    If ParameterToReturn.AsInteger = ws.Id.IntegerValue Then
                                        ReturnParameterValue = ws.Name
                                        WorksetFound = True
                                        Exit For
                                    End If
                                End If
                            Next
                        End If

                        If Not WorksetFound Then
                            Dim wsInstanceFilter4 As New FilteredWorksetCollector(MyDoc)
                            wsInstanceFilter4.OfKind(WorksetKind.FamilyWorkset)
                            For Each ws As Workset In wsInstanceFilter4
                                If ws.Kind = WorksetKind.FamilyWorkset Then
                                    If ParameterToReturn.AsInteger = ws.Id.IntegerValue Then
                                        ReturnParameterValue = ws.Name
                                        WorksetFound = True
                                        Exit For
                                    End If
                                End If
                            Next
                        End If

                        If Not WorksetFound Then
                            Dim wsInstanceFilter5 As New FilteredWorksetCollector(MyDoc)
                            wsInstanceFilter5.OfKind(WorksetKind.Other)
                            For Each ws As Workset In wsInstanceFilter5
                                If ws.Kind = WorksetKind.Other Then
                                    If ParameterToReturn.AsInteger = ws.Id.IntegerValue Then
                                        ReturnParameterValue = ws.Name
                                        WorksetFound = True
                                        Exit For
                                    End If
                                End If
                            Next
                        End If

                    ElseIf ParameterToReturn.Definition.Name.ToLower = "discipline" Then
                        'Special Handling for Alphanumeric Parameter types -- keeping the underlying parameter as numeric for value linking
                        If ReturnParameterValue = "1" Then
                            ' The parameter keeps its numeric code and only the shown text
                            ' changes. For example, 4 becomes "Mechanical" and 4095 becomes
                            ' "Coordination". Any unlisted code stays as its number.
                            ReturnParameterValue = "Architectural"
                        ElseIf ReturnParameterValue = "2" Then
                            ReturnParameterValue = "Structural"
                        ElseIf ReturnParameterValue = "4" Then
                            ReturnParameterValue = "Mechanical"
                        ElseIf ReturnParameterValue = "8" Then
                            ReturnParameterValue = "Electrical"
                        ElseIf ReturnParameterValue = "16" Then
                            ReturnParameterValue = "Plumbing"
                        ElseIf ReturnParameterValue = "4095" Then
                            ReturnParameterValue = "Coordination"
                        End If
                    ElseIf ParameterToReturn.Definition.Name.ToLower = "detail level" Then
                        'Special Handling for Alphanumeric Parameter types -- keeping the underlying parameter as numeric for value linking
                        If ReturnParameterValue = "1" Then
                            ' Codes 1 to 3 map to Coarse, Medium and Fine. Other values are left
                            ' numeric.
                            ReturnParameterValue = "Coarse"
                        ElseIf ReturnParameterValue = "2" Then
                            ReturnParameterValue = "Medium"
                        ElseIf ReturnParameterValue = "3" Then
                            ReturnParameterValue = "Fine"
                        End If
                    ElseIf ParameterToReturn.Definition.Name.ToLower = "underlay orientation" Then
                        'Special Handling for Alphanumeric Parameter types -- keeping the underlying parameter as numeric for value linking
                        If ReturnParameterValue = "0" Then
                            ' 0 and 1 map to plan and reflected ceiling plan. Other values are
                            ' left numeric.
                            ReturnParameterValue = "Plan"
                        ElseIf ReturnParameterValue = "1" Then
                            ReturnParameterValue = "Reflected Ceiling Plan"
                        End If
                    End If

                Case StorageType.None
                    ' Parameters with no storage type fall back to Revit's formatted value string.
                    ReturnParameterValue = ParameterToReturn.AsValueString
                Case StorageType.String
                    ' A Nothing string value is returned as Nothing, and the final Return passes
                    ' it through unchanged.
                    Dim psVal As String = ParameterToReturn.AsString
                    ' The apostrophe is added only when the caller asks for it and CSV export is
                    ' off. A leading apostrophe makes a spreadsheet keep the entry as text, so
                    ' leading zeros or an E are not read as a number.
                    If AddApostropheToNumberStringStartingWithZero = True And ExportingToCSV = False Then
                        If Not psVal Is Nothing Then
                            If psVal.Length > 0 Then
                                ' Dots and commas are removed only to test the first character.
                                ' The returned value keeps its original punctuation.
                                Dim psnew As String = psVal.Replace(".", "").Replace(",", "")
                                Dim materialareatext As String = LabelUtils.GetLabelFor(CType(-1006601, BuiltInParameter))
                                Dim materialvolumetext As String = LabelUtils.GetLabelFor(CType(-1006901, BuiltInParameter))
                                ' First rule: digits and spaces with an optional decimal part,
                                ' starting with zero. For example, "00123" becomes "'00123" and
                                ' "0.50" becomes "'0.50", while "123" is left alone.
                                If System.Text.RegularExpressions.Regex.IsMatch(psVal, "^[0-9 ]+(\.\d*[0-9])?$") = True And psVal.StartsWith("0") = True Then
                                    ' Avoids a double prefix when the value already starts with an
                                    ' apostrophe.
                                    If psVal.StartsWith("'") = False Then
                                        psVal = "'" + psVal
                                    End If
                                ElseIf psnew.Length > 0 AndAlso System.Text.RegularExpressions.Regex.IsMatch(psnew.Substring(0, 1), "^[0-9 ]+$") = True And (psVal.ToUpper.Contains("E") Or ParameterToReturn.Definition.Name.ToLower = materialvolumetext.ToLower() Or ParameterToReturn.Definition.Name.ToLower = materialareatext.ToLower()) Then
                                    If psVal.StartsWith("'") = False Then
                                        psVal = "'" + psVal
                                    End If
                                End If
                            End If
                        End If
                    End If
                    ReturnParameterValue = psVal
            End Select
        Catch ex As Exception
            ' Errors are swallowed here, so callers receive the partial or empty result.
            Dim errstring As String = ""
        End Try
        Return ReturnParameterValue
    End Function

#End Region

    ''' <summary>
    ''' Highlights the radio button when it is checked. The refresh is skipped during initialization
    ''' and whenever DontRunRefresh is set.
    ''' </summary>
    Private Sub RadioButton_selecteditemsonly_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton_selecteditemsonly.CheckedChanged
        If RadioButton_selecteditemsonly.Checked = True Then
            ' Returning here leaves the button uncoloured when it is checked before initialization
            ' finishes.
            If FinishedInitializing = False Then Return
            RadioButton_selecteditemsonly.BackColor = System.Drawing.Color.LightSteelBlue
            If DontRunRefresh Then Return
            RefreshItemList()
        Else
            ' An empty Color resets the background when the button is unchecked.
            RadioButton_selecteditemsonly.BackColor = New System.Drawing.Color
        End If
    End Sub

    ''' <summary>
    ''' Does not test FinishedInitializing, so checking this button from Load still runs
    ''' RefreshItemList. An "All Items" preset text is cleared before the refresh.
    ''' </summary>
    Private Sub RadioButton_entireproject_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton_entireproject.CheckedChanged
        If RadioButton_entireproject.Checked = True Then
            If PresetsComboBox.Text = "All Items" Then PresetsComboBox.Text = ""
            RefreshItemList()
        End If
    End Sub

    ''' <summary>
    ''' Every step after the version test assumes RevitData.Application already points at the
    ''' running UI application.
    ''' </summary>
    Private Sub ParameterModifier_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        MyApp = RevitData.Application
        MyDoc = MyApp.ActiveUIDocument.Document

        'Only run in the supported Revit version
        If MyApp.Application.VersionNumber <> Version Then
            ' The form closes immediately, and none of the lists are filled.
            MsgBox("This version of Revit appears to be unsupported by this application.  Please contact the supplier if you feel you have received this in error.", , "Version Exception")
            Me.Close()
        Else

            'Show tutorial buttons outside the in-house domains
            If System.Environment.UserDomainName.ToUpper.Contains("GARNETRA") = False And System.Environment.UserDomainName.ToUpper = "NORTHWIND" = False Then
                ViewUserGuideButton.Visible = True
                WatchVideoButton.Visible = True
            End If

            'Check Registration status, limit functionality if expired
            Dim IsStillRegistered As Boolean = True
            ' The integer is converted to its string form, "25".
            Dim appString As String = Yearnum
            ' Statuses 1 and 2 keep full functionality. Any other status shows the registration
            ' label and disables the export, write-from-spreadsheet, run and filter buttons.
            Dim regstatus As Integer = mac.get_status(appString, True)
            If regstatus <> 1 And regstatus <> 2 Then

                RegLabel.Visible = True

                ExportToExcelButton.Enabled = False
                WriteParamFromXLButton.Enabled = False
                button_runvaluechanger.Enabled = False
                FilterSelectionButton.Enabled = False

            End If

            'Populate List of Categories
            AllProjectCategoriesList = GetListofCategoriesAndSubcategories()

            'Populate CategoryListBox Item and make it sorted
            CategoryListBox.Items.Clear()
            ' The same category list also feeds the move-to-closest category combobox further
            ' down.
            CategoryListBox.Items.AddRange(AllProjectCategoriesList.ToArray)

            'Add Disciplines
            DisciplineComboBox.Items.Clear()
            DisciplineComboBox.Items.AddRange(New Object() {"All", "Architectural", "Structural", "Mechanical", "Electrical", "Plumbing"})

            'Populate Presets Listbox
            FinishedInitializing = False
            ' FinishedInitializing is turned off so that handlers reacting to the preset combobox
            ' being refilled do no refresh work.
            RefreshPresetsCombobox()
            FinishedInitializing = True

            'Populate Move Items to Closest Combobox
            ComboBoxMoveClosestModel.Items.Add("<Current Model>")
            Dim collector As New Autodesk.Revit.DB.FilteredElementCollector(MyDoc)
            ListOfLinkedModelElements = collector.OfCategory(BuiltInCategory.OST_RvtLinks).ToElements
            ' Each linked document is listed by file name, checked by default, and also added as a
            ' move-to-closest target.
            ListOfLinkedDocs = GetLinkedDocuments(MyDoc)
            For Each ModelDoc As Document In ListOfLinkedDocs
                Dim ModelName As String = GetDocCentralName(ModelDoc)
                Dim LinkIndex As Integer = Me.CheckedListBoxLinks.Items.Add(ModelName)

                'Select Link Models by Default
                Me.CheckedListBoxLinks.SetItemChecked(LinkIndex, True)
                ComboBoxMoveClosestModel.Items.Add(ModelName)
            Next
            ComboBoxMoveClosestModel.Text = "<Current Model>"
            ComboBoxMoveClosestCategory.Items.AddRange(AllProjectCategoriesList.ToArray)
            ' "Lighting Fixtures" is preselected only when that category exists in the list.
            If AllProjectCategoriesList.ToArray.Contains("Lighting Fixtures") Then ComboBoxMoveClosestCategory.Text = "Lighting Fixtures"

            'Fill dictionary of rooms, etc.
            FillListOfDocumentsWithRooomSpaceLists()

            ' With nothing selected, the form switches to entire-project mode, and that radio
            ' handler runs the refresh. Otherwise the list is refreshed from the current
            ' selection.
            If MyApp.ActiveUIDocument.Selection.GetElementIds.Count = 0 Then
                FinishedInitializing = False
                PresetsComboBox.Text = ""
                RadioButton_entireproject.Checked = True
                FinishedInitializing = True
            Else
                RefreshItemList()
            End If

            'Translate the Form
            Try
                ' Translation runs after every control is populated. A failure only shows a
                ' message, and loading continues.
                FileRoutines.TranslateThisForm(Me, True)
            Catch ex As Exception
                MsgBox("Unable to load Language Translations: " & ex.Message, , "Language Translation Error")
            End Try

            ' Started last, after all controls are populated.
            ButtonColorTimer.Start()
        End If

    End Sub

#Region "Higher Level Sorting"

    ''' <summary>
    ''' Gives a workshared document its central model's file name, and otherwise the document's own
    ''' path. Only the file part is kept, so "C:\Models\Tower.rvt" becomes "Tower.rvt".
    ''' </summary>
    Private Function GetDocCentralName(ByVal CurrentDoc As Autodesk.Revit.DB.Document) As String
        GetDocCentralName = Nothing
        If CurrentDoc.IsWorkshared Then
            If Not CurrentDoc.GetWorksharingCentralModelPath Is Nothing Then
                GetDocCentralName = ModelPathUtils.ConvertModelPathToUserVisiblePath(CurrentDoc.GetWorksharingCentralModelPath)
            End If
        End If
        ' In VB a string compared to Nothing with = treats Nothing as "". An empty central path
        ' therefore also falls back to PathName.
        If GetDocCentralName = Nothing Then
            GetDocCentralName = CurrentDoc.PathName
        End If
        ' An unsaved document has an empty PathName, so the result stays "" and GetFileName is
        ' skipped.
        If Not GetDocCentralName = Nothing Then
            GetDocCentralName = Path.GetFileName(GetDocCentralName)
        End If

    End Function

#End Region

#Region "Presets"

    ''' <summary>
    ''' Rebuilds the preset list: a blank entry, a header, the user presets read from a settings
    ''' file in the Documents folder in alphabetical order, then fixed built-in presets in
    ''' separator-divided groups.
    ''' </summary>
    Private Sub RefreshPresetsCombobox()
        'Read Preset File
        Dim MyDocPath As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal)
        Dim sCurrentFile As String = MyDocPath & "\BradeRia Files\"
        ' CreateDirectory does nothing if the folder already exists, so the preset file path
        ' always has a parent folder.
        My.Computer.FileSystem.CreateDirectory(sCurrentFile)
        sCurrentFile = sCurrentFile & "RFSettings.ini"
        Dim SingleStringValue As String
        Dim SettingsArray As New List(Of String)
        SettingsArray = GetListOfPTPresetsFromFile(sCurrentFile)
        SettingsArray.Sort()
        Me.PresetsComboBox.Items.Clear()
        ' The blank first item lets the preset be cleared, which other handlers do by setting the
        ' text to "".
        PresetsComboBox.Items.Add("")
        PresetsComboBox.Items.Add("------------User Defined Presets----------------------")
        For Each SingleStringValue In SettingsArray
            PresetsComboBox.Items.Add(SingleStringValue)
        Next
        ' Separator lines are plain items, so selecting one puts that dash or underscore text into
        ' the combobox.
        PresetsComboBox.Items.Add("____________________________________________")
        ' "All Items" is also the text the entire-project handler clears.
        PresetsComboBox.Items.Add("All Items")
        PresetsComboBox.Items.Add("Views")
        PresetsComboBox.Items.Add("Sheets")
        PresetsComboBox.Items.Add("____________________________________________")
        PresetsComboBox.Items.Add("Plumbing Fixtures")
        PresetsComboBox.Items.Add("Mechanical Equipment")
        PresetsComboBox.Items.Add("Mechanical Equip w/Elec Connectors")
        PresetsComboBox.Items.Add("Spaces")
        PresetsComboBox.Items.Add("Air Terminals")

        PresetsComboBox.Items.Add("____________________________________________")
        PresetsComboBox.Items.Add("Electrical Equipment")
        PresetsComboBox.Items.Add("Electrical Fixtures")
        PresetsComboBox.Items.Add("Lighting Fixtures")
        PresetsComboBox.Items.Add("Lighting Devices")
        PresetsComboBox.Items.Add("Circuits")

    End Sub

#End Region

    ''' <summary>
    ''' Searches the categories of every open document, not only the active one. A name matches
    ''' either a top-level category or "Parent: Child" for a subcategory, for example "Walls: Common
    ''' Edges". The first match is returned, and Nothing if none matches.
    ''' </summary>
    Private Function GetCategoryFromString(CurrentCategory As String) As Category
        GetCategoryFromString = Nothing
        For Each doc As Document In MyApp.Application.Documents
            For Each mycat As Category In doc.Settings.Categories
                ' Exceptions are swallowed per category and per subcategory, so one unreadable
                ' entry does not stop the search.
                Try
                    If mycat.Name = CurrentCategory Then Return mycat
                    For Each mysubcat As Category In mycat.SubCategories
                        Try
                            ' The parent and child names are joined with a colon and a space, the
                            ' same format the category strings must use.
                            If mycat.Name + ": " + mysubcat.Name = CurrentCategory Then Return mysubcat
                        Catch ex As Exception
                            Dim stringer As String = ""
                        End Try
                    Next
                Catch ex As Exception
                    Dim Stringer As String = ""
                End Try
            Next
        Next
    End Function

End Class
