' Creates shared parameters in a Revit family document by first writing the selected ParameterInfo
' items to a temporary shared-parameter file with ExportSelectedParametersToFile, then pointing
' the application at that file and adding or replacing family parameters from the definitions
' whose GUIDs match. New parameters are queued, and formulas and per-type values are applied
' through SetParamDataForFamilyTypes only after every item has been processed, so a formula may
' name a parameter that comes later in the list. Application.SharedParametersFilename is shared
' state: both the creation and export paths switch it temporarily and set it back to the saved
' path. The export button reuses the same export routine to write a user-chosen file, and that
' routine may give GUIDs to items in SelectedParameterList.
Option Explicit On
Imports System.IO
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

Partial Public Class PSched2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' All family edits run inside one transaction. Each item is matched to an external definition
    ''' by GUID, existing same-GUID or same-name parameters are renamed or removed, and the item is
    ''' added, used as a replacement or deleted. It rolls back only when the temporary file is
    ''' missing and the user declines to retry; otherwise it commits, even when some items failed.
    ''' </summary>
    Private Sub SetFamilyDocumentParameters(MyDoc As Autodesk.Revit.DB.Document, ByVal MyParameterListToCreate As IList(Of ParameterInfo))
        ' These track shared parameters that had the item's name and were renamed to "_old", for
        ' the warning shown after commit.
        Dim DidReplaceParameters As Boolean = False
        ' Names are stored in brackets, e.g. "[Width][Depth]", so the Contains check below adds
        ' each name only once.
        Dim ListOfReplacedParameters As String = ""

        '===Create the parameters===
        If MyParameterListToCreate.Count = 0 Then
            ' An empty list exits before any transaction starts, so there is nothing to roll back.
            MsgBox("No parameters are selected.", , "Select Parameters")
            Exit Sub
        End If

        ' The transaction covers type creation and every parameter change, so one undo reverses
        ' the whole run.
        Dim t As New Autodesk.Revit.DB.Transaction(MyDoc, "Parameter Scheduler")
        t.Start()

        ' FamilyManager.Set writes values for the current type, so a family with no current type
        ' gets a "Standard" type to give the data step at least one type.
        If MyDoc.FamilyManager.CurrentType Is Nothing Then MyDoc.FamilyManager.NewType("Standard")

        Dim fpnew As Autodesk.Revit.DB.FamilyParameterSetIterator

        fpnew = MyDoc.FamilyManager.Parameters.GetEnumerator

        ' The transfer file has a fixed name, so each run reuses the same path.
        Dim TempTransferFilename As String = BradeRiaFilesPath & "TempParamTransfer.txt"

        Try
            ' The previous transfer file is removed first because the export step passes this path
            ' to CreateOrAppendSharedParamsFile. Any failure, such as the file not existing yet,
            ' is ignored.
            My.Computer.FileSystem.DeleteFile(TempTransferFilename, FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)
        Catch ex As Exception
            ' ignore
        End Try

        '--Store Original Shared Parameter Filename for reset later--
        Dim strSharedParamFilename As String = MyDoc.Application.SharedParametersFilename

        '--Export Selected Parameters to an external file to attach to family document--
        If ExportSelectedParametersToFile(TempTransferFilename, MyParameterListToCreate) = True Then

            Dim defFile As DefinitionFile
            Dim ExternalDef As ExternalDefinition
            Dim fp As FamilyParameter = Nothing

            ' Revit reads shared definitions only from the application-wide
            ' SharedParametersFilename. Both the rollback branch and the end of the method restore
            ' the saved path.
            MyDoc.Application.SharedParametersFilename = TempTransferFilename
' The retry loop keeps checking for the file while the user answers Yes. A plain message box comes
' before each Yes/No question.
RETRY:
            If Not File.Exists(TempTransferFilename) Then
                MsgBox("Cannot locate shared parameter file at: " & TempTransferFilename)
                If MessageBox.Show("Cannot access shared parameter file at:" & TempTransferFilename & vbCrLf & vbCrLf & "Try again?", "File Access", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = DialogResult.Yes Then GoTo RETRY
                ' Declining restores the original path and rolls back, which also discards any
                ' "Standard" type created above.
                MyDoc.Application.SharedParametersFilename = strSharedParamFilename
                t.RollBack()
                Exit Sub
            End If

            '===Add SharedParameters to family===
            '===This will work regardless if shared was checked===
            Dim DoMakeInstance As Boolean = False
            Dim fp_instance As FamilyParameter = Nothing
            Dim fp_Type As FamilyParameter = Nothing
            Dim fp_NewType As FamilyParameter = Nothing
            Dim fpBeforeRemove As FamilyParameter = Nothing
            Dim fpAfterRemove As FamilyParameter = Nothing
            ' Items with no matching definition collect here as a comma-separated list, e.g.
            ' "Width, Depth", reported after the loop.
            Dim ParamsToCreate As String = ""
            Try
                ' This reads the transfer file set as SharedParametersFilename above.
                defFile = MyDoc.Application.OpenSharedParameterFile

                ' Pairs of each new family parameter and its ParameterInfo are held here so
                ' formulas and values are set only after every item has been added.
                Dim ListOfParamDataFormulaGroups As New List(Of ParamDataFormulaGroup)

                For Each item As ParameterInfo In MyParameterListToCreate
                    Dim ParameterFound As Boolean = False
                    ExternalDef = Nothing

                    '===Set GUID for item===
                    Dim guidItem As New GUID
                    ' Only a GUID string other than the "<Not Shared>" marker is parsed. The
                    ' search below compares each definition's GUID against guidItem.
                    If item.GUID <> "" And item.GUID <> "<Not Shared>" Then guidItem = New GUID(item.GUID)

                    '===Look through shared parameter definition file for an externalDefinition with a corresponding GUID===
                    For Each dg As DefinitionGroup In defFile.Groups
                        ' Definitions read from a shared parameter file are treated here as
                        ' ExternalDefinition so their GUID can be compared.
                        For Each df_Base As Definition In dg.Definitions
                            Dim DF As ExternalDefinition = df_Base
                            If DF.GUID = guidItem Then
                                ParameterFound = True
                                ExternalDef = DF  '===use this external definition when adding to the family===

                                ' Only the exact text "Instance" makes an instance parameter. Any
                                ' other value, including an empty one, makes a type parameter.
                                If item.InstanceOrType = "Instance" Then
                                    DoMakeInstance = True
                                Else
                                    DoMakeInstance = False
                                End If

                                '=== set Parameter Group===

                                Dim ParamGroup As BuiltInParameterGroup = ReturnParameterGroupFromName(item.GroupUnder)
                                ' ParameterRemoved records that a same-GUID parameter was removed
                                ' because the item names a replacement. The add branch later uses
                                ' it to recreate the parameter even when the replacement target
                                ' cannot be found.
                                Dim ParameterRemoved As Boolean = False
                                ' FamilyError is set when ReplaceParameter throws. The Continue Do
                                ' then reruns the body, and on that pass the replace branch is
                                ' skipped and the add branch is tried instead.
                                Dim FamilyError As Boolean = False

                                ' Every path through the inner Try ends in Exit Do, and Continue
                                ' Do runs only while FamilyError is still False, so the body runs
                                ' at most twice per item.
                                Do
                                    '=== attempt to replace existing parameter in family if replacement found ===
                                    Dim fpExisting As Autodesk.Revit.DB.FamilyParameter = MyDoc.FamilyManager.Parameter(guidItem)
                                    ' With a replacement named, the existing same-GUID parameter
                                    ' is removed so the definition is free for the
                                    ' ReplaceParameter call below. Errors here are ignored.
                                    If Not fpExisting Is Nothing Then
                                        Try
                                            If item.ParamToReplace <> "" Then
                                                MyDoc.FamilyManager.RemoveParameter(fpExisting)
                                                ParameterRemoved = True
                                            Else
                                                ' Any leftover "TempParamToReplace" is removed first
                                                ' so that name is free for the conversion below.
                                                Dim fpExisting2 As Autodesk.Revit.DB.FamilyParameter = MyDoc.FamilyManager.Parameter("TempParamToReplace")
                                                If Not fpExisting2 Is Nothing Then
                                                    Try
                                                        MyDoc.FamilyManager.RemoveParameter(fpExisting2)
                                                    Catch ex As Exception
                                                        Dim msg As String = ""
                                                        ' ignore
                                                    End Try
                                                End If

                                                ' Without a replacement named, the existing shared
                                                ' parameter becomes a family parameter called
                                                ' "TempParamToReplace", and the item is pointed at
                                                ' that name so the replace branch swaps the shared
                                                ' definition back onto it.
                                                fpBeforeRemove = MyDoc.FamilyManager.ReplaceParameter(fpExisting, "TempParamToReplace", ParamGroup, DoMakeInstance)
                                                item.ParamToReplace = "TempParamToReplace"
                                                MyDoc.FamilyManager.RemoveParameter(fpExisting)
                                            End If
                                        Catch ex As Exception
                                            Dim msg As String = ""
                                            ' ignore
                                        End Try
                                    End If

                                    '=== attempt to replace non-shared parameter with a shared parameter if NON-shared replacement found ===
                                    Dim fpOld As Autodesk.Revit.DB.FamilyParameter = MyDoc.FamilyManager.Parameter(item.Name)

                                    If Not fpOld Is Nothing Then
                                        Try
                                            If fpOld.IsShared = False Then
                                                '=== Rename existing non-shared parameter with _old at the end of the name.  
                                                '=== This doesn't need to be renamed, but just to warn the user that they may have duplicate parameters exist. ===
                                                MyDoc.FamilyManager.RenameParameter(fpOld, fpOld.Definition.Name & "_old")
                                            Else
                                                ' A same-name shared parameter is turned into a
                                                ' family parameter with "_old" appended, e.g.
                                                ' "Width" becomes "Width_old". Its name goes into
                                                ' the warning list.
                                                If Not ListOfReplacedParameters.Contains("[" & fpOld.Definition.Name & "]") Then ListOfReplacedParameters = ListOfReplacedParameters & "[" & fpOld.Definition.Name & "]"
                                                fpAfterRemove = MyDoc.FamilyManager.ReplaceParameter(fpOld, fpOld.Definition.Name & "_old", ParamGroup, DoMakeInstance)                    '=== Rename existing shared parameter with _old at the end of the name. ===
                                                DidReplaceParameters = True
                                            End If
                                        Catch ex As Exception
                                            Dim msg As String = ""
                                            ' ignore
                                        End Try
                                    End If

                                    ' Three outcomes follow: delete by the marker text, replace a
                                    ' named parameter, or add the definition as a new parameter.
                                    Try
                                        '=== Replace existing or add new shared parameter ===
                                        If Not item.ParamToReplace = "" Then
                                            ' With the delete marker, the parameter is removed by
                                            ' the item's name, falling back to name & "_old"
                                            ' because the rename above may have moved it. Nothing
                                            ' is queued for data.
                                            If item.ParamToReplace = "*Delete This Parameter*" Then
                                                Dim fpParamToDelete As Autodesk.Revit.DB.FamilyParameter = MyDoc.FamilyManager.Parameter(item.Name)
                                                If fpParamToDelete Is Nothing Then fpParamToDelete = MyDoc.FamilyManager.Parameter(item.Name & "_old")
                                                If Not fpParamToDelete Is Nothing Then MyDoc.FamilyManager.RemoveParameter(fpParamToDelete)
                                            Else
                                                ' The replacement target is looked up by name and
                                                ' then with "_old" appended, since the renames above
                                                ' may already have changed its name.
                                                Dim fp_ToReplace As Autodesk.Revit.DB.FamilyParameter = MyDoc.FamilyManager.Parameter(item.ParamToReplace)
                                                If fp_ToReplace Is Nothing Then fp_ToReplace = MyDoc.FamilyManager.Parameter(item.ParamToReplace & "_old")

                                                If Not fp_ToReplace Is Nothing And FamilyError = False Then
                                                    Try
                                                        Dim DidMakingInstanceOrTypeChange As Boolean = False
                                                        ' ReplaceParameter below keeps the target's instance
                                                        ' or type setting, so any difference from the
                                                        ' requested kind is recorded now and applied after
                                                        ' the swap.
                                                        If DoMakeInstance <> fp_ToReplace.IsInstance Then DidMakingInstanceOrTypeChange = True

                                                        ' Replacing in place keeps the target's existing
                                                        ' values and formulas while binding it to the shared
                                                        ' definition.
                                                        fp_NewType = MyDoc.FamilyManager.ReplaceParameter(fp_ToReplace, ExternalDef, ParamGroup, fp_ToReplace.IsInstance)

                                                        Dim d As New ParamDataFormulaGroup
                                                        d.NewParameter = fp_NewType
                                                        d.ParamInfoToCreate = item
                                                        ListOfParamDataFormulaGroups.Add(d)

                                                        Try
                                                            ' Failures when switching between instance and type
                                                            ' are ignored, and the parameter keeps the target's
                                                            ' setting.
                                                            If DidMakingInstanceOrTypeChange = True Then
                                                                If DoMakeInstance = True Then
                                                                    MyDoc.FamilyManager.MakeInstance(fp_NewType)
                                                                Else
                                                                    MyDoc.FamilyManager.MakeType(fp_NewType)
                                                                End If
                                                            End If
                                                        Catch ex As Exception
                                                            Dim msg1 As String = ""
                                                            ' ignore
                                                        End Try
                                                    Catch ex As Exception
                                                        ' The error message is shown once. The rerun with
                                                        ' FamilyError set goes to the add branch, whose own
                                                        ' failure message is suppressed.
                                                        FamilyError = True
                                                        MsgBox("Failed to replace '" & item.ParamToReplace & "' with '" & item.Name & "'.  Both parameters will remain in the family.  Error:" & vbCrLf & ex.Message, , "Parameter Error")
                                                        Continue Do
                                                    End Try
                                                Else
                                                    '=== The parameter to replace was not found in the family.  This could be because it was previously set to not be created.
                                                    '=== if the user set the 'create if replacement doesn't exist' option, then create it regardless if it was set to create previously. ===
                                                    '=== Also create the parameter if the parameterToReplace name doesn't exist, but one with the '_old' at the end is found. ('removing' the parameter results in a 'renamed' parameter ***
                                                    '=== *** which cannot be tracked using the FamilyParameter object, so we need to look for one ending with '_old' at the end.
                                                    If Not (item.ParamToReplace = "*Delete This Parameter*") And CheckBoxCreateIfReplacementDoesntExist.Checked = True Or ParameterRemoved = True Then
                                                        ' By VB precedence the test is (not delete marker
                                                        ' And checkbox) Or ParameterRemoved. This branch
                                                        ' already excludes the delete marker, so in effect
                                                        ' it needs only the checkbox or a removal made
                                                        ' above.
                                                        fp_NewType = MyDoc.FamilyManager.AddParameter(ExternalDef, ParamGroup, DoMakeInstance)

                                                        Dim d As New ParamDataFormulaGroup
                                                        d.NewParameter = fp_NewType
                                                        d.ParamInfoToCreate = item
                                                        ListOfParamDataFormulaGroups.Add(d)
                                                    End If
                                                End If
                                            End If
                                        Else
                                            ' With no replacement named, the shared definition is
                                            ' added as a new parameter of the requested kind.
                                            fp_NewType = MyDoc.FamilyManager.AddParameter(ExternalDef, ParamGroup, DoMakeInstance)

                                            Dim d As New ParamDataFormulaGroup
                                            d.NewParameter = fp_NewType
                                            d.ParamInfoToCreate = item
                                            ListOfParamDataFormulaGroups.Add(d)
                                        End If
                                        ' Leaving here ends the item after one successful outcome.
                                        Exit Do
                                    Catch ex As Exception
                                        '=== This will catch when attempting to re-create a parameter that was deleted from the source family, but still exists in the Shared Parameter Text file.
                                        If FamilyError = False Then MsgBox("Error adding parameter: " & ExternalDef.Name & ":  This Parameter will be skipped for the following reason: " & vbCrLf & ex.Message, , "Parameter Error")
                                        ' After an add failure the item is skipped, and processing
                                        ' moves on to the next item.
                                        Exit Do
                                    End Try
                                Loop

                                Exit For
                            End If
                        Next
                        If ParameterFound = True Then Exit For
                    Next

                    ' No definition carried the item's GUID, so the item is listed as not created.
                    If ParameterFound = False Then
                        If ParamsToCreate <> "" Then ParamsToCreate = ParamsToCreate & ", "
                        ParamsToCreate = ParamsToCreate & item.Name
                    End If
                Next
                '===End Of ForEach===

                For Each d As ParamDataFormulaGroup In ListOfParamDataFormulaGroups
                    ' Deferring this until every item is added lets a formula refer to any
                    ' parameter created in this run.
                    SetParamDataForFamilyTypes(MyDoc, d.NewParameter, d.ParamInfoToCreate)
                Next

                ' The unmatched names are reported in one message rather than once per item.
                If ParamsToCreate <> "" Then MsgBox("Parameter(s) not able to be created: " & ParamsToCreate)
            Catch ex As Exception
                ' An exception here stops the remaining items, but control still reaches the path
                ' reset and the commit, so changes already made are kept.
                MsgBox(ex.Message)
            End Try
        End If

        '--Reset Original Filename--
        MyDoc.Application.SharedParametersFilename = strSharedParamFilename

        ' The commit runs even after partial failures, keeping every parameter that was added.
        t.Commit()

        If DidReplaceParameters = True Then
            ' The warning lists each same-name shared parameter that was renamed with "_old", and
            ' suggests undoing the run and using replacement instead.
            MsgBox("Parameters with the same name " & ListOfReplacedParameters & " existed and were overwritten.  To replace the parameters and preserve values and formulas, undo the recent operations and instead use the 'replace' functions of the Parameter Scheduler tool while in the family editor.", , "Parameters with the same name replaced.")
        End If
    End Sub


    ''' <summary>
    ''' The formula is set first, then the data text is converted by storage type and written to
    ''' every family type in turn. The checkbox test skips both the formula and the data.
    ''' </summary>
    Private Sub SetParamDataForFamilyTypes(ByVal MyDoc As Autodesk.Revit.DB.Document, ByVal NewlyCreatedParameter As FamilyParameter, ByVal ParameterInfoToCreate As ParameterInfo)
        If NewlyCreatedParameter.Definition Is Nothing Then Exit Sub
        If DontSetFormulasCheckBox.Checked = True Then Exit Sub

        '===Try to set a formula, if present===
        If ParameterInfoToCreate.Formula <> "" Then
            Try
                ' A formula failure shows a message, but the data step is still attempted.
                MyDoc.FamilyManager.SetFormula(NewlyCreatedParameter, ParameterInfoToCreate.Formula)
            Catch ex As Exception
                MsgBox("Unable to set formula: " & ParameterInfoToCreate.Formula & " for parameter '" & ParameterInfoToCreate.Name & "'" & vbCrLf & vbCrLf & ex.Message, , "Unable to set formula")
            End Try
        End If

        '--Set data if available--
        If ParameterInfoToCreate.Data <> "" Then
            Try
                ' FamilyManager.Set writes only to the current type, so each type is made current
                ' in turn. The last type stays current afterwards.
                For Each t As FamilyType In MyDoc.FamilyManager.Types
                    MyDoc.FamilyManager.CurrentType = t

                    Dim strData As String = ParameterInfoToCreate.Data

                    Select Case NewlyCreatedParameter.StorageType
                        Case StorageType.Double
                            ' Val reads the leading number, so "300 mm" gives 300 and "abc" gives
                            ' 0. The value is treated as being in the parameter's unit and
                            ' converted to internal units; for a millimetre parameter, 300 becomes
                            ' about 0.984 feet.
                            Dim DataToSet As Double = UnitUtils.ConvertToInternalUnits(Val(strData), NewlyCreatedParameter.GetUnitTypeId())
                            MyDoc.FamilyManager.Set(NewlyCreatedParameter, DataToSet)
                        Case StorageType.ElementId
                            ' "None" in any case maps to -1, the invalid element id, which clears
                            ' the reference.
                            If strData.ToLower = "none" Then strData = "-1"
                            Dim DataToSet As Autodesk.Revit.DB.ElementId
                            If strData = "-1" Then
                                DataToSet = New ElementId(CInt(strData))
                            ElseIf NewlyCreatedParameter.Definition.Name.ToLower.Contains("material") Or NewlyCreatedParameter.Definition.Name.ToLower.Contains("load classification") Then
                                Dim MatCol As New FilteredElementCollector(MyDoc)
                                Dim MatFilter As ElementCategoryFilter
                                If NewlyCreatedParameter.Definition.Name.ToLower.Contains("material") Then
                                    MatFilter = New ElementCategoryFilter(BuiltInCategory.OST_Materials)
                                ElseIf NewlyCreatedParameter.Definition.Name.ToLower.Contains("load classification") Then
                                    MatFilter = New ElementCategoryFilter(BuiltInCategory.OST_ElectricalLoadClassifications)
                                End If
                                Dim MatList As ICollection(Of Element) = MatCol.WherePasses(MatFilter).ToElements
                                For Each e As Element In MatList
                                    If e.Name.ToLower = strData.ToLower Then
                                        DataToSet = e.Id
                                        Exit For
                                    End If
                                Next
                            Else
                                ' Any other text must be a numeric element id; otherwise CInt
                                ' throws and the catch below ends the type loop.
                                DataToSet = New ElementId(CInt(strData))
                            End If
                            MyDoc.FamilyManager.Set(NewlyCreatedParameter, DataToSet)
                        Case StorageType.Integer
                            ' CInt rounds half to even, so "2.5" stores 2 and "3.5" stores 4.
                            MyDoc.FamilyManager.Set(NewlyCreatedParameter, CInt(strData))
                        Case StorageType.None
                            ' Both the None and String storage types receive the data text
                            ' unchanged.
                            MyDoc.FamilyManager.Set(NewlyCreatedParameter, ParameterInfoToCreate.Data)
                        Case StorageType.String
                            MyDoc.FamilyManager.Set(NewlyCreatedParameter, ParameterInfoToCreate.Data)
                    End Select
                Next
            Catch ex As Exception
                ' One failure stops the loop, so the remaining types keep their old value for this
                ' parameter.
                MsgBox("Unable to set data: " & ParameterInfoToCreate.Data & " for parameter '" & ParameterInfoToCreate.Name & "'" & vbCrLf & vbCrLf & ex.Message, , "Unable to set data")
            End Try
        End If
    End Sub
    '--EndOfThatRoutine()-----------------------------------------------------------------------------------------------------------

    Private Function GetParameterInfoFromSelectedDataGridRow(ByVal CurrentGridRow) As ParameterInfo

        ' The row's seventh cell holds a GUID string, and the first selected item with the same
        ' GUID text is returned. Nothing is returned when none matches.
        For Each mypar As ParameterInfo In SelectedParameterList
            If CurrentGridRow.Cells(6).Value.ToString = mypar.GUID.ToString Then
                Return mypar
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' The save dialog starts in the folder of the current shared parameter file when that file
    ''' exists, and in BradeRiaFilesPath otherwise.
    ''' </summary>
    Private Sub ExportToFileButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportToFileButton.Click
        Dim sfd As New SaveFileDialog
        sfd.InitialDirectory = BradeRiaFilesPath

        Dim strSharedParamFilename As String = MyApp.Application.SharedParametersFilename
        If File.Exists(strSharedParamFilename) Then sfd.InitialDirectory = FolderFromFileName(strSharedParamFilename)

        sfd.FileName = "ExportedSharedParams.txt"
        sfd.Filter = "Text|*.txt|All files (*.*)|*.*"
        ' Choosing an existing file raises no prompt. The export step passes that path to
        ' CreateOrAppendSharedParamsFile.
        sfd.OverwritePrompt = False

        Dim DlgResult As DialogResult = sfd.ShowDialog

        If DlgResult = Windows.Forms.DialogResult.OK Then
            ' The file is checked before any definitions are written, so a locked or read-only
            ' target stops the export early.
            If FileInUse(sfd.FileName) = True Then
                MsgBox("File: " & sfd.FileName & " is in use or read-only.  Check file permissions or try saving to a different file.", , "Permission Denied")
                Exit Sub
            End If

            If ExportSelectedParametersToFile(sfd.FileName, SelectedParameterList) = True Then
                MsgBox("Shared parameters have been exported to: " & sfd.FileName, , "Finished Export")
            End If
        End If
    End Sub


    ''' <summary>
    ''' Each ParameterInfo becomes a definition in its named group of the target file. A pair of the
    ''' written definition's GUID and the item's GUID is kept for each one, and the pairs go to
    ''' ReplaceGUIsForSharedParameters after the loop. It returns True even when items were skipped,
    ''' and False for an empty list or an outer exception.
    ''' </summary>
    Private Function ExportSelectedParametersToFile(ByVal ExportFileName As String, ByVal MyParameterList As IList(Of ParameterInfo)) As Boolean
        Try

            ' The application comes from the form's MyDoc, not from a parameter.
            Dim app As Autodesk.Revit.ApplicationServices.Application = MyDoc.Application

            '--Store the current shared parameter path--
            Dim originalsharedparampath As String = app.SharedParametersFilename
            Dim defFile As DefinitionFile
            Dim strFilename As String = ExportFileName

            '--Create or append to a shared parameter file--
            defFile = CreateOrAppendSharedParamsFile(app, strFilename)

            Dim def As Definition

            ' GUIDMarker pairs each written definition's GUID (GUIDToFind) with the GUID the item
            ' carried (GUIDNew).
            Dim GUIDMarker As New List(Of GUIDPair)
            Dim DataTypeErrorMessage As String = ""
            Dim ListOfParamWithUnknownDataTypes As IList(Of String) = New List(Of String)

            '--Abort if no parameters on list--
            If MyParameterList.Count = 0 Then
                MsgBox("No parameters are selected.", , "Select Parameters")
                Return False
            End If

            '--Add definition for each parameter on list--
            Try
                ' ToList gives a snapshot. The inner loop below removes and re-adds entries in
                ' SelectedParameterList, which can be the list passed in, and changing a list
                ' during For Each over it would throw.
                For Each paramItem As ParameterInfo In MyParameterList.ToList()
                    Try
                        Dim strGUID As String = paramItem.GUID
                        Dim strParamName As String = paramItem.Name
                        Dim boolVisible As Boolean
                        ' Only "0" makes a definition hidden. Any other text, including an empty
                        ' one, makes it visible; the same rule applies to UserModifiable below.
                        If paramItem.Visible = "0" Then boolVisible = False Else boolVisible = True
                        Dim strDataType As String = paramItem.DataType

                        '=== Assign data type from name ===
                        Dim ParamTypeID As ForgeTypeId = ReturnParameterTypeFromName(strDataType)

                        ' An unrecognised type name skips the item and adds a message to the list
                        ' shown after the loop.
                        If ParamTypeID = Nothing Then
                            ListOfParamWithUnknownDataTypes.Add("Unknown Data Type: '" & strDataType & "'.  Parameter '" & strParamName & "' was skipped.")
                            Continue For
                        End If

                        ' "FamilyType" is skipped even when the type lookup succeeded.
                        If strDataType.ToLower = "familytype" Then
                            ListOfParamWithUnknownDataTypes.Add("'FamilyType' Data type is not supported by the Autodesk Revit API.  Parameter '" & strParamName & "' was skipped.")
                            Continue For
                        End If

                        Dim strParamGroup As String = paramItem.GroupName
                        ' Items without a group name go into "Exported Parameters".
                        If strParamGroup = "" Then strParamGroup = "Exported Parameters"

                        Dim boolUserModifiable As Boolean
                        If paramItem.UserModifiable = "0" Then boolUserModifiable = False Else boolUserModifiable = True

                        '--Assign ParameterGroup from name--
                        Dim ExternalGroup As DefinitionGroup = GetOrCreateSharedParamsGroup(defFile, strParamGroup)
                        ' Existing groups and definitions are reused, so repeated exports into one
                        ' file do not add duplicate groups or definitions.
                        def = GetOrCreateSharedParamDefinition(ExternalGroup, ParamTypeID, strParamName, boolVisible, paramItem.Tooltip, boolUserModifiable)

                        Dim extdef = TryCast(def, ExternalDefinition)

                        Dim mypair As New GUIDPair
                        mypair.GUIDToFind = extdef.GUID.ToString
                        mypair.GUIDNew = strGUID
                        GUIDMarker.Add(mypair)

                        '=== if the GUID of definition is '' then we must be exporting a non-shared parameter ===
                        '=== Set the new GUID in both the parameterinfo mypar object and the pair ===
                        If strGUID = "" Then
                            For Each mypar As ParameterInfo In SelectedParameterList
                                If paramItem.GUID = mypar.GUID.ToString And paramItem.Name = mypar.Name.ToString Then
                                    SelectedParameterList.Remove(mypar)
                                    mypar.GUID = extdef.GUID.ToString
                                    paramItem.GUID = extdef.GUID.ToString
                                    SelectedParameterList.Add(mypar)
                                    ' Exit For is required because the list was changed during
                                    ' this inner For Each.
                                    Exit For
                                End If
                            Next
                        End If
                    Catch ex As Exception
                        ' A failure for one item, such as a definition that is not an
                        ' ExternalDefinition, skips only that item.
                        Dim msg As String = ""
                        ' ignore
                    End Try
                Next
            Catch ex As Exception
                Dim msg As String = ""
            End Try
            ' The skipped-item messages are joined by line breaks into one dialog.
            If ListOfParamWithUnknownDataTypes.Count > 0 Then
                For Each ErrMsg As String In ListOfParamWithUnknownDataTypes
                    DataTypeErrorMessage = DataTypeErrorMessage & ErrMsg & vbCrLf
                Next

                MsgBox(DataTypeErrorMessage, , "Parameter Data Types")
            End If

            ' This runs once, after every definition has been written.
            ReplaceGUIsForSharedParameters(strFilename, GUIDMarker)
            '--Reset Original Filename--
            app.SharedParametersFilename = originalsharedparampath

            ' The method reports success even when some items were skipped.
            Return True

        Catch ex As Exception
            ' Outer errors are shown, and False tells the caller not to use the file.
            MsgBox(ex.Message)
            Return False
        End Try

    End Function


End Class
