' Sets up the parameter scheduler form and fills its parameter grid from the open Revit document.
' The constructor finds the templates file path in an ini settings file, writes a default path
' there when the setting is empty or the file is absent, then reads the active document and adapts
' the controls to a family or a project. The radio-button handler and
' RefreshVisibilityFromRadionSelection set which controls show and pick a parameter source. One of
' the Get...List methods then rebuilds the shared CurrentParameterList, and
' FillListFromCurrentParameterList copies it into SPListDataGrid. MyDoc and MyUIDoc are set in the
' constructor and must be in place before these handlers run.
Imports System.IO
Imports System.Environment
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB

Imports System.IO.File
Imports System.DirectoryServices.AccountManagement

Partial Public Class PSched2
    Inherits System.Windows.Forms.Form

    Private HasCancelled As Boolean = False
    ''' <summary>
    ''' Set True once the template box is filled in the constructor; cleared only while the code
    ''' selects every item in SelectedFamiliesListBox.
    ''' </summary>
    Private DoneInitializing As Boolean = False
    Private SPFilesListFromTemplate As IList(Of String) = New List(Of String)
    Private SPFilesListFromCurrentSession As IList(Of String) = New List(Of String)
    ''' <summary>
    ''' Parameters read from the current source (document, schedules or selected elements); it is
    ''' cleared and refilled by each Get...List method and is what the left grid shows.
    ''' </summary>
    Private CurrentParameterList As IList(Of ParameterInfo) = New List(Of ParameterInfo)
    ''' <summary>
    ''' Parameters chosen for applying; NewParamButton_Click appends newly defined ones here before
    ''' the selected grid is refreshed.
    ''' </summary>
    Private SelectedParameterList As IList(Of ParameterInfo) = New List(Of ParameterInfo)
    Private AllParametersFromTemplateList As IList(Of ParameterInfo) = New List(Of ParameterInfo)
    Private CurrentTemplateList As IList(Of String) = New List(Of String)
    Private LegacyDataTypeDictionary As Dictionary(Of String, ForgeTypeId) = New Dictionary(Of String, ForgeTypeId)
    ''' <summary>
    ''' Its keys are the data type names offered in the new-parameter dialog.
    ''' </summary>
    Private ForgeNameToDataTypeDictionary As Dictionary(Of String, ForgeTypeId) = New Dictionary(Of String, ForgeTypeId)
    Private ForgeDataTypeToNameDictionary As Dictionary(Of ForgeTypeId, String) = New Dictionary(Of ForgeTypeId, String)


    ''' <summary>
    ''' Builds the form around the command data, resolves and records the templates file path, loads
    ''' the template combo box, then stores the application and active document for later handlers.
    ''' </summary>
    Public Sub New(ByVal RevitData As Autodesk.Revit.UI.ExternalCommandData)
        revit = RevitData
        ' This call is required by the designer.
        InitializeComponent()
        ' The settings folder under Documents is created on every start; CreateDirectory does
        ' nothing when it already exists, so RFSettings.ini can always be written there.
        MyDocsPath = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        BradeRiaFilesPath = MyDocsPath & "\BradeRia Files\"
        My.Computer.FileSystem.CreateDirectory(BradeRiaFilesPath)
        Dim RFSettingsFile As String = BradeRiaFilesPath & "RFSettings.ini"
        Dim MyUserPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
        If File.Exists(RFSettingsFile) Then
            ' The stored path may begin with the %UserProfile% token, which is expanded to this
            ' user's profile folder before use.
            MyTemplatesFilePath = ReadValueFromIni("ParameterSchedulerTemplatePath", RFSettingsFile)
            If MyTemplatesFilePath.StartsWith("%UserProfile%") Then
                MyTemplatesFilePath = MyTemplatesFilePath.Replace("%UserProfile%", MyUserPath)
            End If
            ' An empty setting is treated like a missing one: a default path is chosen from the
            ' Windows domain name and saved back to the ini.
            If MyTemplatesFilePath = "" Then

                ' Three domain names lead to a network templates file, one of them on its own
                ' server; any other domain uses a templates file in the local settings folder.
                If System.Environment.UserDomainName.ToUpper.Contains("GARNETRA") Or System.Environment.UserDomainName.ToUpper = "CORP" Or System.Environment.UserDomainName.ToUpper = "GLUMACSH" Then
                    If System.Environment.UserDomainName.ToUpper = "GLUMACSH" Then
                        MyTemplatesFilePath = "\\fileserver1.example\Data\GARNETRA RESOURCE\STANDARDS\Revit\Tools\Shared Parameters\ParameterSchedulerTemplates - GARNETRA.rfps"
                    Else
                        MyTemplatesFilePath = "\\fileserver2.example\Shared\Common\Standards\RevitCommittee\Tools\Shared Parameters\ParameterSchedulerTemplates - GARNETRA.rfps"
                    End If
                Else
                    MyTemplatesFilePath = BradeRiaFilesPath & "ParameterSchedulerTemplates.rfps"
                End If
                ' Paths under the user profile are saved in %UserProfile% form, for example
                ' "C:\Users\x\Documents\BradeRia Files\P.rfps" is saved as
                ' "%UserProfile%\Documents\BradeRia Files\P.rfps". This matches the expansion done
                ' on read above.
                Dim NewTemplatePath = MyTemplatesFilePath
                If MyTemplatesFilePath.StartsWith(MyUserPath) Then
                    NewTemplatePath = MyTemplatesFilePath.Replace(MyUserPath, "%UserProfile%")
                End If
                WriteorCreateValueAndIni(RFSettingsFile, "ParameterSchedulerTemplatePath", NewTemplatePath)
            End If
        Else
            ' With no settings file at all only two of the domain names are checked, so the third
            ' falls back to the local templates file here.
            If System.Environment.UserDomainName.ToUpper.Contains("GARNETRA") Or System.Environment.UserDomainName.ToUpper = "CORP" Then
                MyTemplatesFilePath = "\\fileserver2.example\Shared\Common\Standards\RevitCommittee\Tools\Shared Parameters\ParameterSchedulerTemplates - GARNETRA.rfps"
            Else
                MyTemplatesFilePath = BradeRiaFilesPath & "ParameterSchedulerTemplates.rfps"
            End If
            ' Same profile tokenizing as above, so a later read expands it back to the current
            ' user's folder.
            Dim NewTemplatePath = MyTemplatesFilePath
            If MyTemplatesFilePath.StartsWith(MyUserPath) Then
                NewTemplatePath = MyTemplatesFilePath.Replace(MyUserPath, "%UserProfile%")
            End If
            WriteorCreateValueAndIni(RFSettingsFile, "ParameterSchedulerTemplatePath", NewTemplatePath)
        End If
        ' A setting that still names a .xlsx workbook is switched to the .rfps file of the same
        ' name when that file exists. For "T.xlsx", the last 5 characters are dropped and "T.rfps"
        ' is used; this path is saved as is, without the profile token.
        If MyTemplatesFilePath.EndsWith(".xlsx", StringComparison.OrdinalIgnoreCase) Then
            If File.Exists(MyTemplatesFilePath.Substring(0, MyTemplatesFilePath.Length - 5) & ".rfps") Then
                MyTemplatesFilePath = MyTemplatesFilePath.Substring(0, MyTemplatesFilePath.Length - 5) & ".rfps"
                WriteorCreateValueAndIni(RFSettingsFile, "ParameterSchedulerTemplatePath", MyTemplatesFilePath)
            End If
        Else
            ' On one domain an older network folder is mapped to the current one. Because the path
            ' is lowercased before Replace, the whole resulting path is lowercase.
            If System.Environment.UserDomainName.ToUpper = "CORP" Then
                Dim InitFolder As String = "\\fileserver3.example\revit"
                If MyTemplatesFilePath.ToLower.Contains(InitFolder) Then
                    MyTemplatesFilePath = MyTemplatesFilePath.ToLower.Replace(InitFolder, "\\fileserver2.example\shared\Common\Standards\RevitCommittee")
                End If
            End If

            ' A missing templates file is created from the embedded resource bytes, after making
            ' its folder; any failure only shows a message and the constructor carries on.
            If Not File.Exists(MyTemplatesFilePath) Then
                Try
                    My.Computer.FileSystem.CreateDirectory(FolderFromFileName(MyTemplatesFilePath))
                    WriteAllBytes(MyTemplatesFilePath, My.Resources.ParameterSchedulerTemplates)
                Catch ex As Exception
                    MsgBox("Unable to find or create templates file: " & MyTemplatesFilePath, , "Missing File")
                End Try
            End If
        End If
        ' The previous templates path, if recorded, is offered as a second choice in the combo
        ' box, with the same token expansion.
        Dim PreviousTemplatesPath As String = ReadValueFromIni("ParameterSchedulerTemplatePreviousPath", RFSettingsFile)

        If PreviousTemplatesPath.StartsWith("%UserProfile%") Then
            PreviousTemplatesPath = PreviousTemplatesPath.Replace("%UserProfile%", MyUserPath)
        End If
        CurrentTemplateFileBox.Items.Clear()
        CurrentTemplateFileBox.Items.Add(MyTemplatesFilePath)
        If PreviousTemplatesPath <> "" Then CurrentTemplateFileBox.Items.Add(PreviousTemplatesPath)
        CurrentTemplateFileBox.Text = MyTemplatesFilePath

        DoneInitializing = True
        MyApp = revit.Application
        MyUIDoc = MyApp.ActiveUIDocument
        MyDoc = MyApp.ActiveUIDocument.Document

        ' Project documents get project-parameter actions and element selection; family documents
        ' instead get formula and replacement options.
        If MyDoc.IsFamilyDocument = False Then
            ApplySelectedParametersButton.Text = "Apply as Project Parameters"
            IndividualCategorySelectionCheckBox.Visible = True
            AddToSelectedElementsButton.Visible = True
            DontSetFormulasCheckBox.Visible = False
            CheckBoxCreateIfReplacementDoesntExist.Visible = False
        Else
            ApplySelectedParametersButton.Text = "Apply Parameters to Family"
            IndividualCategorySelectionCheckBox.Visible = False
            AddToSelectedElementsButton.Visible = False
            DontSetFormulasCheckBox.Visible = True
            CheckBoxCreateIfReplacementDoesntExist.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Returns the text after the last backslash. For "C:\a\b.rfps" the last backslash is at 4, so
    ''' 6 characters from index 5 give "b.rfps"; with no backslash the index is -1, becomes 0, and
    ''' the whole string is returned.
    ''' </summary>
    Function NameOnlyFromFullPath(ByVal FileFullPath As String) As String
        Dim LocSlash As Integer = FileFullPath.LastIndexOfAny("\")
        LocSlash = LocSlash + 1
        Return FileFullPath.Substring(LocSlash, Len(FileFullPath) - LocSlash)
    End Function
    Private Sub NewParamButton_Click(sender As Object, e As EventArgs) Handles NewParamButton.Click
        Dim ParamToWrite As ParameterInfo

        ' The dialog's data type list comes from the ForgeNameToDataTypeDictionary keys, so only
        ' types in that dictionary can be picked.
        Dim SPNewWin = New SPNewDialog
        SPNewWin.DataTypeComboBox.Items.Clear()
        For Each DataType As KeyValuePair(Of String, ForgeTypeId) In ForgeNameToDataTypeDictionary
            SPNewWin.DataTypeComboBox.Items.Add(DataType.Key)
        Next
        SPNewWin.ShowDialog()

        ParamToWrite = SPNewWin.CreatedSP
        ParamToWrite.UserModifiable = "1"
        ' A parameter with no name means nothing was defined in the dialog, so nothing is added.
        If ParamToWrite.Name Is Nothing Then Exit Sub
        SelectedParameterList.Add(ParamToWrite)
        ' GetTempFileName creates an empty file at tempBase; the .txt file beside it is given to
        ' the export, and the Finally block deletes both, even when the export throws.
        Dim tempBase As String = Path.GetTempFileName()
        Dim tempFile As String = tempBase & ".txt"
        Using fs As System.IO.FileStream = File.Create(tempFile)
        End Using
        Try
            ExportSelectedParametersToFile(tempFile, SelectedParameterList)
        Finally
            If File.Exists(tempFile) Then File.Delete(tempFile)
            If File.Exists(tempBase) Then File.Delete(tempBase)
        End Try
        ' The selected grid is rebuilt from SelectedParameterList so the new parameter shows.
        TransferSelectedListToSelectedGrid(False)
    End Sub

    ''' <summary>
    ''' Runs only when the current-document option becomes checked, then loads parameters according
    ''' to which of the three sub-options (project, scheduled, selected elements) is checked.
    ''' </summary>
    Private Sub CurrentDocumentRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles CurrentDocumentRadioButton.CheckedChanged

        If CurrentDocumentRadioButton.Checked = True Then
            RenameButton.Visible = False
            DeleteTemplateButton.Visible = False
            RefreshVisibilityFromRadionSelection()
            If ProjectParamsRadioButton.Checked = True Then
                ListBoxSchedules.Enabled = False
                SetScheduledElementsButton.Enabled = ListBoxSchedules.Enabled
                ListBoxSchedules.Visible = True
                SetScheduledElementsButton.Visible = True
                SetSelectedFamiliesButton.Visible = False
                SelectedFamiliesListBox.Visible = False
                ExtractFormulasCheckBox.Visible = SelectedFamiliesListBox.Visible
                ExtractValuesCheckBox.Visible = SelectedFamiliesListBox.Visible

                GetCurrentParameterListFromCurrentDoc()

                FillListFromCurrentParameterList()
            End If


            If ScheduledParamsRadioButton.Checked = True Then

                ListBoxSchedules.Enabled = True
                SetScheduledElementsButton.Enabled = ListBoxSchedules.Enabled
                ListBoxSchedules.Visible = True
                SetScheduledElementsButton.Visible = True
                SetSelectedFamiliesButton.Visible = False
                SelectedFamiliesListBox.Visible = False
                ExtractFormulasCheckBox.Visible = SelectedFamiliesListBox.Visible
                ExtractValuesCheckBox.Visible = SelectedFamiliesListBox.Visible
                ' If no schedule is selected yet, the first one is selected and no list is
                ' gathered here; otherwise the list is rebuilt from the chosen schedules.
                If ListBoxSchedules.Items.Count > 0 Then
                    If ListBoxSchedules.SelectedIndex < 0 Then
                        ListBoxSchedules.SetSelected(0, True)
                    Else
                        GetCurrentParameterListFromSelectedSchedules()

                        FillListFromCurrentParameterList()
                    End If
                End If
            End If
            If SelectedElemsRadioButton.Checked = True Then
                ListBoxSchedules.Enabled = False
                SetScheduledElementsButton.Enabled = ListBoxSchedules.Enabled
                ListBoxSchedules.Visible = False
                SetScheduledElementsButton.Visible = False
                SetSelectedFamiliesButton.Visible = True
                SelectedFamiliesListBox.Visible = True
                ExtractFormulasCheckBox.Visible = SelectedFamiliesListBox.Visible
                ExtractValuesCheckBox.Visible = SelectedFamiliesListBox.Visible
                ' DoneInitializing is cleared while every listed family is selected in code and
                ' set again before parameters are gathered once for the whole selection.
                DoneInitializing = False
                FillSelectedFamiliesListboxFromSelection()
                For i As Integer = 0 To SelectedFamiliesListBox.Items.Count - 1 'SetSelected all
                    SelectedFamiliesListBox.SetSelected(i, True)
                Next
                DoneInitializing = True
                GetCurrentParameterListFromSelectedElements()
                FillListFromCurrentParameterList()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Shows the controls for the chosen source. For a project document it also rebuilds the
    ''' schedule list; it clears the search text first so the next grid fill is not filtered.
    ''' </summary>
    Private Sub RefreshVisibilityFromRadionSelection()
        If SPListSearchBox.Text <> "" Then SPListSearchBox.Text = ""
        If CurrentDocumentRadioButton.Checked = True Then
            SPFilePathBox.Visible = False
            SPBrowseButton.Visible = False
            ScheduleTypeLabel.Visible = False
            ScheduleTypeListBox.Visible = False
            If MyDoc.IsFamilyDocument = True Then
                DeleteFromSourceButton.Text = "Delete From Family"
                DeleteFromSourceButton.Visible = True
                ProjectGroupBox.Visible = False
                ProjectOptionsLabel.Visible = True

            Else
                ProjectOptionsLabel.Visible = False
                ProjectGroupBox.Visible = True
                DeleteFromSourceButton.Visible = False
                Dim ct As Integer = 0
                Dim SchedList() As String
                Dim collector As FilteredElementCollector = New FilteredElementCollector(MyDoc)
                Dim filter As ElementClassFilter = New ElementClassFilter(GetType(ViewSchedule))
                Dim SchedulesList As ICollection(Of Element) = collector.WherePasses(filter).ToElements()
                For Each SchedElem In SchedulesList
                    Dim CurrentSchedule As ViewSchedule = TryCast(SchedElem, ViewSchedule)
                    ' Revision schedules (name containing "<revision", any case) and schedule
                    ' templates are left out of the list.
                    If CurrentSchedule.Name.ToLower.Contains("<revision") Or CurrentSchedule.IsTemplate = True Then
                        ' do not add to list
                    Else
                        ' The array grows by one per kept schedule; it stays Nothing when none are
                        ' kept, and that triggers the message below.
                        ReDim Preserve SchedList(ct)
                        SchedList(ct) = CurrentSchedule.Name
                        ct = ct + 1
                    End If
                Next
                ListBoxSchedules.Items.Clear()
                If SchedList Is Nothing = False Then
                    ListBoxSchedules.Items.AddRange(SchedList)
                Else
                    MsgBox("No Schedules found in project")
                End If
            End If
        ElseIf SPFileRadioButton.Checked = True Then
            ProjectOptionsLabel.Visible = False
            ProjectGroupBox.Visible = False
            DeleteFromSourceButton.Visible = False
            SPFilePathBox.Visible = True
            SPBrowseButton.Visible = True
            ScheduleTypeLabel.Visible = False
            ScheduleTypeListBox.Visible = False
        Else
            ProjectOptionsLabel.Visible = False
            ProjectGroupBox.Visible = False
            DeleteFromSourceButton.Text = "Delete From Template"
            DeleteFromSourceButton.Visible = True
            SPFilePathBox.Visible = False
            SPBrowseButton.Visible = False
            ScheduleTypeLabel.Visible = True
            ScheduleTypeListBox.Visible = True
        End If

    End Sub
    ''' <summary>
    ''' Copies CurrentParameterList into SPListDataGrid, filtered by the search text when there is
    ''' any.
    ''' </summary>
    Private Sub FillListFromCurrentParameterList()
        SPListDataGrid.Rows.Clear()   ' Need to clear out this before adding new selection
        If SPListSearchBox.Text = "" Then
            For Each Param As ParameterInfo In CurrentParameterList

                SPListDataGrid.Rows.Add(Param.Name, Param.DataType, Param.GUID, Param.Data, Param.Formula)

            Next
        Else
            For Each Param As ParameterInfo In CurrentParameterList
                ' The search is case-insensitive and matches on name, data type or GUID only; data
                ' values and formulas are not searched.
                If Param.Name.ToLower.Contains(SPListSearchBox.Text.ToLower) Or Param.DataType.ToLower.Contains(SPListSearchBox.Text.ToLower) Or Param.GUID.ToLower.Contains(SPListSearchBox.Text.ToLower) Then
                    SPListDataGrid.Rows.Add(Param.Name, Param.DataType, Param.GUID, Param.Data, Param.Formula)
                End If
            Next

        End If

        SPListDataGrid.AutoResizeRows()
        SPListDataGrid.AutoResizeColumns()
        ' then run through the rows and select them if they are not "<Not Shared>" under GUID
        For Each row As DataGridViewRow In SPListDataGrid.Rows
            ' Rows for shared parameters start selected; rows marked "<Not Shared>" in the GUID
            ' column are left unselected.
            If row.Cells(2).Value.ToString <> "<Not Shared>" Then row.Selected = True
        Next
        ' Sorting happens after selection, ascending on the first column (Columns(0): Mono's GetFirstColumn(None) gives Nothing).
        SPListDataGrid.Sort(SPListDataGrid.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
    End Sub

    ''' <summary>
    ''' Gathers shared instance and type parameters from the selected elements whose families are
    ''' chosen in SelectedFamiliesListBox, with formulas and values when their check boxes are set.
    ''' </summary>
    Private Sub GetCurrentParameterListFromSelectedElements()
        CurrentParameterList.Clear()
        NoFoundParametersLabel.Visible = False
        Try
            Dim SelectedIDs As ICollection(Of Autodesk.Revit.DB.ElementId) = MyUIDoc.Selection.GetElementIds
            ' With an empty selection the method leaves before the final count check, so the
            ' not-found label stays hidden.
            If SelectedIDs.Count = 0 Then
                MsgBox("No elements are selected.", , "Select Elements")
                Exit Sub
            End If
            Dim FamsInList As List(Of String) = New List(Of String)
            For Each ElementID As Autodesk.Revit.DB.ElementId In SelectedIDs
                Dim SelElem As Autodesk.Revit.DB.Element = MyDoc.GetElement(ElementID)
                Try
                    Dim ThisFam As String = GetFamilyStringFromElement(SelElem)
                    If SelectedFamiliesListBox.SelectedItems.Contains(ThisFam) = False Then
                        Continue For
                    End If
                    ' Each family is read once, from its first selected element; later elements of
                    ' the same family are skipped.
                    If FamsInList.Contains(ThisFam) Then Continue For

                    ' record formula if necessary
                    Dim MyFormulaList As List(Of FamilyFormulaPair) = New List(Of FamilyFormulaPair)
                    ' Formulas are only read when asked for; otherwise the empty list means no
                    ' formula is matched.
                    If ExtractFormulasCheckBox.Checked = True Then
                        MyFormulaList = GetFormulaListFromElement(SelElem)
                    End If
                    Dim InstParamList As ParameterSetIterator = SelElem.Parameters.GetEnumerator
                    While InstParamList.MoveNext = True
                        Dim FamParam As Autodesk.Revit.DB.Parameter = InstParamList.Current
                        If FamParam.IsShared = True Then
                            Dim TestParam As ParameterInfo = SetParamInfoFromProjectParam(FamParam, "Instance")
                            For Each FF As FamilyFormulaPair In MyFormulaList
                                ' A formula is attached by matching its GUID to the parameter's
                                ' GUID.
                                If FF.Guid = TestParam.GUID Then
                                    TestParam.Formula = FF.Formula
                                End If
                            Next
                            ' A value is recorded only for parameters with no formula, so a
                            ' formula takes precedence over a stored value.
                            If ExtractValuesCheckBox.Checked = True And TestParam.Formula = "" Then
                                TestParam.Data = ReturnParameterValue(FamParam, MyDoc)
                            End If
                            If TestParam.DataType Is Nothing = True Then TestParam.DataType = ""
                            ' Parameters already in the list are not added twice, since several
                            ' families can share the same shared parameter.
                            If CurrentParameterList.Contains(TestParam) = False Then CurrentParameterList.Add(TestParam)
                        End If
                    End While

                    ' Type parameters are read the same way; a Nothing iterator means no type
                    ' parameters, and the type block is skipped.
                    Dim TypeParamList As ParameterSetIterator = GetTypeParameterSetIterator(SelElem)
                    If TypeParamList Is Nothing = False Then
                        While TypeParamList.MoveNext = True
                            Dim TypeParam As Autodesk.Revit.DB.Parameter = TypeParamList.Current
                            If TypeParam.IsShared = True Then
                                Dim TestParam As ParameterInfo = SetParamInfoFromProjectParam(TypeParam, "Type")
                                For Each FF As FamilyFormulaPair In MyFormulaList
                                    If FF.Guid = TestParam.GUID Then
                                        TestParam.Formula = FF.Formula
                                    End If
                                Next
                                If ExtractValuesCheckBox.Checked = True And TestParam.Formula = "" Then
                                    TestParam.Data = ReturnParameterValue(TypeParam, MyDoc)
                                End If
                                If TestParam.DataType Is Nothing = True Then TestParam.DataType = ""
                                If CurrentParameterList.Contains(TestParam) = False Then CurrentParameterList.Add(TestParam)
                            End If
                        End While
                    End If
                    ' The family is marked as done only after both passes succeed, so if an
                    ' element throws, a later element of the same family is still read.
                    FamsInList.Add(ThisFam)
                Catch ex As Exception
                    Dim dummy As String = ""
                End Try
            Next
        Catch ex As Exception
            ' Errors outside the per-element block, such as reading the selection, are shown to
            ' the user and end the scan.
            MsgBox(ex.Message)
        End Try
        ' The label tells the user that no shared parameters were found for the chosen families.
        If CurrentParameterList.Count = 0 Then
            NoFoundParametersLabel.Visible = True
        Else
        End If
    End Sub

End Class
