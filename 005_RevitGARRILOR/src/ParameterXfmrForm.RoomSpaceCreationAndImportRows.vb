' Turns one spreadsheet row into Revit data. The row's values sit in
' XLParameterInfo.ValuesToWrite, and ParameterNamesToWrite holds the column headers; each field is
' read by locating its header's index and passing that index, with the delimiter "|" plus a tab,
' to GetSpecificValueFromString. GetLocationInfoFromParameterList builds a LocationInformation
' (level, points, rotation, text settings), and the room and space creators then place an element
' at its StartPoint in MyDoc. GetElementTypeFromParameterList resolves the row's family, type and
' category to an existing element type. ListOfLevels must already hold the model's Level elements,
' because level lookup and level fallback both read it.
Imports System.ComponentModel
Imports System.ComponentModel.Composition
Imports System.IO
Imports System.Management.Instrumentation
Imports System.Net.Mime.MediaTypeNames
Imports System.Reflection.Emit
Imports System.Xml.Serialization
Imports Autodesk
Imports Autodesk.Revit
Imports Autodesk.Revit.ApplicationServices.Application
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Events
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Events
Imports Autodesk.Revit.UI.Selection


Partial Public Class ParameterXfmrForm
    Inherits System.Windows.Forms.Form

#Region "Room and Space Methods"
    ''' <summary>
    ''' Returns the new room's id, or Nothing if anything throws, including a missing level or, per
    ''' the Revit API, a call made outside an open transaction. Only StartPoint and CurrentLevel of
    ''' the location are used.
    ''' </summary>
    Private Function CreateRoomAtLocation(ByVal CurrentLocationInfo As LocationInformation, ByVal MyLinkedDoc As Document) As ElementId
        Dim RetVal As ElementId = Nothing
        Try
            Dim NewElement As Room = Nothing
            Try
                If CurrentLocationInfo.CurrentLevel IsNot Nothing Then
                    ' A level whose document has the same path as MyDoc is dropped here, so the
                    ' level is chosen again from ListOfLevels by elevation instead of being taken
                    ' from the row.
                    If CurrentLocationInfo.CurrentLevel.Document.PathName = MyDoc.PathName Then
                        CurrentLocationInfo.CurrentLevel = Nothing
                    End If
                End If
                If CurrentLocationInfo.CurrentLevel Is Nothing Then
                    Dim TempLevel As Level = Nothing
                    ' -1 marks that no level at or below the point has been found yet; any real
                    ' gap is zero or more.
                    Dim Dis As Double = -1
                    For Each CurrentLevel As Level In ListOfLevels
                        ' The first level is taken unconditionally, so some level is always chosen
                        ' when ListOfLevels is not empty. It is replaced by the first level found
                        ' at or below the point.
                        If TempLevel Is Nothing Then
                            TempLevel = CurrentLevel
                        End If
                        ' Rounding Z to four places lets a point a hair under a level count as
                        ' standing on it. Example: Z = 9.99996 rounds to 10.0, so a level at 10
                        ' qualifies. Dis is still taken from the unrounded Z, which makes it
                        ' slightly negative.
                        If CurrentLevel.ProjectElevation <= Math.Round(CurrentLocationInfo.StartPoint.Z, 4) Then
                            If Dis = -1 Then
                                TempLevel = CurrentLevel
                                Dis = CurrentLocationInfo.StartPoint.Z - CurrentLevel.ProjectElevation
                            Else
                                ' This keeps the level with the smallest gap between the point and
                                ' the level below it. Example: levels at 0, 10 and 20 with Z = 14
                                ' give gaps of 14 and 4, and 20 is skipped, so the level at 10
                                ' wins. On a tie the earlier level stays, because the test is a
                                ' strict less-than.
                                If ((CurrentLocationInfo.StartPoint.Z - CurrentLevel.ProjectElevation) < Dis) Then
                                    TempLevel = CurrentLevel
                                    Dis = CurrentLocationInfo.StartPoint.Z - CurrentLevel.ProjectElevation
                                End If
                            End If
                        End If
                    Next
                    ' The chosen level is stored back on the location info, so the later NewRoom
                    ' call uses it.
                    CurrentLocationInfo.CurrentLevel = TempLevel
                End If
                ' The room is placed in plan only; Z has already done its work in choosing the
                ' level.
                Dim TempLocation As New UV(CurrentLocationInfo.StartPoint.X, CurrentLocationInfo.StartPoint.Y)
                NewElement = MyDoc.Create.NewRoom(CurrentLocationInfo.CurrentLevel, TempLocation)
            Catch ex As Exception
                Dim tempStr As String = ""
            End Try
            ' NewElement stays Nothing when the inner Try caught an exception, so RetVal is
            ' returned as Nothing.
            If NewElement IsNot Nothing Then
                RetVal = NewElement.Id
            End If

        Catch ex As Exception
            Dim tempStr As String = ""
        End Try
        Return RetVal
    End Function

    ''' <summary>
    ''' Same as CreateRoomAtLocation, including the level-choosing rules, but it creates an MEP
    ''' space through NewSpace and returns its id, or Nothing on any failure.
    ''' </summary>
    Private Function CreateSpaceAtLocation(ByVal CurrentLocationInfo As LocationInformation, ByVal MyLinkedDoc As Document) As ElementId
        Dim RetVal As ElementId = Nothing
        Try
            Dim NewElement As [Space] = Nothing
            Try
                If CurrentLocationInfo.CurrentLevel IsNot Nothing Then
                    If CurrentLocationInfo.CurrentLevel.Document.PathName = MyDoc.PathName Then
                        CurrentLocationInfo.CurrentLevel = Nothing
                    End If
                End If
                If CurrentLocationInfo.CurrentLevel Is Nothing Then
                    Dim TempLevel As Level = Nothing
                    Dim Dis As Double = -1
                    For Each CurrentLevel As Level In ListOfLevels
                        If TempLevel Is Nothing Then
                            TempLevel = CurrentLevel
                        End If
                        If CurrentLevel.ProjectElevation <= Math.Round(CurrentLocationInfo.StartPoint.Z, 4) Then
                            If Dis = -1 Then
                                TempLevel = CurrentLevel
                                Dis = CurrentLocationInfo.StartPoint.Z - CurrentLevel.ProjectElevation
                            Else
                                If ((CurrentLocationInfo.StartPoint.Z - CurrentLevel.ProjectElevation) < Dis) Then
                                    TempLevel = CurrentLevel
                                    Dis = CurrentLocationInfo.StartPoint.Z - CurrentLevel.ProjectElevation
                                End If
                            End If
                        End If
                    Next
                    CurrentLocationInfo.CurrentLevel = TempLevel
                End If
                Dim TempLocation As New UV(CurrentLocationInfo.StartPoint.X, CurrentLocationInfo.StartPoint.Y)
                NewElement = MyDoc.Create.NewSpace(CurrentLocationInfo.CurrentLevel, TempLocation)
            Catch ex As Exception
                Dim tempStr As String = ""
            End Try
            If NewElement IsNot Nothing Then
                RetVal = NewElement.Id
            End If

        Catch ex As Exception
            Dim tempStr As String = ""
        End Try
        Return RetVal
    End Function
#End Region

#Region "Element Type Creation"


    ''' <summary>
    ''' Looks up the Family, Type and Category columns, then searches MyDoc for an ElementType whose
    ''' "[Family]Type" text matches. It returns Nothing if any of the three columns is absent. If no
    ''' type matches, it still returns the result with FamilyString and TypeString set, but
    ''' SourceElementType is not assigned.
    ''' </summary>
    Private Function GetElementTypeFromParameterList(ByVal CurrentParameterValuesFromExcel As XLParameterInfo, ByVal ParameterNamesToWrite() As String) As ElementWithTypeInfo
        Dim CollectorOfFamilies As ICollection(Of Autodesk.Revit.DB.Element)
        Dim typesToProcess As New List(Of Element)
        Dim ReturnValue As New ElementWithTypeInfo
        Dim ErrorMessage As String = ""
        typesToProcess.Clear()
        Dim ViewCategory As Category
        Dim CategoryName As String = ""
        Dim FamilyString As String = ""
        Dim TypeString As String = ""
        ' Each header is matched case-insensitively against either an English literal or this
        ' Revit-supplied label, so headers exported in the UI language are also recognised.
        Dim FamilyParamText As String = LabelUtils.GetLabelFor(CType(-1001336, BuiltInParameter))
        Dim TypeParamText As String = LabelUtils.GetLabelFor(CType(-1002050, BuiltInParameter))
        Dim CategoryParamText As String = LabelUtils.GetLabelFor(CType(-1140362, BuiltInParameter))

        Dim ParamIndex As Integer = 0

        ' After this loop ParamIndex is the first matching column, or equals
        ' ParameterNamesToWrite.Length when none matched.
        For Each CurrentParameter As String In ParameterNamesToWrite
            If (CurrentParameter.ToLower = "family") Or (CurrentParameter.ToLower = FamilyParamText.ToLower) Then
                Exit For
            End If
            ParamIndex += 1
        Next
        ' A missing Family column aborts the lookup at once. The Type and Category checks below do
        ' the same.
        If ParamIndex < ParameterNamesToWrite.Length Then
            FamilyString = GetSpecificValueFromString(CurrentParameterValuesFromExcel.ValuesToWrite, ParamIndex, "|" + vbTab)
            ReturnValue.FamilyString = FamilyString
        Else
            Return Nothing
        End If


        ParamIndex = 0

        For Each CurrentParameter As String In ParameterNamesToWrite
            If (CurrentParameter.ToLower = "type") Or (CurrentParameter.ToLower = TypeParamText.ToLower) Then
                Exit For
            End If
            ParamIndex += 1
        Next
        If ParamIndex < ParameterNamesToWrite.Length Then
            TypeString = GetSpecificValueFromString(CurrentParameterValuesFromExcel.ValuesToWrite, ParamIndex, "|" + vbTab)
            ReturnValue.TypeString = TypeString
        Else
            Return Nothing
        End If

        ParamIndex = 0

        For Each CurrentParameter As String In ParameterNamesToWrite
            If (CurrentParameter.ToLower = "category") Or (CurrentParameter.ToLower = CategoryParamText.ToLower) Then
                Exit For
            End If
            ParamIndex += 1
        Next
        If ParamIndex < ParameterNamesToWrite.Length Then
            CategoryName = GetSpecificValueFromString(CurrentParameterValuesFromExcel.ValuesToWrite, ParamIndex, "|" + vbTab)
        Else
            Return Nothing
        End If

        ' Example: Category "Doors", Family "Single", Type "900" give "[Single]900" and the key
        ' "Doors::[Single]900". The key is used only in the error text.
        Dim FullTypeString As String = "[" + FamilyString + "]" + TypeString
        Dim FullTypeKey As String = CategoryName + "::" + FullTypeString
        ' If GetCategoryFromString yields no category, ViewCategory.Id throws in both Try blocks
        ' below. Those exceptions are caught, DefaultType stays Nothing, and the result comes back
        ' without a source type.
        ViewCategory = GetCategoryFromString(CategoryName)

        Try
            ' Gathers every ElementType in the requested category; family types and system types
            ' are both collected.
            Dim fec As New FilteredElementCollector(MyDoc)
            Dim vfc As ElementCategoryFilter = New ElementCategoryFilter(ViewCategory.Id)
            Dim vcfe As ElementClassFilter = New ElementClassFilter(GetType(ElementType))
            Dim fec_filter As LogicalAndFilter = New LogicalAndFilter(vfc, vcfe)
            CollectorOfFamilies = fec.WherePasses(fec_filter).ToElements

            For Each currentElement In CollectorOfFamilies
                typesToProcess.Add(currentElement)
            Next
        Catch ex As Exception
            ErrorMessage += vbCrLf + "Unable to process Category for: " + FullTypeKey
        End Try

        Dim DefaultType As Element = Nothing
        Dim IsVariableCategory As Boolean = False
        Dim IsTextCategory As Boolean = False

        Try
            ' The special cases run only when the category gave no types, either because it has
            ' none or because the collector threw.
            If typesToProcess.Count = 0 Then
                ' For these two category ids, types are borrowed from another category. The first
                ' type found becomes the result, and it is flagged as a placeholder through
                ' IsVariableCategory.
                If ViewCategory.Id.IntegerValue = -2008160 Then
                    IsVariableCategory = True
                    Try
                        Dim fec0 As New FilteredElementCollector(MyDoc)
                        Dim vfc0 As ElementCategoryFilter = New ElementCategoryFilter(CType(-2008000, BuiltInCategory))
                        Dim vcfe As ElementClassFilter = New ElementClassFilter(GetType(ElementType))
                        Dim fec0_filter As LogicalAndFilter = New LogicalAndFilter(vfc0, vcfe)
                        CollectorOfFamilies = fec0.WherePasses(fec0_filter).ToElements

                        For Each currentElement In CollectorOfFamilies
                            typesToProcess.Add(currentElement)
                        Next
                    Catch ex As Exception
                        ErrorMessage += vbCrLf + "Unable to process type: " + FullTypeKey
                    End Try
                ElseIf ViewCategory.Id.IntegerValue = -2008161 Then
                    IsVariableCategory = True
                    Try
                        Dim fec0 As New FilteredElementCollector(MyDoc)
                        Dim vfc0 As ElementCategoryFilter = New ElementCategoryFilter(CType(-2008044, BuiltInCategory))
                        Dim vcfe As ElementClassFilter = New ElementClassFilter(GetType(ElementType))
                        Dim fec0_filter As LogicalAndFilter = New LogicalAndFilter(vfc0, vcfe)
                        CollectorOfFamilies = fec0.WherePasses(fec0_filter).ToElements

                        For Each currentElement In CollectorOfFamilies
                            typesToProcess.Add(currentElement)
                        Next
                    Catch ex As Exception
                        ErrorMessage += vbCrLf + "Unable to process type: " + FullTypeKey
                    End Try
                ElseIf ViewCategory.Id.IntegerValue = BuiltInCategory.OST_TextNotes Then
                    ' Text notes are matched by the row's Type value alone, through
                    ' GetTextTypeByName.
                    Dim CurrentType As TextNoteType = GetTextTypeByName(MyDoc, ReturnValue.TypeString)
                    typesToProcess.Add(CurrentType)
                ElseIf ViewCategory.Id.IntegerValue = BuiltInCategory.OST_Rooms Then
                    typesToProcess.Add(currentElement)
                ElseIf ViewCategory.Id.IntegerValue = BuiltInCategory.OST_Lines Then
                    ' For lines, the row's Family value names the line style. IsTextCategory makes
                    ' the loop below take that style without comparing names.
                    Dim ModelLine As GraphicsStyle = GetLineStyleByName(MyDoc, ReturnValue.FamilyString)
                    typesToProcess.Add(ModelLine)
                    IsTextCategory = True
                Else
                    ' A subcategory of Lines is resolved to the line style named after the
                    ' subcategory itself, not after the row's values.
                    If ViewCategory.Parent IsNot Nothing Then
                        If ViewCategory.Parent.Id.IntegerValue = BuiltInCategory.OST_Lines Then
                            typesToProcess.Add(GetLineStyleByName(MyDoc, ViewCategory.Name))
                            IsTextCategory = True
                        End If
                    End If
                End If
            End If

            ' For placeholder and line cases the first collected element is taken as it stands.
            ' Otherwise the loop looks for an exact, case-sensitive "[Family]Type" match.
            For Each currentElement In typesToProcess
                If IsVariableCategory Then
                    DefaultType = currentElement
                    Exit For
                ElseIf IsTextCategory Then
                    DefaultType = currentElement
                    Exit For
                End If
                ' FamilySymbol is tested before ElementType because it is also an ElementType.
                ' Testing it first lets loadable families be named by Family.Name rather than by
                ' FamilyName.
                If TypeOf (currentElement) Is FamilySymbol Then

                    Dim CurrentFamilySymbol As FamilySymbol = currentElement
                    Dim FoundFamilySymbolString As String = "[" + CurrentFamilySymbol.Family.Name + "]" + CurrentFamilySymbol.Name
                    ' Example: a symbol named "900" in family "Single" gives "[Single]900". That
                    ' matches only when the row's Family is "Single" and its Type is "900".
                    If (FoundFamilySymbolString = "[" + FamilyString + "]" + TypeString) Then
                        DefaultType = CurrentFamilySymbol
                        Exit For
                    End If
                ElseIf TypeOf (currentElement) Is ElementType Then
                    Dim CurrentFamilySymbol As ElementType = currentElement
                    Dim FoundFamilySymbolString As String = "[" + CurrentFamilySymbol.FamilyName + "]" + CurrentFamilySymbol.Name
                    If (FoundFamilySymbolString = "[" + FamilyString + "]" + TypeString) Then
                        DefaultType = CurrentFamilySymbol
                        Exit For
                    End If
                End If

            Next
        Catch ex As Exception
            ErrorMessage += vbCrLf + "Unable to process type: " + FullTypeKey
        End Try

        ' IsPlaceHolder is set only when a type was found, so a failed lookup leaves both fields
        ' at their defaults.
        If DefaultType Is Nothing Then
            ErrorMessage = ErrorMessage + vbCrLf + "Unable to process type: " + FullTypeKey
        Else
            ReturnValue.SourceElementType = DefaultType
            ReturnValue.IsPlaceHolder = IsVariableCategory
        End If

        Return ReturnValue
    End Function
#End Region

#Region "Location Set"

    ''' <summary>
    ''' Reads the row's placement columns into a LocationInformation. Columns that are missing fall
    ''' back to defaults, and no field makes the method return early. Coordinates, rotation and
    ''' normal are parsed as numbers, so non-numeric text in them makes CDbl throw out of this
    ''' method. The other fields are kept as raw strings for later use.
    ''' </summary>
    Private Function GetLocationInfoFromParameterList(ByVal CurrentParameterValuesFromExcel As XLParameterInfo, ByVal ParameterNamesToWrite() As String) As LocationInformation
        Dim ReturnValue As New LocationInformation
        ' The level column is recognised either by the literal "level" or by this localized label,
        ' in any letter case.
        Dim LocationLevel As String = LabelUtils.GetLabelFor(CType(-1001952, BuiltInParameter))

        Dim ParamIndex As Integer = 0
        ' GetParamIndexFromNames returns the array length when the header is absent. Each "<
        ' Length" test below therefore means "column present".
        ParamIndex = GetParamIndexFromNames("LocationType", ParameterNamesToWrite)
        Dim LocationTypeString As String = ""
        If ParamIndex < ParameterNamesToWrite.Length Then
            LocationTypeString = GetSpecificValueFromString(CurrentParameterValuesFromExcel.ValuesToWrite, ParamIndex, "|" + vbTab)
        End If
        ReturnValue.LocationType = LocationTypeString

        Dim LevelString As String = ""

        ParamIndex = 0
        For Each CurrentParameter As String In ParameterNamesToWrite
            If ((CurrentParameter.ToLower = "level") Or (CurrentParameter.ToLower = LocationLevel.ToLower)) Then
                Exit For
            End If
            ParamIndex += 1
        Next
        If ParamIndex < ParameterNamesToWrite.Length Then
            LevelString = GetSpecificValueFromString(CurrentParameterValuesFromExcel.ValuesToWrite, ParamIndex, "|" + vbTab)
        End If

        Dim CurrentLevel As Level = Nothing
        ' Each entry must be a Level, or the cast throws. If no name matches, the first level in
        ' ListOfLevels is used. An empty ListOfLevels leaves CurrentLevel as Nothing.
        For Each CurrentLevelTemp As Element In ListOfLevels
            Dim CurrentLevelTemp2 As Level = CurrentLevelTemp
            Dim CurrentLevelName As String = CurrentLevelTemp2.Name
            If CurrentLevel Is Nothing Then
                CurrentLevel = CurrentLevelTemp
            End If
            ' Level names are compared exactly, letter case included, unlike the header lookups.
            If LevelString = CurrentLevelName Then
                CurrentLevel = CurrentLevelTemp
                Exit For
            End If
        Next
        ReturnValue.CurrentLevel = CurrentLevel

        ' "Horizontal" applies only when the column is missing. A present but empty cell yields an
        ' empty string, because no empty-to-default check follows.
        Dim HostTypeString As String = "Horizontal"
        ParamIndex = GetParamIndexFromNames("HostOrientation", ParameterNamesToWrite)
        If ParamIndex < ParameterNamesToWrite.Length Then
            HostTypeString = GetSpecificValueFromString(CurrentParameterValuesFromExcel.ValuesToWrite, ParamIndex, "|" + vbTab)
        End If
        ReturnValue.HostOrientation = HostTypeString

        Dim LocationXString As String = "0"
        ParamIndex = GetParamIndexFromNames("Location.X", ParameterNamesToWrite)
        If ParamIndex < ParameterNamesToWrite.Length Then
            LocationXString = GetSpecificValueFromString(CurrentParameterValuesFromExcel.ValuesToWrite, ParamIndex, "|" + vbTab)
        End If
        Dim LocationYString As String = "0"
        ParamIndex = GetParamIndexFromNames("Location.Y", ParameterNamesToWrite)
        If ParamIndex < ParameterNamesToWrite.Length Then
            LocationYString = GetSpecificValueFromString(CurrentParameterValuesFromExcel.ValuesToWrite, ParamIndex, "|" + vbTab)
        End If
        Dim LocationZString As String = "0"
        ParamIndex = GetParamIndexFromNames("Location.Z", ParameterNamesToWrite)
        If ParamIndex < ParameterNamesToWrite.Length Then
            LocationZString = GetSpecificValueFromString(CurrentParameterValuesFromExcel.ValuesToWrite, ParamIndex, "|" + vbTab)
        End If
        ' Empty cells become "0", so a blank coordinate places the point on that axis's origin
        ' rather than failing to parse.
        If LocationXString = "" Then
            LocationXString = "0"
        End If
        If LocationYString = "" Then
            LocationYString = "0"
        End If
        If LocationZString = "" Then
            LocationZString = "0"
        End If
        ' Each coordinate goes through ConvertProjectUnitsToFeet. Rotation and Normal below do
        ' not.
        ReturnValue.StartPoint = New XYZ(ConvertProjectUnitsToFeet(LocationXString), ConvertProjectUnitsToFeet(LocationYString), ConvertProjectUnitsToFeet(LocationZString))

        Dim LocationEndXString As String = "0"
        ParamIndex = GetParamIndexFromNames("Location.EndPointX", ParameterNamesToWrite)
        If ParamIndex < ParameterNamesToWrite.Length Then
            LocationEndXString = GetSpecificValueFromString(CurrentParameterValuesFromExcel.ValuesToWrite, ParamIndex, "|" + vbTab)
        End If
        Dim LocationEndYString As String = "0"
        ParamIndex = GetParamIndexFromNames("Location.EndPointY", ParameterNamesToWrite)
        If ParamIndex < ParameterNamesToWrite.Length Then
            LocationEndYString = GetSpecificValueFromString(CurrentParameterValuesFromExcel.ValuesToWrite, ParamIndex, "|" + vbTab)
        End If
        Dim LocationEndZString As String = "0"
        ParamIndex = GetParamIndexFromNames("Location.EndPointZ", ParameterNamesToWrite)
        If ParamIndex < ParameterNamesToWrite.Length Then
            LocationEndZString = GetSpecificValueFromString(CurrentParameterValuesFromExcel.ValuesToWrite, ParamIndex, "|" + vbTab)
        End If
        If LocationEndXString = "" Then
            LocationEndXString = "0"
        End If
        If LocationEndYString = "" Then
            LocationEndYString = "0"
        End If
        If LocationEndZString = "" Then
            LocationEndZString = "0"
        End If
        ReturnValue.EndPoint = New XYZ(ConvertProjectUnitsToFeet(LocationEndXString), ConvertProjectUnitsToFeet(LocationEndYString), ConvertProjectUnitsToFeet(LocationEndZString))

        Dim RotationString As String = "0"
        ParamIndex = GetParamIndexFromNames("Rotation.Degrees", ParameterNamesToWrite)
        If ParamIndex < ParameterNamesToWrite.Length Then
            RotationString = GetSpecificValueFromString(CurrentParameterValuesFromExcel.ValuesToWrite, ParamIndex, "|" + vbTab)
        End If
        If RotationString = "" Then
            RotationString = "0"
        End If
        ' CDbl reads the text using the current culture, so decimal separators must match the
        ' machine's settings.
        ReturnValue.Rotation = CDbl(RotationString)

        Dim CenterPointXString As String = "0"
        ParamIndex = GetParamIndexFromNames("CenterPoint.X", ParameterNamesToWrite)
        If ParamIndex < ParameterNamesToWrite.Length Then
            CenterPointXString = GetSpecificValueFromString(CurrentParameterValuesFromExcel.ValuesToWrite, ParamIndex, "|" + vbTab)
        End If
        Dim CenterPointYString As String = "0"
        ParamIndex = GetParamIndexFromNames("CenterPoint.Y", ParameterNamesToWrite)
        If ParamIndex < ParameterNamesToWrite.Length Then
            CenterPointYString = GetSpecificValueFromString(CurrentParameterValuesFromExcel.ValuesToWrite, ParamIndex, "|" + vbTab)
        End If
        Dim CenterPointZString As String = "0"
        ParamIndex = GetParamIndexFromNames("CenterPoint.Z", ParameterNamesToWrite)
        If ParamIndex < ParameterNamesToWrite.Length Then
            CenterPointZString = GetSpecificValueFromString(CurrentParameterValuesFromExcel.ValuesToWrite, ParamIndex, "|" + vbTab)
        End If
        If CenterPointXString = "" Then
            CenterPointXString = "0"
        End If
        If CenterPointYString = "" Then
            CenterPointYString = "0"
        End If
        If CenterPointZString = "" Then
            CenterPointZString = "0"
        End If
        ReturnValue.CenterPoint = New XYZ(ConvertProjectUnitsToFeet(CenterPointXString), ConvertProjectUnitsToFeet(CenterPointYString), ConvertProjectUnitsToFeet(CenterPointZString))


        ' Radius and ArcLength stay as text, empty when the column is missing. They are not
        ' converted here.
        Dim RadiusString As String = ""
        ParamIndex = GetParamIndexFromNames("Radius", ParameterNamesToWrite)
        If ParamIndex < ParameterNamesToWrite.Length Then
            RadiusString = GetSpecificValueFromString(CurrentParameterValuesFromExcel.ValuesToWrite, ParamIndex, "|" + vbTab)
        End If
        ReturnValue.Radius = RadiusString

        Dim ArcLengthString As String = ""
        ParamIndex = GetParamIndexFromNames("ArcLength", ParameterNamesToWrite)
        If ParamIndex < ParameterNamesToWrite.Length Then
            ArcLengthString = GetSpecificValueFromString(CurrentParameterValuesFromExcel.ValuesToWrite, ParamIndex, "|" + vbTab)
        End If
        ReturnValue.Length = ArcLengthString

        Dim NormalXString As String = "0"
        ParamIndex = GetParamIndexFromNames("Normal.X", ParameterNamesToWrite)
        If ParamIndex < ParameterNamesToWrite.Length Then
            NormalXString = GetSpecificValueFromString(CurrentParameterValuesFromExcel.ValuesToWrite, ParamIndex, "|" + vbTab)
        End If
        Dim NormalYString As String = "0"
        ParamIndex = GetParamIndexFromNames("Normal.Y", ParameterNamesToWrite)
        If ParamIndex < ParameterNamesToWrite.Length Then
            NormalYString = GetSpecificValueFromString(CurrentParameterValuesFromExcel.ValuesToWrite, ParamIndex, "|" + vbTab)
        End If
        Dim NormalZString As String = "0"
        ParamIndex = GetParamIndexFromNames("Normal.Z", ParameterNamesToWrite)
        If ParamIndex < ParameterNamesToWrite.Length Then
            NormalZString = GetSpecificValueFromString(CurrentParameterValuesFromExcel.ValuesToWrite, ParamIndex, "|" + vbTab)
        End If
        If NormalXString = "" Then
            NormalXString = "0"
        End If
        If NormalYString = "" Then
            NormalYString = "0"
        End If
        If NormalZString = "" Then
            NormalZString = "0"
        End If
        ' The normal's components are parsed as given, with no unit conversion. A missing or blank
        ' normal becomes (0, 0, 0).
        ReturnValue.Normal = New XYZ(CDbl(NormalXString), CDbl(NormalYString), CDbl(NormalZString))


        ' Text alignment, width, wrap and sketch outline are passed through as raw cell text, with
        ' empty meaning the column was absent or blank.
        Dim TextHorizontalAlignmentString As String = ""
        ParamIndex = GetParamIndexFromNames("Text.HorizontalAlignment", ParameterNamesToWrite)
        If ParamIndex < ParameterNamesToWrite.Length Then
            TextHorizontalAlignmentString = GetSpecificValueFromString(CurrentParameterValuesFromExcel.ValuesToWrite, ParamIndex, "|" + vbTab)
        End If
        ReturnValue.TextHorizontalAlignment = TextHorizontalAlignmentString

        Dim TextVerticalAlignmentString As String = ""
        ParamIndex = GetParamIndexFromNames("Text.VerticalAlignment", ParameterNamesToWrite)
        If ParamIndex < ParameterNamesToWrite.Length Then
            TextVerticalAlignmentString = GetSpecificValueFromString(CurrentParameterValuesFromExcel.ValuesToWrite, ParamIndex, "|" + vbTab)
        End If
        ReturnValue.TextVerticalAlignment = TextVerticalAlignmentString

        Dim TextWidthString As String = ""
        ParamIndex = GetParamIndexFromNames("Text.Width", ParameterNamesToWrite)
        If ParamIndex < ParameterNamesToWrite.Length Then
            TextWidthString = GetSpecificValueFromString(CurrentParameterValuesFromExcel.ValuesToWrite, ParamIndex, "|" + vbTab)
        End If
        ReturnValue.TextWidth = TextWidthString

        Dim TextWrapString As String = ""
        ParamIndex = GetParamIndexFromNames("Text.Wrap", ParameterNamesToWrite)
        If ParamIndex < ParameterNamesToWrite.Length Then
            TextWrapString = GetSpecificValueFromString(CurrentParameterValuesFromExcel.ValuesToWrite, ParamIndex, "|" + vbTab)
        End If
        ReturnValue.TextWrap = TextWrapString

        Dim SketchOutlineString As String = ""
        ParamIndex = GetParamIndexFromNames("SketchOutline", ParameterNamesToWrite)
        If ParamIndex < ParameterNamesToWrite.Length Then
            SketchOutlineString = GetSpecificValueFromString(CurrentParameterValuesFromExcel.ValuesToWrite, ParamIndex, "|" + vbTab)
        End If
        ReturnValue.SketchOutline = SketchOutlineString


        Return ReturnValue

    End Function

    ''' <summary>
    ''' Returns the zero-based index of the first header equal to ParamToLocate, ignoring case, or
    ''' ParameterNamesToWrite.Length if none matches. Example: for {"Family", "Type", "Location.X"},
    ''' "location.x" gives 2 and "Radius" gives 3.
    ''' </summary>
    Private Function GetParamIndexFromNames(ByVal ParamToLocate As String, ByVal ParameterNamesToWrite() As String) As Integer
        Dim TempParamIndex = 0
        For Each CurrentParameter As String In ParameterNamesToWrite
            If ((CurrentParameter.ToLower = ParamToLocate.ToLower)) Then
                Return TempParamIndex
            End If
            TempParamIndex += 1
        Next
        Return TempParamIndex
    End Function
#End Region



    ''' <summary>
    ''' The levels that the room and space creators and GetLocationInfoFromParameterList search. It
    ''' must contain only Level elements, and its order decides which level is used as the fallback.
    ''' </summary>
    Private ListOfLevels As ElementSet


End Class
