#Region "Namespaces"
Imports System
Imports System.IO
Imports System.Collections
Imports System.Collections.Generic
Imports System.Linq
Imports System.Security.Cryptography
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.Exceptions
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports System.Windows.Forms
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices
Imports System.ComponentModel

#End Region

Partial Public Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form

#Region "Class Variables"

    Dim GeometryExportList As List(Of String)

#End Region

#Region "TransfertElementSetToArray"

    Private Function TransferElementSetToParameterArray(ByVal ElementsToModify As List(Of Element)) As Object(,)
        'Return a multi-dimensional array of Strings representing each element and parameter values.
        'This array can be used in Excel interop by setting the values of a range of cells after the Range is determined by the size of the array
        Dim strDebug As String = ""
        ExportGeometryFile = False
        GeometryExportList = New List(Of String)
        GeometryExportList.Clear()

        Dim outArray(ElementsToModifyList.Count - 1, ParameterNamesToWrite.Length + 1) As Object
        'Modified MaxRow Count to exclude Header Row(Row7) so that row count variable (irow) will match the excel range row count for data

        Dim irow As Integer = 7
        Dim i As Integer = 0
        Dim oneElement As Element
        Dim listFamilyTypeIDs As New List(Of String) 'define list to hold family/type strings to be used to check for one instances per type option
        For Each oneElement In ElementsToModify
            ' This method is also used to fill the data grid view list,
            ' so make sure nothing happens while it is working...
            If HasCancelled Then Exit For
            SyncLock _lockObject
                ProgCurrent = ProgCurrent + 1
            End SyncLock
            If ProgressBar1.Maximum = ElementsToModify.Count Then
                ProgressBar1.Value = ProgressBar1.Value + 1
                ' Refresh the Progress Bar when value is divisible by 10
                If ProgressBar1.Value Mod 10 = 0 Then
                    ProgressBar1.Refresh()
                    System.Windows.Forms.Application.DoEvents()
                End If
            End If

            Dim TestTypeString As String = ""
            Dim TestFamString As String = ""
            Dim TestParmName As String = ""

            Try

                TestTypeString = GetTypeStringFromElement(oneElement, MyDoc)
                TestFamString = GetFamilyStringFromElement(oneElement, MyDoc)

                '7/26/2024 Check if only one instance per family/type needed and skip if not
                If ExportOneInstancePerTypeCheckBox.Checked Then

                    If listFamilyTypeIDs.Contains(TestFamString & ":" & TestTypeString) Then
                        Continue For
                    Else
                        listFamilyTypeIDs.Add(TestFamString & ":" & TestTypeString)
                        'continue on to add data to export array
                    End If

                End If


                '6/12/2024 ADDED ID OPTION TO EXPORT PARAMETER (ACTUALLY STRING BUT WITH THE ONE OF THE TWO MATCH STRINGS AS ELEMENTID IF GOT ELEMENT INSTEAD OF RECORD
                If UCase(ParameterNameToMatch1) = "ELEMENTID" Then
                    outArray(i, 0) = oneElement.Id.IntegerValue.ToString
                Else
                    outArray(i, 0) = GetParameterValuebyName(oneElement, ParameterNameToMatch1, oneElement.Document, "Either", True)
                End If

                '6/12/2024 ADDED ID OPTION TO EXPORT PARAMETER (ACTUALLY STRING BUT WITH THE ONE OF THE TWO MATCH STRINGS AS ELEMENTID IF GOT ELEMENT INSTEAD OF RECORD
                If UCase(ParameterNameToMatch2) = "ELEMENTID" Then
                    outArray(i, 1) = oneElement.Id.IntegerValue.ToString
                Else
                    Dim Matchtwo As String
                    If ParameterNameToMatch2 <> "" Then
                        Matchtwo = GetParameterValuebyName(oneElement, ParameterNameToMatch2, oneElement.Document, "Either", True)
                    Else
                        Matchtwo = ""
                    End If
                    outArray(i, 1) = Matchtwo
                End If

                '1/19/2022 Check for elements in linked files and then adds <Document Name> before Element ID (only for that line/row
                If IncludeLinkedFilesCheckBox.Checked Then
                    If UCase(ParameterNameToMatch1) = "ELEMENTID" Then
                        Dim strDocIndentifier As String
                        If oneElement.Document.IsWorkshared Then
                            ' Get the model path.
                            Dim CentralPath As ModelPath = oneElement.Document.GetWorksharingCentralModelPath()

                            ' GetWorksharingCentralModelPath may be Null, if this
                            ' is not a workshared model.
                            If CentralPath IsNot Nothing Then

                                ' Use the user-visible server path.
                                strDocIndentifier = ModelPathUtils.ConvertModelPathToUserVisiblePath(CentralPath)
                            End If
                        Else
                            ' IsWorkshared returns False.
                            strDocIndentifier = oneElement.Document.PathName

                            ' Use the local path name here. If IsWorkshared had 
                            ' returned True, you wouldn't know the local path name.
                        End If

                        outArray(i, 1) = "<" & strDocIndentifier & ">"
                    End If
                End If

                '2/3/2022 Creates Data Validation (drop down lists) for certain known parameters (get valid values for type and export as list item to excel)
                'might need to add others in the future
                Dim j As Integer = 0
                Dim UseValidation As Boolean = EnableDataValidationCheckbox.Checked '6/19/2024 turns off code below if validation not being used

                For j = 0 To ParameterNamesToWrite.Length - 1
                    Try
                        Dim ColumnLetter As String = Me.ColumnLetter(j + 3)
                        Dim ParamName = ParameterNamesToWrite(j)
                        TestParmName = ParamName
                        Dim StrBuilder As String = GetParameterOrPropertyValue(oneElement, ParamName, oneElement.Document, "Either", True)

                        '12/19/2023 added to check for equals, commas, slash or dash which excel places in formulas
                        If StrBuilder IsNot Nothing Then
                            If StrBuilder.StartsWith("=") Or (StrBuilder.Contains(",") And Not StrBuilder.StartsWith("'")) Then


                                If Not ExportingToCSV Then '5/26/2024 skip adding "'" symbol export as csv file
                                    'Excel will assume these as formula otherwise - prefixing with ' seems to solve this
                                    StrBuilder = "'" & StrBuilder
                                End If

                            ElseIf StrBuilder.Contains("-") And Not StrBuilder.StartsWith("'") Then

                                If Not ExportingToCSV Then '5/26/2024 skip adding "'" symbol export as csv file
                                    'Excel will assume these as formula otherwise - prefixing with ' seems to solve this
                                    StrBuilder = "'" & StrBuilder
                                End If

                            ElseIf StrBuilder.Contains("/") And Not StrBuilder.StartsWith("'") Then
                                If Not ExportingToCSV Then '5/26/2024 skip adding "'" symbol export as csv file
                                    'Excel defaults these values as Date Value - prefixing with ' seems to solve this
                                    StrBuilder = "'" & StrBuilder
                                End If

                            End If
                        End If

                        If UseValidation Then '6/19/2024 only check for and add data validations to excel range lists if this option is checked.

                            '12/19/2023 create data validation for known constant value parameters - ie text (use BuiltinParameter Guids or Builtinparameter Enumerations)
                            'ADD ADDITIONAL PARAMETER NAMES FOR ELEMENT CATEGORIES OF CONCERN AS NEEDED
                            Dim ParamCategoryTypeLabel As String = LabelUtils.GetLabelFor(CType(-1001336, BuiltInParameter)) 'ADDED 5/21/2024
                            Dim ParamCategoryLabel As String = LabelUtils.GetLabelFor(CType(-1002050, BuiltInParameter)) 'ADDED 5/21/2024
                            Dim ParamFamilyLabel As String = LabelUtils.GetLabelFor(CType(-1002052, BuiltInParameter)) 'ADDED 5/21/2024
                            Dim ParamFamilyNameTypeLabel As String = LabelUtils.GetLabelFor(CType(-1140362, BuiltInParameter)) 'ADDED 5/21/2024
                            If ParameterNamesToWrite(j) = "Type" Or ParameterNamesToWrite(j) = ParamCategoryLabel Then '"Type" element Type name

                                '6/19/2024 Add Data Validation for Element Type (for different Families like Doors, Windows, Ceilings, Floors, Walls and maybe others
                                'Get Valid Types as ICollection (of ElementIDs)
                                'Return Family or Type name as strings and add to search collection as comma delimited list
                                Dim SearchCollection As String = "" '6/19/2024 used for creating list data validation for all parameters
                                Dim idsFamilyTypes As ICollection(Of ElementId) = oneElement.GetValidTypes()
                                Dim StrFam As String = GetFamilyStringFromElement(oneElement, MyDoc) '6/19/2024 get family of element currently testing for type
                                For Each idType As ElementId In idsFamilyTypes

                                    'Return family name for type and compare to the family of the element being tested
                                    Dim StrFamCompare As String = GetFamilyStringFromElement(MyDoc.GetElement(idType), MyDoc)
                                    If StrFam <> StrFamCompare And StrFam.ToLower <> "wall" And StrFam.ToLower <> "floor" Then
                                        'modified to always add wall and floor basic type combinations
                                        Continue For
                                    End If

                                    'extract the type name for the IDtype which is a family ID
                                    If SearchCollection = "" Then
                                        SearchCollection = MyDoc.GetElement(idType).Name
                                    Else
                                        Dim strOld As String = SearchCollection
                                        SearchCollection &= "," & MyDoc.GetElement(idType).Name
                                        If Len(SearchCollection) > 250 Then SearchCollection = strOld '3/15/2024 prevents valid values from getting too long for data validation addition that excel hosting puts a 256 character limit on any of these inputs created via Interop
                                    End If

                                Next

                                Try
                                    Dim Cell As Object = Me.mExcelWorksheet.Range(ColumnLetter & (irow + i)).Validation
                                    '3/20/2024 This method works for excel programs that are in the apps current run process, if excel open through explorer it becomes a seperate process and the apps find object does not find the data validations or update them
                                    Me.mExcelWorksheet.Range("Q7").Value = "a" 'value for first cell in temporary list (delete these values from spreadsheet after completed)
                                    Me.mExcelWorksheet.Range("Q8").Value = "b" 'value for second cell in temporary list (delete these values from spreadsheet after completed)
                                    Me.mExcelWorkbook.Names.Add("TestRange", Me.mExcelWorksheet.Range("Q7:Q8"), True)
                                    Cell.Delete()
                                    Cell.Add(Excel.XlDVType.xlValidateList, Excel.XlDVAlertStyle.xlValidAlertInformation, Excel.XlFormatConditionOperator.xlBetween, SearchCollection, "=TestRange")

                                    Cell.IgnoreBlank = True
                                    Cell.InCellDropdown = True
                                    Cell.InputTitle = ""
                                    Cell.ErrorTitle = ""
                                    Cell.InputMessage = ""
                                    Cell.ErrorMessage = ""
                                    Cell.ShowInput = True
                                    Cell.ShowError = False
                                    Cell = Nothing
                                Catch ex As Exception
                                    Dim nothing1 As String = ""
                                End Try

                            ElseIf ParameterNamesToWrite(j).ToLower = "view.visualstyle" Then
                                'due to weird way visual style appeared in each spreadsheet, converted numeric values to text if a visual style or viewtype parameter in excel file
                                Dim vp As ViewPlan = TryCast(oneElement, ViewPlan)
                                Dim VisStyleString As String = "" '7/3/2024 make name string easier to read
                                If vp IsNot Nothing Then

                                    If vp.DisplayStyle.ToString = "HLR" Then
                                        VisStyleString = "Hidden Line"
                                    ElseIf vp.DisplayStyle.ToString = "RealisticWithEdges" Then
                                        VisStyleString = "Realistic"
                                    ElseIf vp.DisplayStyle.ToString = "ShadingWithEdges" Then
                                        VisStyleString = "Shaded"
                                    ElseIf vp.DisplayStyle.ToString = "FlatColors" Then
                                        VisStyleString = "Consistent Colors"
                                    Else : VisStyleString = vp.DisplayStyle.ToString
                                    End If

                                Else
                                    Dim v3d As View3D
                                    v3d = TryCast(oneElement, View3D)
                                    If v3d IsNot Nothing Then

                                        If v3d.DisplayStyle.ToString = "HLR" Then
                                            VisStyleString = "Hidden Line"
                                        ElseIf v3d.DisplayStyle.ToString = "RealisticWithEdges" Then
                                            VisStyleString = "Realistic"
                                        ElseIf v3d.DisplayStyle.ToString = "ShadingWithEdges" Then
                                            VisStyleString = "Shaded"
                                        ElseIf v3d.DisplayStyle.ToString = "FlatColors" Then
                                            VisStyleString = "Consistent Colors"
                                        Else : VisStyleString = v3d.DisplayStyle.ToString
                                        End If

                                    Else
                                        Dim vs As ViewSection
                                        vs = TryCast(oneElement, ViewSection)
                                        If vs IsNot Nothing Then

                                            If vs.DisplayStyle.ToString = "HLR" Then
                                                VisStyleString = "Hidden Line"
                                            ElseIf vs.DisplayStyle.ToString = "RealisticWithEdges" Then
                                                VisStyleString = "Realistic"
                                            ElseIf vs.DisplayStyle.ToString = "ShadingWithEdges" Then
                                                VisStyleString = "Shaded"
                                            ElseIf vs.DisplayStyle.ToString = "FlatColors" Then
                                                VisStyleString = "Consistent Colors"
                                            Else : VisStyleString = vs.DisplayStyle.ToString
                                            End If

                                        Else
                                            Dim vw As Autodesk.Revit.DB.View
                                            vw = TryCast(oneElement, Autodesk.Revit.DB.View)
                                            If vw IsNot Nothing Then 'added vw does not have 3d so could not use displaystyle this way

                                                If vw.DisplayStyle.ToString = "HLR" Then
                                                    VisStyleString = "Hidden Line"
                                                ElseIf vw.DisplayStyle.ToString = "RealisticWithEdges" Then
                                                    VisStyleString = "Realistic"
                                                ElseIf vw.DisplayStyle.ToString = "ShadingWithEdges" Then
                                                    VisStyleString = "Shaded"
                                                ElseIf vw.DisplayStyle.ToString = "FlatColors" Then
                                                    VisStyleString = "Consistent Colors"
                                                Else : VisStyleString = vw.DisplayStyle.ToString
                                                End If

                                            Else
                                                Continue For
                                            End If

                                        End If

                                    End If
                                End If

                                Try
                                    Dim Cell As Object = Me.mExcelWorksheet.Range(ColumnLetter & (irow + i)).Validation
                                    Cell.Delete()
                                    Cell.Add(Type:=Excel.XlDVType.xlValidateList, alertstyle:=Excel.XlDVAlertStyle.xlValidAlertInformation, Operator:=Excel.XlFormatConditionOperator.xlBetween, Formula1:="Hidden Line, Wireframe, Shaded, Consistent Colors, Realistic")

                                    Cell.IgnoreBlank = True
                                    Cell.InCellDropdown = True
                                    Cell.InputTitle = ""
                                    Cell.ErrorTitle = ""
                                    Cell.InputMessage = ""
                                    Cell.ErrorMessage = ""
                                    Cell.ShowInput = True
                                    Cell.ShowError = False
                                    Cell = Nothing
                                Catch ex As Exception
                                    Dim nothing1 As String = ""
                                End Try

                            End If
                        End If

                        outArray(i, j + 2) = StrBuilder

                    Catch ex As System.Exception
                        Try
                            SyncLock _lockObject
                                strDebug = "ElementID: " & oneElement.Id.IntegerValue.ToString & " Family: " & TestFamString & " Type: " & TestTypeString & " Parameter: " & TestParmName
                                InstanceErrorsList.Add(strDebug)
                            End SyncLock
                        Catch
                        End Try
                    End Try
                Next

                i += 1
            Catch ex As Exception
                Try
                    SyncLock _lockObject
                        strDebug = "ElementID: " & oneElement.Id.IntegerValue.ToString & " Family: " & TestFamString & " Type: " & TestTypeString & " Parameter: " & TestParmName
                        InstanceErrorsList.Add(strDebug)
                    End SyncLock
                Catch
                End Try
            End Try
        Next

        '7/17/2024 create geometry file option when transferring an element set to a parameter array
        If ExportGeometryFile = True Then
            Dim MyGeometryFile As String
            If MyFilePath <> "" Then
                MyGeometryFile = MyFilePath.Substring(0, MyFilePath.Length - IO.Path.GetExtension(MyFilePath).Length) & "Geometry.txt"
                WriteTextFileFromStringList(MyGeometryFile, GeometryExportList, "ElementID" & vbTab & "Family" & vbTab & "Type" & vbTab & "LineType" & vbTab & "StartX" & vbTab & "StartY" & vbTab & "StartZ" & vbTab & "EndX" & vbTab & "EndY" & vbTab & "EndZ" & vbTab & "CenterX" & vbTab & "CenterY" & vbTab & "CenterZ" & vbTab & "Radius" & vbTab & "Length" & vbTab & "RadiusX" & vbTab & "RadiusY")
            End If
        End If

        Return outArray

    End Function

#End Region

#Region "MISC FUNCTIONS"

#Region "File Helper Functions"
#End Region

#End Region


End Class
